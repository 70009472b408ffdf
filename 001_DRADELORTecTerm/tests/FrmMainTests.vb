Imports System.IO

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The terminal's jobs, run through the real window with the reader stand-in on COM7.
''' </summary>
Public Class FrmMainTests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets its own window; the constructor shows it and `Dispose` closes it, so no log,
    ''' counter or port state carries over between tests.
    ''' </summary>
    Private ReadOnly frm As New frmMain()
    Private reader As Process

    ''' <summary>
    ''' `Pump(100)` runs queued window messages after `Show`, so that start-up handlers have
    ''' finished before any test reads or drives a control.
    ''' </summary>
    Public Sub New()
        frm.Show()
        Pump(100)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        frm.Dispose()
        If reader IsNot Nothing Then StopReader(reader)
    End Sub

    Private Sub Connect(port As Integer, Optional tag As String = "42 04A1B2C3D4E5F6", Optional silent As Boolean = False)
        reader = StartReader("COM" & port, tag, silent)
        Find(Of NumericUpDown)(frm, "ComBox").Value = port
        Find(Of CheckBox)(frm, "cbConnectCOM").Checked = True
    End Sub

    ''' <summary>
    ''' Assertions read the log right after `Send`, so they rely on the `btSend` click handler
    ''' finishing its exchange before `PerformClick` returns.
    ''' </summary>
    Private Sub Send(commands As String)
        Find(Of ComboBox)(frm, "cbSendBox").Text = commands
        Find(Of Button)(frm, "btSend").PerformClick()
    End Sub

    <Fact>
    Public Sub StartFillsTheCommandBoxFromCommandTxt()
        ' The constructor's window is discarded so that a new `frmMain` starts after `Command.txt`
        ' exists beside the executable.
        frm.Dispose()
        Dim file As String = Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), "Command.txt")
        System.IO.File.WriteAllLines(file, {"sv / version", "td"})
        Try
            Using started As New frmMain()
                started.Show()
                Dim box = Find(Of ComboBox)(started, "cbSendBox")
                Assert.Equal({"sv / version", "td"}, box.Items.Cast(Of String)())
                Assert.Equal("sv / version", box.Text)
            End Using
        Finally
            ' The file is removed even when an assertion fails, so other tests' windows start with
            ' an empty command box.
            System.IO.File.Delete(file)
        End Try
    End Sub

    <Fact>
    Public Sub ShowComportsListsThePorts()
        ' An empty tag suffices because the port only has to exist to be listed; no connection is
        ' made.
        reader = StartReader("COM7", "")

        ' `Answer` presses OK on the message box and returns its text, which lists each port
        ' followed by a carriage return.
        Dim shown = Answer(Sub() Find(Of Button)(frm, "btComport").PerformClick(), DialogResult.OK)

        Assert.Contains("COM7" & vbCr, shown)
    End Sub

    <Fact>
    Public Sub ConnectOpensThePortWithItsLinesAndDisconnectClosesIt()
        ' RTS is ticked before connecting; the test expects CTS to read back on while DTR and DSR
        ' stay off.
        Find(Of CheckBox)(frm, "cbRTSBox").Checked = True
        Connect(7)

        Assert.Equal("Connect", frm.ToolStripStatusLabel2.Text)
        Assert.True(frm.btSend.Enabled)
        Assert.True(frm.cbRTSInfo.Checked And frm.cbCTSInfo.Checked)
        Assert.False(frm.cbDTRInfo.Checked Or frm.cbDSRInfo.Checked)

        frm.cbConnectCOM.Checked = False

        Assert.Equal("Disonnect", frm.ToolStripStatusLabel2.Text)
        Assert.False(frm.btSend.Enabled)
        Assert.Contains("Close Port COM7", Lines(frm))
    End Sub

    <Fact>
    Public Sub ConnectToAMissingPortLogsTheErrorAndUnticksConnect()
        ' Any leftover `COM9` link in the working folder is removed, so opening port 9 surely
        ' fails.
        File.Delete("COM9")
        Find(Of NumericUpDown)(frm, "ComBox").Value = 9
        frm.cbConnectCOM.Checked = True

        Assert.False(frm.cbConnectCOM.Checked)
        Assert.Contains(Lines(frm), Function(l) l.Contains("COM9") AndAlso l.Contains("does not exist"))
        Assert.Equal("Disonnect", frm.ToolStripStatusLabel2.Text)
    End Sub

    <Fact>
    Public Sub DtrClickWhileConnectedSetsTheLineAndItsEchoes()
        Connect(7)

        ' `ClickBox` is used because setting `Checked` alone does not raise `Click`, which is the
        ' event the window reacts to here.
        ClickBox(frm.cbDTRBox)

        Assert.Equal("DTR On", Lines(frm).Last())
        Assert.True(frm.cbDTRInfo.Checked And frm.cbDSRInfo.Checked And frm.cbCDInfo.Checked)
    End Sub

    <Fact>
    Public Sub SendDropsTheCommentSplitsAtSemicolonsAndCountsTheReplies()
        Connect(7)
        ' With ESC ticked, each sent segment gets an `@` prefix. For example, `sv;td;me / version,
        ' read, erase` drops everything after ` / ` and sends `@sv`, `@td` and `@me`.
        frm.cbESC.Checked = True

        Send("sv;td;me / version, read, erase")

        Dim log = Lines(frm)
        Assert.Equal({"Send -> Reader:@sv" & vbCr, "Send -> Reader:@td" & vbCr, "Send -> Reader:@me" & vbCr},
                     log.Where(Function(l) l.StartsWith("Send")))
        Assert.Contains(log, Function(l) l.StartsWith("[SNR]:"))
        Assert.Contains(log, Function(l) l.StartsWith("[TAG]:") AndAlso l.EndsWith("-42-04A1B2C3D4E5F6"))
        ' The version and the tag line hold "." and ":"; "[ERR]:000" counts as not good.
        Assert.Equal("2", Find(Of Label)(frm, "lbCounterR").Text)
        Assert.Equal("1", Find(Of Label)(frm, "lbCounterN").Text)
        Assert.Equal("3/3", Status(frm, "RXTXCountToolStrip"))
        Assert.Equal("4", Status(frm, "TXToolStrip"))
    End Sub

    <Fact>
    Public Sub AnEmptySegmentEndsTheSplitAndTheRestGoesWhole()
        Connect(7)

        ' Splitting stops at the first empty segment: `sv;;td` sends `sv`, then sends the rest,
        ' `;td`, whole.
        Send("sv;;td")

        Assert.Equal({"Send -> Reader:sv" & vbCr, "Send -> Reader:;td" & vbCr},
                     Lines(frm).Where(Function(l) l.StartsWith("Send")))
        Assert.Equal("1", Find(Of Label)(frm, "lbCounterN").Text)
    End Sub

    <Fact>
    Public Sub NoTagCountsAsNotGoodAndEmptyCommandSendsNothing()
        ' With no tag, the reader answers `[ERR]: NO TAG`; the empty command adds no `Send` line.
        Connect(7, "")

        Send("td")
        Send("")

        Assert.Equal(1, Lines(frm).Count(Function(l) l.StartsWith("Send")))
        Assert.Equal("[ERR]: NO TAG", Lines(frm).Last())
        Assert.Equal("0", Find(Of Label)(frm, "lbCounterR").Text)
        Assert.Equal("1", Find(Of Label)(frm, "lbCounterN").Text)
    End Sub

    <Fact>
    Public Sub SilentReaderLogsNoRx()
        ' The silent port has a pseudo-terminal but no reader, so one command goes out and none
        ' comes back: `0/1`.
        Connect(8, "", silent:=True)

        Send("sv")

        Assert.Equal("no rx", Lines(frm).Last())
        Assert.Equal("0/1", Status(frm, "RXTXCountToolStrip"))
    End Sub

    <Fact>
    Public Sub ContinuousSendingRepeatsUntilStopIsClicked()
        Connect(7)
        frm.cbConti.Checked = True
        frm.spCommandDelay.Value = 50
        Dim sendHidden, stillRunning As Boolean
        ' This timer fires on the UI thread while the send loop is still running. It records the
        ' button states mid-run, clicks stop, and then unticks `cbConti` itself, so `Send` returns
        ' even if stop failed.
        Dim stopper As New Timer With {.Interval = 1500}
        AddHandler stopper.Tick, Sub()
                                     stopper.Stop()
                                     sendHidden = Not frm.btSend.Visible
                                     Find(Of Button)(frm, "btStopConti").PerformClick()
                                     stillRunning = frm.cbConti.Checked
                                     frm.cbConti.Checked = False
                                 End Sub
        stopper.Start()

        Send("td")

        Assert.True(sendHidden)
        Assert.False(stillRunning)
        Assert.True(frm.btSend.Visible)
        Assert.True(Convert.ToInt32(Find(Of Label)(frm, "lbCounterR").Text) > 2)
    End Sub

    <Fact>
    Public Sub LoadSaveAndClearTheLists()
        Dim commands As String = Path.GetFullPath("my-commands.txt")
        Dim saved As String = Path.GetFullPath("saved-log.txt")
        File.WriteAllLines(commands, {"ms", "md"})
        File.Delete(saved)
        Connect(7)
        Send("sv")

        Answer(Sub() Find(Of Button)(frm, "btLoadCommands").PerformClick(), DialogResult.OK, commands)
        Answer(Sub() Find(Of Button)(frm, "btSaveFile").PerformClick(), DialogResult.OK, saved)

        Assert.Equal({"ms", "md"}, frm.cbSendBox.Items.Cast(Of String)())
        ' The saved file must equal every log line, each followed by a newline.
        Assert.Equal(String.Concat(Lines(frm).Select(Function(l) l & Environment.NewLine)), File.ReadAllText(saved))

        ' Answering No leaves the single reply to `sv` counted; Yes then resets the counter to 0.
        Answer(Sub() Find(Of Button)(frm, "btClearCounter").PerformClick(), DialogResult.No)
        Assert.Equal("1", Find(Of Label)(frm, "lbCounterR").Text)
        Assert.Equal("Clear Counter ?", Answer(Sub() Find(Of Button)(frm, "btClearCounter").PerformClick(), DialogResult.Yes))
        Assert.Equal("0", Find(Of Label)(frm, "lbCounterR").Text)
        Answer(Sub() Find(Of Button)(frm, "btClearListBox").PerformClick(), DialogResult.Yes)
        Assert.Empty(Lines(frm))
    End Sub

End Class
