' Shows the application's debug log in a window and saves its own position and logging options in
' the registry. The constructor restores the saved position. Load subscribes displayMsg to the Log
' event and logs a system banner. FormClosing saves the position and unsubscribes. Messages may
' come from any thread, so displayMsg and MyMarshalToForm move them onto the UI thread.
' SetDisplayText then trims each message, can expand sent command IDs through findCMD, and appends
' it to an owner-drawn list box that DrawItem colours by a type digit.
Imports System.Reflection, System.IO

Public Class frmLog
    Private Delegate Sub MarshalToForm(ByVal text As String, ByVal textType As Integer)
    Public Delegate Sub ChangeTextControlDelegate(ByVal newText As String, ByVal messageType As Integer)
    Public Shared lockFile As New Object

    Private msg As String
    Private portList As ArrayList = New ArrayList
    ''' <summary>
    ''' Filled in Load, so findCMD must not run before the form has loaded.
    ''' </summary>
    Private CMDtable As Hashtable
    ''' <summary>
    ''' Kept as fields so Load can apply the position read in the constructor a second time.
    ''' </summary>
    Private frmX, frmY As Integer
    Private frameW As New DetectFramework

    Public Sub New()
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Try
            ' Any failure reading or applying the saved position is ignored, leaving the
            ' designer's default location.
            frmX = reg.registryRead("Main", "DebugPosX", 0)
            frmY = reg.registryRead("Main", "DebugPosY", 0)
            Me.Location = New Point(frmX, frmY)
        Catch
        End Try
    End Sub

    Private Sub frmLog_Load(ByVal sender As Object, _
                            ByVal e As System.EventArgs) _
                            Handles Me.Load

        Dim S As String = Path.GetFileName(Application.ExecutablePath)

        Me.Location = New Point(frmX, frmY)
        Me.Text = "Debug Log  [" & S & "]"

        ' Paired with the RemoveHandler in FormClosing; without it the Log event would keep
        ' calling into a closed form.
        AddHandler Log.logMsgEvt, AddressOf displayMsg
        CMDtable = CommonAudioGen.GetCMDTable()

        ' Read message type constants
        Dim fields() As System.Reflection.FieldInfo = _
                GetType(Log.MessageType).GetFields()
        ' GetFields on an enum also returns its instance value field; IsLiteral keeps only the
        ' named members, giving a "value: Name" legend for tbMessageType.
        For Each item As FieldInfo In fields
            If item.IsLiteral Then
                msg &= CInt(item.GetValue(Nothing)) & ": " & _
                        item.Name & vbNewLine
            End If
        Next item
        tbMessageType.Text = msg

        CommonFunctions.flagAliveMsg = reg.registryRead("Main", "DebugAliveMsg", False)
        chbMsgAlive.Checked = CommonFunctions.flagAliveMsg
        chbMsgVerbose.Checked = reg.registryRead("Main", "DebugVerboseMsg", _
            False)

        lblLogFile.Text = "Logging to: [" & Log.debugLogFileName & "]."
        Dim msgSt As String = "LOG: Running on [" & _
                My.Computer.Info.OSFullName
        ' IntPtr.Size reflects the running process, 8 bytes for 64-bit and 4 for 32-bit, not the
        ' OS itself.
        If IntPtr.Size = 8 Then
            msgSt += " x64"
        Else
            If IntPtr.Size = 4 Then
                msgSt += " x32"
            End If
        End If
        ' Log a banner
        Log.logTitle("-----")
        Log.logMsg(MessageType.Info, "===> " & S)

        Log.logTitle("System")
        Log.logMsg(MessageType.Info, msgSt & " v" & _
                   My.Computer.Info.OSVersion & "].")
        Log.logMsg(MessageType.Info, "LOG: Stopwacth high resolution [" & _
                    (System.Diagnostics.Stopwatch.IsHighResolution).ToString _
                    & "].")
        ' Log standard params
        Log.logMsg(MessageType.Info, "LOG: " & lblLogFile.Text)
        Log.logMsg(MessageType.Info, "LOG: Windows path [" & _
                  DetectFramework.WindowsPath & "].")
        Log.logMsg(MessageType.Info, "LOG: .Net Framework [" & _
                DetectFramework.FrameworkVersion & "].")
        Log.logMsg(MessageType.Info, "LOG: S/W [" & S & "] vers. [" & CURRENT_SW & "].")
        Log.logMsg(MessageType.Info, "LOG: Logging alive messages [" & _
                    CommonFunctions.flagAliveMsg.ToString() & "].")
        Log.logMsg(MessageType.Info, "LOG: Logging verbose messages [" & _
                    chbMsgVerbose.Checked.ToString() & "].")
        Log.logMsg(MessageType.Info, "LOG: Application messaging: [" & _
                    reg.registryRead("Net", "EnableMessaging", _
                                     False).ToString() & "].")
        Log.logMsg(MessageType.Info, "LOG: Application caption: [" + _
                    reg.registryRead("Net", "ApplicationWindowText", _
                                     "audiogenerator ReceiveMsg") + "].")
    End Sub
    Private Sub frmLog_FormClosing(ByVal sender As Object, _
                          ByVal e As System.Windows.Forms.FormClosingEventArgs) _
                          Handles Me.FormClosing
        ' The title is logged before the handler is removed, so it can still reach the list box.
        saveLog()
        Log.logTitle("Log window closed")
        RemoveHandler Log.logMsgEvt, AddressOf displayMsg
    End Sub

    Private Sub displayMsg(ByVal msg As String, ByVal messageType As Integer)
        ' The button reads "Start" while paused, so messages are dropped, not queued, until it is
        ' pressed again.
        If btnStartStop.Text = "Start" Then Return
        If lbHex.InvokeRequired Then
            Try
                Dim d As New ChangeTextControlDelegate( _
                                        AddressOf SetDisplayText)
                ' Invoke blocks the calling thread until SetDisplayText finishes on the UI thread;
                ' a failure is signalled only by two beeps.
                lbHex.Invoke(d, New Object() {msg, messageType})
            Catch ex As Exception
                Beep() : Beep()
            End Try
        Else
            SetDisplayText(msg, messageType)
        End If
    End Sub

    Private Sub SetDisplayText(ByVal newText As String, ByVal msgType As Integer)
        If msgType = MessageType.Fatal Then
            lbHex.ForeColor = Color.Red 'set text color to red color
            ' The modal box holds the UI thread and, through Invoke, the thread that posted the
            ' message.
            MsgBox(newText, MsgBoxStyle.OkOnly, "FATAL ERROR")
        End If

        If chbMsgVerbose.Checked AndAlso msgType = MessageType.Sent Then newText = findCMD(newText)
        ' Mid is 1-based, so the first 11 characters are dropped: a 30-character message keeps
        ' characters 12 to 30. DrawItem reads the type digit from this trimmed text.
        newText = Mid(newText, 12)

        lbHex.Items.Add(newText)
        ' Selecting the newest item keeps the list scrolled to the bottom.
        lbHex.SelectedIndex = lbHex.Items.Count - 1
        lbHex.Tag = msgType

    End Sub

    Public Sub updatePortList(ByVal portList As ArrayList)
        Dim TMPST As String = ""
        lbPort.Items.Clear()
        ' The parameter shadows the portList field, which this method leaves untouched.
        For Each StPort As String In portList
            lbPort.Items.Add(StPort)
            TMPST &= StPort & " "
        Next
        lbPort.Refresh()
        log.logMsg(MessageType.Info, "LOG: Port list [" & TMPST & "].")
    End Sub

    Private Sub btnStartStop_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStartStop.Click
        ' The stop message is logged before the label changes and the restart message after, so
        ' both still appear in the list.
        If btnStartStop.Text = "Stop" Then
            log.logMsg(MessageType.Info, "LOG: Log window update stopped.")
            btnStartStop.Text = "Start"
        Else
            btnStartStop.Text = "Stop"
            log.logMsg(MessageType.Info, "LOG: Log window update restarted.")
        End If
    End Sub

    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        lbHex.Items.Clear()
        log.logMsg(MessageType.Info, "LOG: Log window cleared.")
    End Sub

    Private Sub btnTestCmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTestCmd.Click
        frmTestCommand.Show()
    End Sub

    Private Sub chbMsgAlive_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chbMsgAlive.Click
        ' Click fires after Checked has toggled, so the new state is saved.
        CommonFunctions.flagAliveMsg = chbMsgAlive.Checked
        reg.registryWrite("Main", "DebugAliveMsg", CommonFunctions.flagAliveMsg)
        log.logMsg(MessageType.Info, "LOG: Logging alive messages [" & _
                    CommonFunctions.flagAliveMsg.ToString() & "].")
    End Sub

    Private Sub chbMsgVerbose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chbMsgVerbose.Click
        reg.registryWrite("Main", "DebugVerboseMsg", chbMsgVerbose.Checked)
        log.logMsg(MessageType.Info, "LOG: Logging verbose messages [" & _
                    chbMsgVerbose.Checked.ToString() & "].")

    End Sub

    ''' <summary>
    ''' Replaces the first three-character command ID found after a "[" in a sent message with its
    ''' CMDtable name. The search starts at index 23 of newText, so the text must be at least 23
    ''' characters long. Returns on the first match.
    ''' </summary>
    Private Function findCMD(ByVal newText As String) As String
        Dim startPos As Integer
        Dim count As Integer
        Dim cmdIn As String = newText.Substring(23)
        Dim IdCmd As String

        Do
            startPos = cmdIn.IndexOf("[", startPos)
            If startPos <> -1 Then
                count += 1
                startPos += 2
                ' With "[" at cmdIn index 7, startPos becomes 9, and Mid(cmdIn, 9, 3) takes cmdIn
                ' indexes 8 to 10, the three characters after the bracket.
                IdCmd = Mid(cmdIn, startPos, 3)
                If Mid(IdCmd, 1, 1) = ":" Then IdCmd = Mid(cmdIn, startPos, 3)
                If CMDtable.ContainsKey(IdCmd) Then
                    Try
                        ' cmdIn starts at newText index 23, so for index 7 Substring(0, 31) ends
                        ' with the "[" at newText index 30, followed by the table name and "]".
                        cmdIn = newText.Substring(0, startPos + 22) + CMDtable(IdCmd) + "]"
                        If newText.Substring(startPos + 24) = "]." Then
                            cmdIn = cmdIn & "."
                        Else
                            ' Appends "[" plus the original text from the ID onward (index 31 in
                            ' the example), so the name and the raw ID both appear.
                            cmdIn = cmdIn & "[" & newText.Substring(startPos + 22)
                        End If
                        Return cmdIn
                    Catch ex As Exception
                        ' A substring out of range skips this bracket; startPos has already moved
                        ' past it, so the search resumes further on.
                        Continue Do
                    End Try
                End If
            End If
        Loop Until startPos = -1
        ' No bracket held a known ID, so the message is returned unchanged.
        Return newText
    End Function

    Public Sub saveLog()
        ' A minimized form's Location is not its normal on-screen position, so it is not saved.
        If Me.WindowState <> FormWindowState.Minimized Then
            reg.registryWrite("Main", "DebugPosX", Me.Location.X)
            reg.registryWrite("Main", "DebugPosY", Me.Location.Y)
        End If
    End Sub

    Public Sub MyMarshalToForm(ByVal message As String, _
                               ByVal messageType As Integer)
        Dim args() As Object = {message, messageType}
        Try
            Dim marshalToFormInstance As _
                                    New MarshalToForm(AddressOf displayMsg)
            ' Runs displayMsg synchronously on the form's thread; any exception is discarded.
            Me.Invoke(marshalToFormInstance, args)
        Catch ex As Exception
            ' Gracefully thwart attempted calls to the form during shutdown
        End Try
    End Sub

    Private Sub lbHex_DrawItem(ByVal sender As Object, _
                               ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles lbHex.DrawItem
        ' DrawItem can be raised with index -1 when there is no item to draw.
        If e.Index < 0 Then Return
        Dim newFont As New Font("Lucida Console", 9, FontStyle.Regular)
        Dim s As String = CType(lbHex.Items(e.Index), String)
        Dim newBrush As Brush
        ' Val of one character gives 0 for a non-digit, so only single-digit type values can
        ' select a colour; every other type draws in black.
        If Val(Mid(s, 10, 1)) = MessageType.Warning Then
            newBrush = Brushes.Blue
        Else
            If Val(Mid(s, 10, 1)) = MessageType.Failure Then
                newBrush = Brushes.Red
            Else
                If Val(Mid(s, 10, 1)) = MessageType.Title Then
                    newBrush = Brushes.Green
                Else
                    newBrush = Brushes.Black
                End If
            End If
        End If
        e.Graphics.DrawString(s, newFont, newBrush, e.Bounds.X, e.Bounds.Y)
        ' The font is created and disposed for each item drawn.
        newFont.Dispose()

    End Sub

End Class
