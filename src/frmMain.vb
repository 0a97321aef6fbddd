''' <summary>
''' Main window of a tool that edits a waveform table (dataTable), draws it in PanelData1 and
''' exchanges it with a USB HID generator unit through frmConnectAudioGen. Load first checks for a
''' single instance, checks the registry version and restores the window geometry; it then fills the
''' wave list and runs the connection dialog. After that, the connectionLost event and
''' WM_DEVICECHANGE messages keep the connection state current. The table can be built from a wave
''' function, cleared, imported or exported as CSV, or sent and received as four 64-byte packets,
''' and each change is followed by a redraw of PanelData1. setOnLineLed is where the device buttons
''' are enabled or disabled for each connection state.
''' </summary>
Public Class frmMain

    'byte buffer for dialog tool
    Dim RxTable(256) As Byte
    ''' <summary>
    ''' Both buffers are declared with upper bound 256, so they hold 257 bytes. The packet transfers
    ''' fill and read only indices 0 to 255.
    ''' </summary>
    Dim TxTable(256) As Byte

    Private Sub frmMain_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        'save form position and dimantion
        If Me.Location.X < 0 Or Me.Location.Y < 0 Then
        Else
            ' The position is stored only when both coordinates are non-negative, so a window
            ' placed off-screen to the left or top does not bring back that position on the next
            ' load. The size is always stored.
            reg.registryWrite("Status", "MainPosX", Me.Location.X)
            reg.registryWrite("Status", "MainPosY", Me.Location.Y)
        End If
        reg.registryWrite("Status", "MainWidth", Me.Size.Width)
        reg.registryWrite("Status", "MainHeight", Me.Size.Height)

        If flagDebug Then
            logTitle("AudioGen program exit.")
            logMsg(MessageType.Info, "DELAY 2 sec.")
            System.Threading.Thread.Sleep(1000)
        End If

    End Sub

    Private flagZoom As Boolean = False
    ''' <summary>
    ''' Zoom level, kept between 0 and 2 by btnPlus_Click and btnMinus_Click. At 0 the data panel
    ''' follows its container's size.
    ''' </summary>
    Private zoom As Integer

    Public eventString As String
    Public pw As Integer

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim LocX As Integer
        Dim LocY As Integer
        Dim RecSize As Drawing.Size

        ' registry path parameter key
        reg.registryKeyValue = REGISTRY_KEY

        '******************** CHK ALREADY RUNNING ********************

        If AlreadyRunning() = True Then End

        '******************** GET FLAG DEBUG FROM REGISTRY *******************
        flagDebug = reg.registryRead("Main", "Debug", False)

        '******************** UPDATE REGISTRY VERSION DATA *******************
        updateRegistry()

        '******************** FILENAME DEBUG LOG *******************
        debugLogFileName = reg.registryRead("Main", "DebugLogPath", getdataDir) + "\" + DEBUG_LOG_FILENAME

        '******************** DEBUG LOG FILE *******************
        'if debug flag is on and enable debug log = true then open the log form
        'use the log class to write on the target log selected, LogType on CONFIG tab
        If flagDebug And reg.registryRead("Main", "EnableDebugLog", False) Then
            ' The debug flag was read before updateRegistry ran, so its value stays in memory even
            ' if the version check wipes the registry.
            frmLog.Show()
        End If

        '******************** RECOVER REGISTRY WINDOW POSITION *******************

        LocX = reg.registryRead("Status", "MainPosX", 0)
        ' Defaults of 0 put a first-run window at the top-left corner. The size defaults keep the
        ' designer size.
        LocY = reg.registryRead("Status", "MainPosY", 0)

        RecSize.Width = reg.registryRead("Status", "MainWidth", Me.Size.Width)
        RecSize.Height = reg.registryRead("Status", "MainHeight", Me.Size.Height)

        'set form position and dimension
        Me.Location = New Point(LocX, LocY)
        Me.Size = RecSize
        ' RecSize is reused after being assigned to the form, so the data panel starts at a fixed
        ' 512 x 512 drawing area.
        RecSize.Height = 512
        RecSize.Width = 512
        PanelData1.Location = New Point(0, 0)
        PanelData1.Size = RecSize

        '******************** LOAD INITIAL W.FORM DATA TABLE *******************
        WaveForm.WaveList(Me.cmbWave)

        If flagDebug = False Then
            ' Without debug the table-number selector is hidden, so table reads and writes use
            ' whatever value it already holds.
            nudTableNr.Visible = False
            lblTableNr.Visible = False
        End If

        '******************** TRY TO CONNECT DEVICE *******************

        logTitle("Connect USB")

        ' Start identification of the HID Device
        frmConnectAudioGen.ShowDialog()
        ' ShowDialog blocks until the connection dialog closes, so its status is final when it is
        ' tested here. The handler for later disconnects is attached only after this first
        ' attempt.
        If frmConnectAudioGen.status = onLineStatus.onLine Then
            setOnLineLed(onLineStatus.onLine)
            frmConnectAudioGen.startContinuosRxData()
            logMsg(MessageType.Info, "AudioGen: unit CONNECTED.")
        Else
            setOnLineLed(onLineStatus.offLine)
            logMsg(MessageType.Warning, "AudioGen: unit NOT CONNECTED.")
        End If

        'add event connection lost
        AddHandler frmConnectAudioGen.connectionLost, AddressOf connectionOff

        logTitle("Start Connection executed")

    End Sub

    ''' <summary>
    ''' Runs when frmConnectAudioGen raises connectionLost. It clears the shared firmware version
    ''' fields so that other views no longer show data from the unit that went away.
    ''' </summary>
    Private Sub connectionOff(ByVal sender As Object, ByVal status As String)

        'reset version firmware
        versionFW = "--.--"
        descrFW = ""

        'set off line led
        setOnLineLed(onLineStatus.offLine)
        logMsg(MessageType.Warning, "AudioGen: unit NOT CONNECTED.")

    End Sub

    ''' <summary>
    ''' The status is compared against the onLineStatus values. A value outside these cases leaves
    ''' the buttons as they were and sets the status image to Nothing.
    ''' </summary>
    Private Sub setOnLineLed(ByVal status As Integer)
        Dim ledImage As System.Drawing.Bitmap = Nothing

        Select Case status
            Case onLineStatus.offLine
                Me.btnDisconnect.Enabled = False
                Me.btnRxTable.Enabled = False
                Me.btnTxTable.Enabled = False
                Me.tssOnLine.Text = "Off Line"
                ledImage = My.Resources.red_off
            Case onLineStatus.inProgress
                Me.btnDisconnect.Enabled = False
                Me.btnRxTable.Enabled = False
                Me.btnTxTable.Enabled = False
                Me.tssOnLine.Text = "Connecting"
                ledImage = My.Resources.red_on
            Case onLineStatus.onLine
                Me.btnDisconnect.Enabled = True
                Me.btnRxTable.Enabled = True
                Me.btnTxTable.Enabled = True
                Me.tssOnLine.Text = "On Line"
                ledImage = My.Resources.green_blink
            Case onLineStatus.onLineLogging
                Me.btnDisconnect.Enabled = True
                Me.btnRxTable.Enabled = True
                Me.btnTxTable.Enabled = True
                Me.tssOnLine.Text = "Collecting Data"
                ledImage = My.Resources.yellow_blink
            Case onLineStatus.onHold
                Me.btnDisconnect.Enabled = False
                Me.btnRxTable.Enabled = False
                Me.btnTxTable.Enabled = False
                Me.tssOnLine.Text = "On Hold"
                ledImage = My.Resources.red_on
            Case onLineStatus.wait
                Me.btnDisconnect.Enabled = False
                Me.btnRxTable.Enabled = False
                Me.btnTxTable.Enabled = False
                Me.tssOnLine.Text = "WAIT..."
                ledImage = My.Resources.red_on
        End Select

        Me.tssOnLine.Image = ledImage
        ' Forces an immediate repaint so the new state shows even while a long connect or device
        ' operation keeps the UI thread busy.
        Me.Refresh()

    End Sub

    Private Sub updateRegistry()
        Dim registryVersion As String

        ' get actual registry version from Winform
        registryVersion = reg.registryRead("Main", "Version", "01.00")

        ' A missing version reads as "01.00", so a fresh install matches and nothing is deleted.
        ' Any other stored version wipes the settings and stamps "01.00".
        Select Case registryVersion

            Case "01.00"
            Case Else
                ' delete all registry database
                reg.registryDelete(Nothing, Nothing)

                ' write actual registry version 
                registryVersion = "01.00"
                reg.registryWrite("Main", "Version", registryVersion)
        End Select

    End Sub

    ''' <summary>
    ''' Returns True only when another process with the same name started before this one. The
    ''' newest instance therefore quits, and the first one keeps running. The current process
    ''' compares equal to itself, so it never triggers the message.
    ''' </summary>
    Private Function AlreadyRunning() As Boolean
        Dim pc As Process, pname As String, ary() As Process, i As Integer

        pc = Process.GetCurrentProcess()
        pname = pc.ProcessName
        ary = Process.GetProcessesByName(pname)

        ' A single match is this process itself.
        If ary.Length = 1 Then Return False

        For i = 0 To ary.Length - 1

            If Date.Compare(ary(i).StartTime, pc.StartTime) < 0 Then
                MessageBox.Show("Another instance is already running.", _
                        "Already Running [" + pname + "]", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return True
            End If
        Next

        Return False

    End Function

    Private Sub importTable()
        Dim filePath As String
        Dim rdFile As IO.StreamReader
        Dim string1 As String
        Dim string2 As String
        Dim recFields() As String
        Dim aLines() As String
        Dim i As Integer

        ' SELECT FILE TO IMPORT
        With OpenFileDialog1
            .DefaultExt = "csv"
            .InitialDirectory = getdataDir()
            .FileName = FILENAME_EXPORT
            .Filter = "Csv files (*.csv)|*.csv|All files (*.*)|*.*"
            .FilterIndex = 1
            .CheckFileExists = True
            .Title = "Import Arbitrary Generator Table"
        End With

        If OpenFileDialog1.ShowDialog <> Windows.Forms.DialogResult.OK Then
            Exit Sub
        End If

        Try

            logTitle("Import Data Table")

            filePath = OpenFileDialog1.FileName

            'Pass the file name to a StreamReader.
            rdFile = New IO.StreamReader(filePath)

            string1 = rdFile.ReadToEnd()
            rdFile.Close()

            ' The first line is the header, so data line i is read from aLines(i + 1), and ASSE_X
            ' + 1 data lines are expected.
            aLines = string1.Split(Environment.NewLine)

            ' get first line with delta and digits config
            string2 = aLines(0)
            recFields = string2.Split(SEPARATOR)

            ' load wave file into data table
            For i = 0 To ASSE_X
                string2 = aLines(i + 1)
                recFields = string2.Split(SEPARATOR)
                ' Field 1 is the value column written by exportTable. For example, the line
                ' "5;200" sets dataTable(5) to 200.
                dataTable(i) = recFields(1)
            Next

        Catch e As Exception
            ' If the file has too few lines or fields, the index error lands here. Entries loaded
            ' before the failing line keep their new values.
            MessageBox.Show(e.Message, "Import file", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

        ' The panel is redrawn whether or not the import succeeded.
        PanelData1.Refresh()

    End Sub

    Private Sub exportTable()
        Dim fileName As String = Nothing
        Dim wrFile As IO.StreamWriter
        Dim i As Integer

        ' SELECT FILE TO EXPORT
        With SaveFileDialog1
            .DefaultExt = "csv"
            .InitialDirectory = getdataDir()
            .FileName = FILENAME_EXPORT
            .Filter = "Csv files (*.csv)|*.csv|All files (*.*)|*.*"
            .FilterIndex = 1
            .OverwritePrompt = True
            .Title = "Export Arbitrary Generator Table"
        End With

        If SaveFileDialog1.ShowDialog <> Windows.Forms.DialogResult.OK Then
            Exit Sub
        End If

        Try
            logTitle("Export Data Table")

            Try

                fileName = SaveFileDialog1.FileName
                'open the file for writing
                wrFile = New IO.StreamWriter(fileName, False)

                logMsg(MessageType.Info, "Open file: " & fileName & ".")

                'write header
                wrFile.Write("STEP;VALUE" & vbCrLf)

                'write datas
                For i = 0 To ASSE_X
                    ' Writes ASSE_X + 1 rows, one per step, in the "step;value" layout that
                    ' importTable reads back.
                    wrFile.Write(i.ToString & SEPARATOR & dataTable(i).ToString & vbCrLf)

                Next

                'close the output file
                wrFile.Close()

            Catch e As Exception
                ' A write failure is logged and shown here and ends the export without the
                ' record-count messages.
                logMsg(MessageType.Failure, "Exporting to file: " & fileName & " error: " & e.Message)
                MsgBox("Error exporting the data table." & vbCr & e.Message)
                Exit Sub
            End Try

            logMsg(MessageType.Info, CommonFunctions.ASSE_X.ToString() & " records written.")

            logMsg(MessageType.Info, "Close file: " & fileName & ".")

        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' Signature used to marshal calls from non-UI threads onto the form's thread.
    ''' </summary>
    Private Delegate Sub MarshalToForm(ByVal action As String, ByVal textToAdd As String)

    Public Sub MyMarshalToForm(ByVal action As String, ByVal textToDisplay As String)

        Dim args(1) As Object
        Dim mtof As MarshalToForm

        args(0) = action
        args(1) = textToDisplay

        mtof = New MarshalToForm(AddressOf AccessForm)

        ' Control.Invoke runs AccessForm synchronously on the UI thread. args must match the
        ' delegate's (action, text) parameter order.
        Me.Invoke(mtof, args)

    End Sub

    Private Sub AccessForm(ByVal action As String, ByVal formText As String)

        Try

            Select Case action

                Case "AddItemToListBox"

                Case Else

            End Select

        Catch Exp As Exception

            frmMain.DisplayException(Me.Name, Exp)
            Throw

        End Try

    End Sub


    'Display any exceptions that the class throws.
    Public Shared Sub DisplayException(ByVal moduleName As String, _
                                       ByVal e As Exception)

        Dim mess As String
        Dim caption As String
        ' Builds a three-line message from the exception text, the caller-supplied module name and
        ' the name of the method that threw.
        mess = "Exception: " + e.Message + ControlChars.CrLf _
                    + "Module: " + moduleName + ControlChars.CrLf _
                    + "Method: " + _
                        e.TargetSite.Name

        caption = "Unexpected Exception"

        MessageBox.Show(mess, caption, _
                            MessageBoxButtons.OK)

    End Sub


    'connect and disconnect the device
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)

        ' Windows message sent when devices are added or removed. In this handler it is never
        ' passed on to the base WndProc.
        Const WM_DEVICECHANGE As Int32 = &H219

        Select Case m.Msg

            Case WM_DEVICECHANGE

                Try

                    ' wParam 7 is the Windows "device nodes changed" notification. A connection is
                    ' attempted only while the unit is not online, so an already connected unit is
                    ' not reopened.
                    If m.WParam.ToInt32 = &H7 And Not (frmConnectAudioGen.status = onLineStatus.onLine) Then

                        'The device configuration of the system has changed.
                        logMsg(MessageType.Info, "MAIN: AudioGen unit board searching...")

                        ' start auto connection sub
                        frmConnectAudioGen.tryToConnect()

                        If frmConnectAudioGen.status = onLineStatus.onLine Then
                            setOnLineLed(onLineStatus.onLine)
                            frmConnectAudioGen.startContinuosRxData()
                            logMsg(MessageType.Info, "MAIN: AudioGen unit CONNECTED.")
                            logTitle("Start Connection executed")
                        Else
                            setOnLineLed(onLineStatus.offLine)
                            logMsg(MessageType.Failure, "MAIN: AudioGen unit Connection failed")
                        End If

                        Exit Sub
                    End If

                    'check if hid is already connected
                    If frmConnectAudioGen.comm.FindTheHid = True Then

                        Exit Sub

                    Else

                        ' disconnected
                        frmConnectAudioGen.status = onLineStatus.offLine
                        setOnLineLed(onLineStatus.offLine)
                        logMsg(MessageType.Info, "MAIN: AudioGen unit OFF LINE.")

                    End If

                Catch Exp As Exception

                    frmMain.DisplayException(Me.Name, Exp)
                    Throw

                End Try

            Case Else
                ' Let the base form process the message.
                MyBase.WndProc(m)
        End Select

    End Sub

    Private Sub mnuImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuImport.Click
        importTable()
    End Sub

    Private Sub mnuExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExport.Click
        exportTable()
    End Sub

    Private Sub mnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        Me.Close()
    End Sub

    Private Sub mnuAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAbout.Click
        frmAbout.ShowDialog()
    End Sub

    Private Sub mnuUserGuide_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuUserGuide.Click
        ' The guide is expected next to the executable.
        Dim tmpFileName As String = IO.Path.Combine(Application.StartupPath, "Audio Generator User Guide.pdf")
        If System.IO.File.Exists(tmpFileName) = True Then
            If Environment.OSVersion.Platform = PlatformID.Unix Then
                ' Mono's Process.Start can't open a document: the desktop's opener does.
                System.Diagnostics.Process.Start("xdg-open", """" & tmpFileName & """")
            Else
                System.Diagnostics.Process.Start(tmpFileName)
            End If
        Else
            logMsg(MessageType.Warning, "User Guide not found." + vbCrLf + "[" + tmpFileName + "]")
            MsgBox("User Manual not found." + vbCrLf + "[" + tmpFileName + "]", MsgBoxStyle.Exclamation, "Audio Generator")
        End If
    End Sub

    Private Sub btnRxTable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRxTable.Click
        ' The initial allocation is replaced by each array returned from receiveBuffer.
        Dim tmppacket(64) As Byte

        If Not (frmConnectAudioGen.status = onLineStatus.onLine) Then
            Exit Sub
        End If

        ' The command is the read code followed by the table number and a carriage return. The
        ' unit's reply is then read as four consecutive 64-byte packets.
        frmConnectAudioGen.sendCMD(CMD_ReadTable & nudTableNr.Value.ToString & vbCr)

        tmppacket = frmConnectAudioGen.receiveBuffer(64)
        ' Packets land at offsets 0, 64, 128 and 192. For example, the third packet fills
        ' RxTable(128) through RxTable(191), for 256 bytes in total.
        Array.Copy(tmppacket, 0, RxTable, 0, 64)

        tmppacket = frmConnectAudioGen.receiveBuffer(64)
        Array.Copy(tmppacket, 0, RxTable, 64, 64)

        tmppacket = frmConnectAudioGen.receiveBuffer(64)
        Array.Copy(tmppacket, 0, RxTable, 128, 64)

        tmppacket = frmConnectAudioGen.receiveBuffer(64)
        Array.Copy(tmppacket, 0, RxTable, 192, 64)

        ' The received buffer becomes the displayed table, and the redraw shows it.
        dataTable = RxTable
        PanelData1.Refresh()

    End Sub

    Private Sub btnTxTable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTxTable.Click
        ' Upper bound 63 gives exactly 64 bytes, the size of each packet sent.
        Dim tmppacket(63) As Byte

        If Not (frmConnectAudioGen.status = onLineStatus.onLine) Then
            Exit Sub
        End If

        TxTable = dataTable

        ' The send command with the table number goes first. The unit then receives the table in
        ' four 64-byte slices, in order.
        frmConnectAudioGen.sendCMD(CMD_SendTable & nudTableNr.Value.ToString & vbCr)

        Array.Copy(TxTable, 0, tmppacket, 0, 64)
        ' Each slice is copied into the same packet buffer before sending, so tmppacket is
        ' overwritten on each step.
        frmConnectAudioGen.sendBuffer("S", tmppacket)

        Array.Copy(TxTable, 64, tmppacket, 0, 64)
        frmConnectAudioGen.sendBuffer("S", tmppacket)

        Array.Copy(TxTable, 128, tmppacket, 0, 64)
        frmConnectAudioGen.sendBuffer("S", tmppacket)

        Array.Copy(TxTable, 192, tmppacket, 0, 64)
        frmConnectAudioGen.sendBuffer("S", tmppacket)

    End Sub

    Private Sub btnReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Sends the reset command only while the unit is online.
        If Not (frmConnectAudioGen.status = onLineStatus.onLine) Then
            Exit Sub
        End If
        frmConnectAudioGen.sendCMD(CMD_RESETPIC)
    End Sub

    Private Sub cbGrid_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbGrid.CheckStateChanged
        ' The grid choice is saved before the panel redraws its scale.
        reg.registryWrite("Scale", "FullGrid", Me.cbGrid.Checked)
        Me.PanelData1.refreshScale()
    End Sub

    Private Sub btnPlus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPlus.Click
        ' Each step up calls plus once, so the level can never exceed 2 and stays in step with the
        ' panel's own zoom.
        If zoom < 2 Then
            zoom += 1
            Me.PanelData1.plus()
        End If
    End Sub

    Private Sub btnMinus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMinus.Click
        If zoom > 0 Then
            zoom -= 1
            Me.PanelData1.minus()
        End If
    End Sub

    Private Sub btnFunction_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFunction.Click

        ' Rebuilds the whole table from the selected wave type, the period and two parameters.
        ' Each value is converted with CShort, so a value outside the Short range raises an
        ' overflow.
        dataTable = WaveForm.waveArray(CShort(cmbWave.SelectedIndex), CShort(nudPeriod.Value), CShort(nudParametro_1.Value), CShort(nudParametro_2.Value))

        PanelData1.Refresh()

    End Sub

    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        ' Clears ASSE_X + 1 entries, that is, indices 0 to ASSE_X.
        Array.Clear(dataTable, 0, ASSE_X + 1)
        PanelData1.Refresh()
    End Sub

    Private Sub cmbWave_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbWave.SelectedIndexChanged
        ' Called with the new index each time the selection changes, before any table is built.
        WaveForm.waveParameters(CShort(cmbWave.SelectedIndex))
    End Sub


    Private Sub panelWaveForm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles panelWaveForm.Resize
        ' The data panel tracks its container only at zoom 0. When zoomed in, its size is left as
        ' plus set it.
        If zoom = 0 Then
            PanelData1.Size = panelWaveForm.Size
        End If
    End Sub

    Private Sub btnDisconnect_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDisconnect.Click
        ' Sends the same reset command as btnReset_Click, and only while the unit is online.
        If Not (frmConnectAudioGen.status = onLineStatus.onLine) Then
            Exit Sub
        End If
        frmConnectAudioGen.sendCMD(CMD_RESETPIC)
    End Sub

End Class
