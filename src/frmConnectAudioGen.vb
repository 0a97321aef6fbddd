' Finds the audio generator over HID when the form loads, checks its identity reply, then sends
' CMD_TAKECONTROL and closes the dialog with OK, or closes it with Cancel if no board answers. The
' SerialHID instance comm does all the I/O, and the send and receive helpers wrap it with logging
' and up to RETRY_MAX attempts. myStatus is shared by testHid, tryToConnect, the connection-lost
' handler and the status property. Connection-lost notices from comm set it offline and are passed
' to connectionLost subscribers through Raise, which marshals each call onto its subscriber's
' thread where needed.
Imports System.Threading

Public Class frmConnectAudioGen

    Public Const PURGE_RX As Int32 = 1
    Public Const PURGE_TX As Int32 = 2
    ''' <summary>
    ''' Holds onLineStatus values. btnRetry reads it to decide whether to stop retrying.
    ''' </summary>
    Private myStatus As Integer
    Public WithEvents comm As SerialHID
    Public Event connectionLost(ByVal sender As Object, ByVal myStatusStr As Object)

    Private Sub frmConnectAudioGen_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Icon = My.Resources.serialPort
        lblAuthor.Text = "teltatix AudioGen   v01.00"
        ProgressBar1.Visible = False
        logMsg(MessageType.Info, "CON: loading drive: [HID].")
        ' comm exists only after Load, so every other member here needs the form loaded first. The
        ' timer starts the first attempt after Load returns, so the blocking search runs once the
        ' load event has finished.
        comm = New SerialHID
        AddHandler comm.ThreadConnectionLost, AddressOf myThreadConnectionLost
        tmrConnect.Enabled = True
    End Sub
    Public Sub tryToConnect()

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        If testHid() = False Then
            lblMessage.Text = "Audio Generator not found."
            myStatus = onLineStatus.offLine
            Thread.Sleep(1000)
            ' When the form is shown modally, this ends the dialog with Cancel.
            Me.DialogResult = DialogResult.Cancel
        Else
            If testFwVersion() = True Then
                lblMessage.Text = "Audio Generator found."
                sendAck(CMD_TAKECONTROL)
                ' tmrVisible then closes the dialog with OK on its first tick.
                tmrVisible.Enabled = True
            Else
                lblMessage.Text = "Audio Generator firmware is incompatible."
                tmrVisible.Enabled = True
            End If
            ' Becomes onLine whenever the board answered, whatever the firmware branch above.
            myStatus = onLineStatus.onLine
        End If

        Me.Cursor = System.Windows.Forms.Cursors.Default

    End Sub

    Private Function testHid() As Boolean

        Dim tmp As String
        myStatus = onLineStatus.inProgress

        Try

            If comm.FindTheHid() = True Then

                logMsg(MessageType.Info, "CON: read ID msg on port [HID].")
                ' sendAndReceive returns "" after all retries fail. InStr then gives 0, so a
                ' silent board takes the not-recognized branch.
                tmp = sendAndReceive(CMD_ID)

                ' Case-insensitive match of STR_ID anywhere in the reply. The version is read from
                ' characters 19 to 23 and the board name from 8 to 17. If the reply is shorter,
                ' Mid returns fewer characters or "" and does not throw.
                If InStr(tmp, STR_ID, CompareMethod.Text) > 0 Then

                    versionFW = Mid(tmp, 19, 5)
                    descrFW = DESC_ID
                    logMsg(MessageType.Info, "CON: board [" & Mid(tmp, 8, 10) & _
                              "] [" & versionFW & "] FOUND on port [HID].")
                    myStatus = onLineStatus.onLine
                    testHid = True
                Else
                    logMsg(MessageType.Warning, "CON: board not recognized, got [" & tmp & "].")
                    myStatus = onLineStatus.offLine
                    testHid = False

                End If

            Else

                logMsg(MessageType.Info, "CON: *** NO board FOUND ***.")
                descrFW = ""
                myStatus = onLineStatus.offLine
                testHid = False

            End If

        Catch excp As System.Exception
            myStatus = onLineStatus.offLine
            logMsg(MessageType.Info, "CON: testHid exception [" & excp.Message & "].")
            descrFW = ""
            testHid = False
        End Try

    End Function
    Private Function testFwVersion() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Marks the link offline before notifying. connectionLostEvent is the delegate that VB
    ''' generates for connectionLost, and it is Nothing when there are no subscribers.
    ''' </summary>
    Private Sub myThreadConnectionLost(ByVal sender As Object, ByVal status As String)
        myStatus = onLineStatus.offLine
        Raise(connectionLostEvent, New Object() {sender, status})
    End Sub
    ''' <summary>
    ''' Calls each subscriber separately. If its target is an ISynchronizeInvoke (such as a control)
    ''' that needs invoking, the call is posted with BeginInvoke and does not wait. Otherwise it
    ''' runs at once on the calling thread, which includes shared handlers, whose Target is Nothing.
    ''' </summary>
    Public Shared Sub Raise(ByVal [event] As [Delegate], ByVal data As Object())

        If [event] Is Nothing Then Return

        For Each Handler As [Delegate] In [event].GetInvocationList()

            Dim syncer As ComponentModel.ISynchronizeInvoke = _
                TryCast(Handler.Target, ComponentModel.ISynchronizeInvoke)

            If syncer IsNot Nothing AndAlso syncer.InvokeRequired Then
                syncer.BeginInvoke(Handler, data)
            Else : Handler.DynamicInvoke(data)
            End If

        Next Handler
    End Sub

    ''' <summary>
    ''' A try succeeds only if the send succeeds and the reply is exactly ":ACK ", trailing space
    ''' included. Any other reply uses up one retry. If RETRY_MAX is below 1, it returns False
    ''' without sending.
    ''' </summary>
    Public Function sendAck(ByVal msg As String) As Boolean

        Dim txtMsg As String = ""

        logMsg(MessageType.Sent, "CON: SendACK [" & msg & "].")
        For i As Integer = 1 To RETRY_MAX
            If comm.SendOutputReports(strToByteArray(msg)) = True Then

                txtMsg = bufferToMsg(comm.ReadInputReports(False))
                If txtMsg = ":ACK " Then
                    logMsg(MessageType.Received, "CON: SendACK received [" & txtMsg & "].")
                    sendAck = True
                    Exit Function
                End If
            End If
            logMsg(MessageType.Warning, "CON: SendACK retry [" & i.ToString & "].")
        Next

        logMsg(MessageType.Warning, "CON: SendACK missed ACK.")
        sendAck = False

    End Function

    Public Function sendCMD(ByVal msg As String) As Boolean

        logMsg(MessageType.Sent, "CON: SendCMD [" & msg & "].")
        sendCMD = comm.SendOutputReports(strToByteArray(msg))

    End Function

    Public Function sendAndReceive(ByVal msg As String) As String

        Dim txtMsg As String = ""

        logMsg(MessageType.Sent, "CON: Send&Receive [" & msg & "].")
        ' The send result is ignored. Any non-empty reply is accepted as the answer.
        For i As Integer = 1 To RETRY_MAX
            comm.SendOutputReports(strToByteArray(msg))
            txtMsg = bufferToMsg(comm.ReadInputReports(False))

            If txtMsg <> "" Then
                logMsg(MessageType.Received, "CON: Send&Receive received [" & txtMsg & "].")
                Return txtMsg
            End If
            logMsg(MessageType.Warning, "CON: Send&Receive retry [" & i.ToString & "].")
        Next

        logMsg(MessageType.Received, "CON: [HID] Send&Receive timeout, no msg received.")
        Return ""

    End Function

    Public Function sendBuffer(ByVal cmd As String, ByVal buffer() As Byte) As Boolean
        ' The bytes are sent as given, without logging or string conversion.
        sendBuffer = comm.SendOutputReports(buffer)
    End Function

    Public Function sendAndReceiveBuffer(ByVal msg As String, ByVal bytesNr As Integer) As Array
        Dim tmpBuff(65) As Byte
        ' Holds bytesNr + 1 elements. Input byte 0 is skipped and bytes 1 to bytesNr are copied.
        ' With bytesNr = 4, tmp(0..3) = tmpBuff(1..4) and tmp(4) stays 0. If the report is shorter
        ' than bytesNr + 1, Array.Copy throws.
        Dim tmp(bytesNr) As Byte

        logMsg(MessageType.Sent, "CON: Send&ReceiveBuffer [" & msg & "].")
        comm.SendOutputReports(strToByteArray(msg))
        tmpBuff = comm.ReadInputReports(False)
        Array.Copy(tmpBuff, 1, tmp, 0, bytesNr)
        Return tmp

    End Function
    ''' <summary>
    ''' Same copy as sendAndReceiveBuffer, but it only reads a report without sending first.
    ''' </summary>
    Public Function receiveBuffer(ByVal bytesNr As Integer) As Array
        Dim tmpBuff(65) As Byte
        Dim tmp(bytesNr) As Byte

        logMsg(MessageType.Sent, "CON: ReceiveBuffer.")
        tmpBuff = comm.ReadInputReports(False)
        Array.Copy(tmpBuff, 1, tmp, 0, bytesNr)
        Return tmp

    End Function

    Public Function receive() As String
        Dim txtMsg As String = ""

        txtMsg = bufferToMsg(comm.ReadInputReports(False))
        logMsg(MessageType.Received, "CON: Receive [" & txtMsg & "].")
        Return txtMsg
    End Function

    ''' <summary>
    ''' Resumes comm's receiving. stopContinuosRxData pauses it again.
    ''' </summary>
    Public Sub startContinuosRxData()
        logMsg(MessageType.Received, "CON: start RX events.")
        comm.resumeRX()
        logMsg(MessageType.Received, "CON: enabled RX events.")
    End Sub

    Public Sub stopContinuosRxData()
        logMsg(MessageType.Received, "CON: stop RX events")
        comm.pauseRX()
        logMsg(MessageType.Received, "CON: disabled RX events.")
    End Sub

    Public Property status() As Integer
        Get
            Return myStatus
        End Get
        Set(ByVal value As Integer)
            myStatus = value
        End Set
    End Property

    Public ReadOnly Property portInUse() As String
        Get
            Return "HID"
        End Get
    End Property

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        ' The port is closed first, because End stops the whole process immediately.
        comm.ClosePort()
        logMsg(MessageType.Info, "CON: exit")
        End
    End Sub

    Private Sub btnRetry_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRetry.Click

        Dim nrOfIterations As Integer = 5
        btnRetry.Enabled = False
        btnContinue.Enabled = False

        ProgressBar1.Value = ProgressBar1.Minimum
        ' Splits the bar into one step per attempt. For a range of 0 to 100, each attempt adds 20.
        ProgressBar1.Step = CInt((ProgressBar1.Maximum - ProgressBar1.Minimum) / nrOfIterations)
        ProgressBar1.Visible = True

        For i As Integer = 1 To nrOfIterations

            ' Exit stays disabled while an attempt runs and is enabled again during the 2-second
            ' pause. DoEvents then handles clicks queued during that pause.
            btnExit.Enabled = False
            ProgressBar1.PerformStep()
            Me.Refresh()
            tryToConnect()
            ' Stops at the first attempt that finds a board. After five failures both buttons are
            ' enabled again.
            If myStatus = onLineStatus.onLine Then Exit For
            btnExit.Enabled = True
            Thread.Sleep(2000)

            Application.DoEvents()
        Next
        btnRetry.Enabled = True
        btnContinue.Enabled = True

    End Sub

    Private Sub btnContinue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnContinue.Click
        ' myStatus is not changed here, so it keeps the offline value from the failed attempts.
        Me.Visible = False
        logMsg(MessageType.Info, "CON: continue OFF LINE")
    End Sub

    Private Sub tmrVisible_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrVisible.Tick

        ' One-shot: hides the window one second after a board was found. Ending the modal dialog
        ' through DialogResult hides it and enables the other forms again, under Mono too.
        tmrVisible.Enabled = False
        Me.DialogResult = DialogResult.OK
    End Sub
    Private Sub tmrConnect_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrConnect.Tick

        ' Disabled first so the connect attempt runs only once.
        tmrConnect.Enabled = False
        tryToConnect()
    End Sub

End Class
