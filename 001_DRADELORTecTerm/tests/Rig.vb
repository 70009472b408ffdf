Imports System.Diagnostics
Imports System.IO

''' <summary>
''' What the tests use to drive the real window: the reader stand-in on a port of the working
''' folder, the answers to the program's dialogs, and its controls by name.
''' </summary>
Public Module Rig

    Private ReadOnly StartReaderScript As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "..", "stubs", "start-reader"))

    ''' <summary>
    ''' Starts the reader stand-in on port (e.g. "COM7") with the tag given, or a port whose
    ''' reader never answers when silent is set.
    ''' </summary>
    Public Function StartReader(port As String, tag As String, Optional silent As Boolean = False) As Process
        File.Delete(port)
        Dim start As New ProcessStartInfo("bash") With {.UseShellExecute = False}
        If silent Then
            start.FileName = "socat"
            start.Arguments = "pty,raw,echo=0,link=" & port & " EXEC:""sleep 120"""
        Else
            start.Arguments = """" & StartReaderScript & """ " & port & " " & tag
        End If
        Dim reader As Process = Process.Start(start)
        Dim until As DateTime = DateTime.Now.AddSeconds(10)
        While Not File.Exists(port) AndAlso DateTime.Now < until
            Threading.Thread.Sleep(50)
        End While
        Threading.Thread.Sleep(300)
        Return reader
    End Function

    ''' <summary>
    ''' Ends socat as a user does, so that it removes its link.
    ''' </summary>
    Public Sub StopReader(reader As Process)
        If Not reader.HasExited Then Process.Start("kill", reader.Id.ToString()).WaitForExit()
        reader.WaitForExit()
    End Sub

    Public Function Find(Of T As Control)(frm As Form, name As String) As T
        Return CType(frm.Controls.Find(name, True)(0), T)
    End Function

    Public Function Status(frm As frmMain, name As String) As String
        Return frm.StatusStrip1.Items(name).Text
    End Function

    ''' <summary>
    ''' Clicks a check box as the mouse does: it toggles and raises Click.
    ''' </summary>
    Public Sub ClickBox(box As CheckBox)
        GetType(CheckBox).GetMethod("OnClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(box, {EventArgs.Empty})
    End Sub

    Public Function Lines(frm As Form) As String()
        Return Find(Of ListBox)(frm, "ListBox1").Items.Cast(Of Object)().Select(Function(o) o.ToString()).ToArray()
    End Function

    Public Sub Pump(ms As Integer)
        Dim until As DateTime = DateTime.Now.AddMilliseconds(ms)
        While DateTime.Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
    End Sub

    ''' <summary>
    ''' Runs action and answers the first dialog it opens: a message box with result, a file
    ''' dialog with the file name fileName. Returns the texts the dialog showed.
    ''' </summary>
    Public Function Answer(action As Action, result As DialogResult, Optional fileName As String = Nothing) As String
        Dim shown As String = Nothing
        Dim watch As New Timer With {.Interval = 200}
        AddHandler watch.Tick,
            Sub()
                Dim dialog As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Modal AndAlso f.Visible)
                If dialog Is Nothing Then Exit Sub
                If fileName IsNot Nothing Then
                    Dim name = dialog.Controls.OfType(Of ComboBox)().FirstOrDefault(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown)
                    Dim ok = dialog.Controls.OfType(Of Button)().FirstOrDefault(Function(b) b.Text = "Open" OrElse b.Text = "Save")
                    If name Is Nothing OrElse ok Is Nothing Then Exit Sub
                    watch.Stop()
                    name.Text = fileName
                    ok.PerformClick()
                Else
                    watch.Stop()
                    Dim text = dialog.GetType().GetField("msgbox_text", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
                    shown = If(text Is Nothing, dialog.Text, CStr(text.GetValue(dialog)))
                    dialog.DialogResult = result
                End If
            End Sub
        watch.Start()
        Try
            action()
        Finally
            watch.Dispose()
        End Try
        Return shown
    End Function

End Module
