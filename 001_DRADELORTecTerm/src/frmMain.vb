' Runs a serial-port terminal form: the user opens a COM port, sends commands typed into or loaded
' from a text file into cbSendBox, and watches traffic in a log list. A send writes the command,
' then pumps UI messages until SendTimer is disabled, either by its own tick as a timeout or by
' ComRec when a reply line arrives. Received text is read on the port's worker thread and handed
' to the UI thread, where it collects in scanline until a carriage return completes a reply.
' Replies containing both "." and ":" raise one counter label, and replies containing "[ERR]"
' raise the other. Continuous mode repeats the send loop, pausing between commands, until cbConti
' is unchecked.
Imports System.IO
Imports System.IO.Ports

Public Class frmMain

    Private ErrorText As String = String.Empty
    Private PinText As String = String.Empty
    ''' <summary>
    ''' Holds the last reply line ComRec saw. SendFString_COM clears it before sending and
    ''' afterwards treats a non-empty value as "reply received".
    ''' </summary>
    Private TagString As String = String.Empty
    Dim AppDir As String = String.Empty

    ''' <summary>
    ''' Receive accumulator shared by the DataReceived lambda, MyDataReceivedCOM, ComRec and
    ''' ClearComData. All of them run on the UI thread, so it is never touched from two threads at
    ''' once.
    ''' </summary>
    Dim scanline As String = ""
    ''' <summary>
    ''' Starts as the executable's folder and follows the folder of the last command file loaded.
    ''' </summary>
    Dim LoadFileDir As String = String.Empty
    Dim SaveFileDir As String = String.Empty

    ''' <summary>
    ''' Runs on the UI thread through BeginInvoke. RXToolStrip shows the length of the collected
    ''' text. RXCount counts calls, not lines.
    ''' </summary>
    Public Sub MyDataReceivedCOM(ByVal sender As Object, ByVal e As EventArgs)

        Dim lines As String()

        RXToolStrip.Text = scanline.Length.ToString()

        ' The caller has already removed every CR, so this split yields the whole scanline as a
        ' single entry.
        lines = scanline.Split(ControlChars.Cr)

        If lines.Length > 0 Then
            For i = 0 To lines.Length - 1
                If (lines(i) <> "") Then
                    ComRec(lines(i))
                    scanline = ""
                End If
            Next

        End If

        scanline = scanline.Trim()
        If (Not String.IsNullOrEmpty(scanline)) Then
        End If


        RXCount += 1
        SetRXTXCountToToolStrip()

    End Sub

    Private Sub ErrorChange()
        InfoAdd("ErrorChange: " & ErrorText)
    End Sub

    'Hier erfolgt die Aufbereitung der TagInformation vom Reader...
    Private Sub ComRec(ByVal RecBuff As String)
        Dim Count As Integer = -1

        If (RecBuff.Length > 0) Then

            ' Disabling the timer ends the wait loop in SendFString_COM, so a reply ends the wait
            ' before the timeout does.
            SendTimer.Enabled = False

            TagString = RecBuff
            scanline = ""
            InfoAdd(RecBuff)
            ' A line with "." and ":" counts only in lbCounterR, even if it also contains "[ERR]",
            ' because of the Exit Sub below.
            If RecBuff.Contains(".") AndAlso RecBuff.Contains(":") Then
                ' Parsing relies on the label holding integer text, which frmMain_Load and
                ' btClearCounter_Click set to "0".
                Count = System.Convert.ToInt32(lbCounterR.Text)
                Count += 1
                lbCounterR.Text = Count.ToString
                lbCounterR.Refresh()
                Exit Sub
            End If

            If RecBuff.Contains("[ERR]") Then
                Count = System.Convert.ToInt32(lbCounterN.Text)
                Count += 1
                lbCounterN.Text = Count.ToString
                lbCounterN.Refresh()
            End If

        End If
    End Sub

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        Me.Close()
    End Sub

    Private Sub InfoToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InfoToolStripMenuItem.Click
        MessageBox.Show("Sample Devices Ltd" & vbCrLf & _
                        "www.sample-devices.example" & vbCrLf & _
                        "(c)2017 / (25.10.2017)..VB" & vbCrLf & _
                        "DRADELOR TecTerm V1.1 (MultiPen)")
    End Sub

    Private Function CheckComports_Ex() As String

        Dim Ports As String()
        Dim ErgStr As String = String.Empty
        Ports = System.IO.Ports.SerialPort.GetPortNames()

        ' Each port name is followed by a CR, so the message box lists one port per line and is
        ' blank when no ports exist.
        For I As Integer = 0 To Ports.Length - 1
            ErgStr = ErgStr & Ports(I) + vbCr
        Next

        Return ErgStr

    End Function

    Private Sub btComport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btComport.Click
        MessageBox.Show(CheckComports_Ex())
    End Sub

    Private Sub frmMain_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Answering No cancels the close, so FormClosed and its port cleanup do not run.
        e.Cancel = (MessageBox.Show("Exit program ?", "Exit", MessageBoxButtons.YesNo) = DialogResult.No)
    End Sub

    Private Sub EnableButton(ByVal active As Boolean)

        btSend.Enabled = active

        ' The port number box is locked while connected, so PortName cannot drift from the open
        ' port.
        ComBox.Enabled = Not active
        ' Setting Checked to its current value raises no CheckedChanged. A changed value re-enters
        ' cbConnectCOM_CheckedChanged.
        cbConnectCOM.Checked = active

        If active Then
            ToolStripStatusLabel2.Text = "Connect"

        Else
            ToolStripStatusLabel2.Text = "Disonnect"
        End If

    End Sub

    Private Sub cbConnectCOM_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbConnectCOM.CheckedChanged

        Try

            If cbConnectCOM.Checked Then

                InfoAdd("Open Port " + ComBox.Value.ToString)

                ' The numeric value is appended to "COM", so a value of 3 opens "COM3".
                SerialPort1.PortName = "COM" + ComBox.Value.ToString        'Port1 festlegen
                ' RTS and DTR come from their check boxes before Open, so the lines start in the
                ' chosen state.
                SerialPort1.RtsEnable = cbRTSBox.Checked
                SerialPort1.DtrEnable = cbDTRBox.Checked
                SerialPort1.Open()

            Else
                InfoAdd("Close Port " + SerialPort1.PortName)
                SerialPort1.Close()

            End If

            EnableButton(SerialPort1.IsOpen)
            Pinchange(Nothing, Nothing)

        Catch ex As Exception
            InfoAdd(ex.Message)
            InfoAdd("Close Port " + ComBox.Value.ToString)
            SerialPort1.Close()
            ' Unchecking re-enters this handler through its Else branch, which closes the port
            ' again and calls EnableButton(False) to restore the disconnected UI.
            cbConnectCOM.Checked = False
        End Try

    End Sub

    Private Sub Pinchange(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Pin states are read only while the port is open; otherwise the info boxes keep their
        ' last values.
        If (SerialPort1.IsOpen) Then

            cbRTSInfo.Checked = SerialPort1.RtsEnable
            cbDTRInfo.Checked = SerialPort1.DtrEnable
            cbDSRInfo.Checked = SerialPort1.DsrHolding
            cbCTSInfo.Checked = SerialPort1.CtsHolding
            cbCDInfo.Checked = SerialPort1.CDHolding
        End If
    End Sub

    Private Sub InfoAdd(ByVal Value As String)
        Try
            ' Null or empty messages are dropped, so callers can pass exception text without
            ' checking it.
            If (String.IsNullOrEmpty(Value)) Then
                Exit Sub
            End If

            ListBox1.Items.Add(Value)
            ListBox1.SelectedIndex = ListBox1.Items.Count - 1

            ' After the 1001st entry is added, the whole log is emptied rather than trimmed.
            If ListBox1.Items.Count > 1000 Then
                ListBox1.Items.Clear()
            End If
        Catch ex As Exception
            ' Errors from the list itself are logged through this same method.
            InfoAdd(ex.Message)
        End Try
    End Sub

    Private Sub LoadToolTip()

        ToolTip1.SetToolTip(cbDTRBox, "Data Terminal Ready" + vbCrLf + "pin 4 on RS232" + vbCrLf + "Click to toggle")
        ToolTip1.SetToolTip(cbRTSBox, "Request To Send" + vbCrLf + "pin 7 on RS232" + vbCrLf + "Click to toggle")

        ToolTip1.SetToolTip(cbCTSInfo, "Clear To Send" + vbCrLf + "pin 8 on RS232")
        ToolTip1.SetToolTip(cbDSRInfo, "Data Set Ready" + vbCrLf + "pin 6 on RS232")
        ToolTip1.SetToolTip(cbDTRInfo, "Data Terminal Ready" + vbCrLf + "pin 4 on RS232")
        ToolTip1.SetToolTip(cbRTSInfo, "Request To Send" + vbCrLf + "pin 7 on RS232")
        ToolTip1.SetToolTip(cbCDInfo, "Carrier Detect" + vbCrLf + "pin 1 on RS232")

    End Sub

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The startup command file and the manual PDF are both looked up in this folder.
        AppDir = Path.GetDirectoryName(Application.ExecutablePath)
        LoadFileDir = AppDir
        ListBox1.Items.Clear()

        LoadToolTip()
        GetCommandFile()

        ' Counters start at "0" so that ComRec can parse them.
        lbCounterR.Text = "0"
        lbCounterN.Text = "0"

    End Sub

    Private Sub frmMain_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        SendTimer.Enabled = False

        ' Unchecking raises cbConti_CheckedChanged, which ends a running continuous loop and shows
        ' btSend again.
        cbConti.Checked = False

        Try
            SerialPort1.Close()
        Catch ex As Exception
            InfoAdd(ex.Message)
        End Try
    End Sub

    'löst bei Auftreten nach Set ENDE aus
    Private Sub SendTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SendTimer.Tick
        ' A tick means the reply timeout has passed. Disabling the timer releases the wait loop in
        ' SendFString_COM, which then finds TagString still empty.
        SendTimer.Enabled = False
    End Sub

    Public Sub Delay(ByVal MS As Integer)
        Dim dwTime As Integer
        If MS <= 0 Then Exit Sub
        ' With MS = 500, the loop spins until TickCount is 500 ms past the start.
        dwTime = Environment.TickCount + MS
        Do While (Environment.TickCount < dwTime)
            ' DoEvents keeps the form responsive, so serial replies and the Stop button are
            ' processed during the pause.
            Application.DoEvents()
        Loop
    End Sub

    Private Sub btSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btSend.Click

        Dim Data As String = cbSendBox.Text
        Dim Line As String = String.Empty
        Dim Pos As Integer

        ' Nothing is sent while the port is closed or the box is empty.
        If Not (SerialPort1.IsOpen) Or String.IsNullOrEmpty(Data) Then
            Exit Sub
        End If

        If cbConti.Checked Then
            ' In continuous mode, the Send button stays hidden until btStopConti_Click shows it
            ' again.
            btSend.Visible = False
        End If

        Try
            btSend.Enabled = False

            Do

                ' Everything from the first "/" on is dropped as a remark, so "A;B / note" becomes
                ' "A;B".
                Pos = Data.IndexOf("/")
                If Pos >= 0 Then
                    Data = Data.Substring(0, Pos)
                End If

                Data = Data.Trim()

                Pos = Data.IndexOf(";")

                If Pos >= 0 Then

                    ' Sends the segments one by one. For "A;B;C", A goes out, then B, and since no
                    ' ";" follows, the remainder C is sent by the check below.
                    While Pos >= 0

                        Line = Data.Substring(0, Pos)
                        Line = Line.Trim()

                        If Line.Length > 0 Then

                            SendFString_COM(Line)

                            Data = Data.Substring(Pos + 1)
                            Data = Data.Trim()

                            Pos = Data.IndexOf(";")
                        Else
                            ' An empty segment stops the splitting. For ";A" the segment before
                            ' ";" is empty, so the whole ";A" is then sent as one command.
                            Pos = -1
                        End If
                        ' Sends the text after the last semicolon as the final command of the
                        ' pass.
                        If Pos = -1 And Data.Length > 0 Then
                            SendFString_COM(Data)
                        End If
                    End While
                Else
                    SendFString_COM(Data)
                End If


                ' Lets a click on Stop clear cbConti before the loop condition is checked.
                Application.DoEvents()
            Loop While cbConti.Checked

        Finally
            btSend.Enabled = True
        End Try

    End Sub

    'RX und TX Count
    Dim TXCount As Integer = 0
    Dim RXCount As Integer = 0
    Private Sub SetRXTXCountToToolStrip()
        ' Shows received over sent call counts, for example "5/3".
        RXTXCountToolStrip.Text = RXCount.ToString + "/" + TXCount.ToString

    End Sub
    Private Sub SendFData_COM(ByVal RData() As Char, ByVal len As Integer)
        Try
            ' Writes every char of the array. TXToolStrip then shows that count, including any "@"
            ' prefix and CR.
            SerialPort1.Write(RData, 0, RData.Length)

            TXToolStrip.Text = RData.Length.ToString
            TXCount += 1
            SetRXTXCountToToolStrip()

        Catch ex As Exception
            InfoAdd(ex.Message)
        End Try

    End Sub

    'Gibt TRUE zurück, wenn EINE Datensatzantwort empfangen wurde...
    Public Function SendFString_COM(ByVal RData As String) As Boolean

        Dim Result As Boolean = False

        ' Both the stored reply and the port buffers are cleared, so the result reflects only the
        ' answer to this command.
        ClearComData()
        ClearComBuffer()

        ' With both boxes checked, "ABC" is sent as "@ABC" plus CR, five chars.
        If (cbESC.Checked) Then
            RData = "@" & RData
        End If

        If cbCR.Checked Then
            RData = RData + vbCr
        End If

        InfoAdd("Send -> Reader:" & RData)
        SendFData_COM(RData.ToCharArray, RData.Length - 1)

        ' The wait lasts until SendTimer_Tick (timeout) or ComRec (reply) disables the timer.
        ' DoEvents runs other UI handlers meanwhile.
        SendTimer.Enabled = True
        While SendTimer.Enabled
            Application.DoEvents()
        End While

        ' True when ComRec stored a reply during the wait.
        Result = Not String.IsNullOrEmpty(TagString)

        If Not Result Then
            InfoAdd("no rx")
        End If

        If cbConti.Checked Then
            ' In continuous mode, waits spCommandDelay milliseconds before the next command.
            Delay(System.Convert.ToInt32(spCommandDelay.Value))
        End If

        Return Result

    End Function

    Private Sub ClearComBuffer()
        If (SerialPort1.IsOpen) Then
            ' Discards unread input and unsent output left from earlier traffic.
            SerialPort1.DiscardInBuffer()
            SerialPort1.DiscardOutBuffer()
        End If
    End Sub

    Private Sub ClearComData()
        TagString = ""
        scanline = ""
    End Sub

    Private Sub SerialPort1_PinChanged(ByVal sender As Object, ByVal e As System.IO.Ports.SerialPinChangedEventArgs) Handles SerialPort1.PinChanged

        Select Case (e.EventType)
            Case SerialPinChange.Break
                PinText = "Break"
            Case SerialPinChange.CDChanged
                PinText = "CDChange"
            Case SerialPinChange.CtsChanged
                PinText = "CtsChange"
            Case SerialPinChange.DsrChanged
                PinText = "DsrChange"
            Case SerialPinChange.Ring
                PinText = "Ring"
        End Select

        ' Invoke blocks the port's worker thread until Pinchange has run on the UI thread.
        Me.Invoke(New EventHandler(AddressOf Pinchange))

    End Sub

    ''' <summary>
    ''' Runs on a serial port worker thread, which only reads the text and hands it to the UI
    ''' thread. There it piles up in scanline until a CR arrives. Then every CR is removed and
    ''' MyDataReceivedCOM takes the text. For example, "A\rB\r" reaches MyDataReceivedCOM as the
    ''' single entry "AB".
    ''' </summary>
    Private Sub SerialPort1_DataReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs) Handles SerialPort1.DataReceived

        Dim received As String = SerialPort1.ReadExisting()

        Try
            ' BeginInvoke does not wait for the UI thread, which may be closing the port or the form.
            Me.BeginInvoke(New Action(
                Sub()
                    scanline += received

                    If (scanline.IndexOf(ControlChars.Cr) >= 0) Then

                        scanline = scanline.Replace(vbCr, "")

                        If (Not scanline.Length <= 0) Then
                            MyDataReceivedCOM(Me, EventArgs.Empty)
                        End If

                    End If
                End Sub))
        Catch ex As InvalidOperationException
            ' The form is already gone: nothing is left to show the text.
        End Try

    End Sub

    Private Sub SerialPort1_ErrorReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialErrorReceivedEventArgs) Handles SerialPort1.ErrorReceived
    End Sub

    Private Sub cbRTSBox_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbRTSBox.Click

        If cbRTSBox.Checked Then
            SerialPort1.RtsEnable = True
            InfoAdd("RTS On")
        Else
            SerialPort1.RtsEnable = False
            InfoAdd("RTS OFF")
        End If

        ' Re-reads all pin states so the info boxes show the new RTS/DTR level.
        PinText = "RTSClick"
        Pinchange(Nothing, Nothing)

    End Sub

    Private Sub cbDTRBox_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbDTRBox.Click

        If cbDTRBox.Checked Then
            SerialPort1.DtrEnable = True
            InfoAdd("DTR On")
        Else
            SerialPort1.DtrEnable = False
            InfoAdd("DTR OFF")
        End If

        PinText = "DTRClick"
        Pinchange(Nothing, Nothing)

    End Sub

    Private Sub SendBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        If e.KeyChar = ChrW(Keys.Enter) Then
            btSend_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' After the CRs are removed, the log shows "TesterLast ".
        Dim Data As String = vbCr + "Tester" + vbCr + "Last " + vbCr

        Data = Data.Replace(vbCr, "")

        InfoAdd(Data)

    End Sub

    Private Sub WriteListBoxToFile1(ByVal filename As String)

        Dim Stream As StreamWriter

        ' CreateText creates the file or empties an existing one, so the saved log replaces
        ' earlier contents.
        Stream = File.CreateText(filename)
        Stream.BaseStream.Seek(0, SeekOrigin.Begin)
        ' Write All Listbox Items
        For i = 0 To ListBox1.Items.Count - 1
            Stream.WriteLine(ListBox1.Items(i).ToString)
        Next

        Stream.Close()

    End Sub

    Private Sub WriteListBoxToFile(ByVal filename As String)
        ' OpenOrCreate keeps an existing file's length. Writing starts at offset 0 over whatever
        ' was there.
        Dim Stream As FileStream = New FileStream(filename, FileMode.OpenOrCreate, FileAccess.Write)
        Dim Writer As StreamWriter = New StreamWriter(Stream)
        Writer.BaseStream.Seek(0, SeekOrigin.Begin)
        ' Write All Listbox Items
        For I = 0 To ListBox1.Items.Count - 1
            Writer.WriteLine(ListBox1.Items(I).ToString)
        Next

        Writer.Close()
        Stream.Close()
    End Sub

    'Einlesen der Command-Datei
    Private Sub GetFileListeEx1(ByRef MyBox As ComboBox, ByVal filename As String)

        Dim Stream As StreamReader

        ' A missing file leaves the command list as it was.
        If Not File.Exists(filename) Then
            Exit Sub
        End If

        Stream = File.OpenText(filename)
        MyBox.Items.Clear()

        While Not Stream.EndOfStream
            MyBox.Items.Add(Stream.ReadLine())
        End While

        Stream.Close()

        If (MyBox.Items.Count > 0) Then
            ' The first line is preselected, so it becomes the text that Send uses.
            MyBox.SelectedIndex = 0
        End If

    End Sub

    Private Sub GetFileListeEx(ByRef MyBox As ComboBox, ByVal filename As String)

        ' FileMode.Open throws when the file does not exist.
        Dim Stream As New FileStream(filename, FileMode.Open, FileAccess.Read, FileShare.Read)
        Dim Reader As New StreamReader(Stream)

        Reader.BaseStream.Seek(0, SeekOrigin.Begin)
        MyBox.Items.Clear()
        While Not Reader.EndOfStream
            MyBox.Items.Add(Reader.ReadLine())
        End While

        Reader.Close()
        Stream.Close()

    End Sub

    'read Command Box from file...
    Private Sub GetCommandFile()
        Dim fileName As String

        ' At startup, LoadFileDir is the executable's folder, so Command.txt is read from there.
        fileName = LoadFileDir & "\Command.txt"
        GetFileListeEx1(cbSendBox, fileName)

    End Sub

    Private Sub btLoadCommands_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btLoadCommands.Click

        OFileDialog1.InitialDirectory = LoadFileDir
        OFileDialog1.FileName = "Command.txt"

        If OFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            GetFileListeEx1(cbSendBox, OFileDialog1.FileName)
            ' Remembers the chosen folder for the next open dialog.
            LoadFileDir = Path.GetDirectoryName(OFileDialog1.FileName)
        End If

    End Sub

    Private Sub btSaveFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btSaveFile.Click

        ' SaveFileDir is empty until the first save, so the dialog first opens in its default
        ' folder.
        SFileDialog1.InitialDirectory = SaveFileDir

        If SFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            WriteListBoxToFile1(SFileDialog1.FileName)
            SaveFileDir = Path.GetDirectoryName(SFileDialog1.FileName)
        End If


    End Sub

    Private Sub btClearListBox_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btClearListBox.Click

        If (MessageBox.Show("Clear Listbox ?", "Info", MessageBoxButtons.YesNo) = DialogResult.Yes) Then
            ListBox1.Items.Clear()
        End If

    End Sub

    Private Sub btManual_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btManual.Click

        Dim FileStr As String = AppDir & "\[TLB-30-Commands].pdf"

        Try
            ' Process.Start opens the PDF with the application associated with that file type;
            ' failures are shown to the user.
            System.Diagnostics.Process.Start(FileStr)

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Sub

    Private Sub cbSound_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub btStopConti_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btStopConti.Click
        ' Clearing cbConti ends the Do loop in btSend_Click after its current pass.
        cbConti.Checked = False
        btSend.Visible = True
    End Sub

    Private Sub cbConti_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbConti.CheckedChanged
        ' Showing the Send button again also happens when the box is unchecked directly or at form
        ' close.
        If (Not cbConti.Checked) Then
            btStopConti_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub DelayTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub spCommandDelay_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub btClearCounter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btClearCounter.Click

        If (MessageBox.Show("Clear Counter ?", "Info", MessageBoxButtons.YesNo) = DialogResult.Yes) Then
            ' Both counters are reset to "0", which keeps them parseable by ComRec.
            lbCounterR.Text = "0"
            lbCounterN.Text = "0"
        End If

    End Sub

    Private Sub cbSendBox_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cbSendBox.KeyPress
        ' Enter in the command box sends its current text, just like the Send button.
        If e.KeyChar = ChrW(Keys.Enter) Then
            btSend_Click(Nothing, Nothing)
        End If
    End Sub

End Class
