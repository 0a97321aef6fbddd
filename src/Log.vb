''' <summary>
''' The debug log. A line reads "dd/MM/yyyy HH:mm:ss T text", T being the message type: frmLog
''' drops the first 11 characters, colours the line by T and, in verbose mode, names the
''' command of a type 2 line.
''' </summary>
Module Log

    Enum MessageType As Integer
        Info = 0
        Received = 1
        Sent = 2
        Warning = 3
        Failure = 4
        Fatal = 5
        Title = 9
    End Enum

    Public flagDebug As Boolean = False
    Public debugLogFileName As String

    Public Event logMsgEvt(ByVal line As String, ByVal type As Integer)

    ''' <summary>
    ''' Only while flagDebug is on: the line is appended to debugLogFileName and raised to the log
    ''' window.
    ''' </summary>
    Public Sub logMsg(ByVal type As MessageType, ByVal text As String)
        If Not flagDebug Then Return
        Dim line As String = Format(Now, "dd/MM/yyyy HH:mm:ss") & " " & CInt(type).ToString & " " & text

        SyncLock frmLog.lockFile
            IO.File.AppendAllText(debugLogFileName, line & vbCrLf)
        End SyncLock
        RaiseEvent logMsgEvt(line, type)
    End Sub

    Public Sub logTitle(ByVal text As String)
        logMsg(MessageType.Title, "===== " & text & " =====")
    End Sub

End Module
