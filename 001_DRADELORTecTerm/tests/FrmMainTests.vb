<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class FrmMainTests

    Private Shared Function Find(Of T As Control)(frm As Form, name As String) As T
        Return CType(frm.Controls.Find(name, True)(0), T)
    End Function

    <Fact>
    Public Sub StartOpensTheWindowWithCountersAtZero()
        Using frm As New frmMain()
            frm.Show()
            Application.DoEvents()
            Assert.True(frm.Visible)
            Assert.Equal("0", Find(Of Label)(frm, "lbCounterR").Text)
            Assert.NotNull(Find(Of PictureBox)(frm, "PictureBox1").Image)
            Assert.NotNull(frm.Icon)
        End Using
    End Sub

End Class
