''' <summary>
''' STAND-IN for the USB HID audio generator board (vendor 1240, product 65033), which can't be
''' had here; it is not the board's driver. It keeps the board's five wave tables in memory and
''' answers the program's commands as the board does. While the environment variable
''' AUDIOGEN_NO_BOARD is set, the board is absent.
''' </summary>
Public Class SerialHID

    Public Event ThreadConnectionLost(ByVal sender As Object, ByVal status As String)

    Private Const FIRMWARE As String = "01.00"
    ' Tables 0 to 4 of 256 bytes, kept as long as the process.
    Private Shared tables(4, 255) As Byte
    Private attached As Boolean
    Private rxRunning As Boolean
    ' The table that the next four output reports fill, -1 for none.
    Private writeTable As Integer = -1
    Private writePacket As Integer
    Private answers As New Queue(Of Byte())

    Public Function FindTheHid() As Boolean
        attached = Environment.GetEnvironmentVariable("AUDIOGEN_NO_BOARD") Is Nothing
        Return attached
    End Function

    ''' <summary>
    ''' data is a command ending in CR, or one 64-byte packet of the table that ":20n" asked for.
    ''' </summary>
    Public Function SendOutputReports(ByVal data() As Byte) As Boolean
        If Not attached Then Return False

        If writeTable >= 0 Then
            Buffer.BlockCopy(data, 0, tables, writeTable * 256 + writePacket * 64, 64)
            writePacket += 1
            If writePacket = 4 Then writeTable = -1
            Return True
        End If

        Dim cr As Integer = Array.IndexOf(data, CByte(13))
        If cr < 0 Then Return True
        Dim cmd As String = System.Text.Encoding.ASCII.GetString(data, 0, cr)
        Dim nr As Integer = If(cmd.Length = 4, "01234".IndexOf(cmd(3)), -1)

        If cmd = ":99" Then
            answer(System.Text.Encoding.ASCII.GetBytes(STR_ID & FIRMWARE & vbCr))
        ElseIf cmd = ":95" Then
            answer(System.Text.Encoding.ASCII.GetBytes(":ACK " & vbCr))
        ElseIf nr >= 0 And cmd.StartsWith(":10") Then
            For packet As Integer = 0 To 3
                Dim buff(63) As Byte
                Buffer.BlockCopy(tables, nr * 256 + packet * 64, buff, 0, 64)
                answer(buff)
            Next
        ElseIf nr >= 0 And cmd.StartsWith(":20") Then
            writeTable = nr
            writePacket = 0
        ElseIf cmd = ":*" Then
            ' The reset drops the board off the bus; the next FindTheHid finds it again.
            attached = False
            answers.Clear()
            If rxRunning Then
                rxRunning = False
                Dim watcher As New Threading.Thread(AddressOf raiseConnectionLost)
                watcher.IsBackground = True
                watcher.Start()
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' One input report: the report id, then 64 data bytes. With nothing to say, the board sends
    ''' an empty message.
    ''' </summary>
    Public Function ReadInputReports(ByVal useControlTransfer As Boolean) As Byte()
        If answers.Count > 0 Then Return answers.Dequeue()
        Dim report(64) As Byte
        report(1) = 13
        Return report
    End Function

    Public Sub resumeRX()
        rxRunning = True
    End Sub

    Public Sub pauseRX()
        rxRunning = False
    End Sub

    Public Sub ClosePort()
        rxRunning = False
        attached = False
    End Sub

    Private Sub answer(ByVal data() As Byte)
        Dim report(64) As Byte
        Array.Copy(data, 0, report, 1, data.Length)
        answers.Enqueue(report)
    End Sub

    Private Sub raiseConnectionLost()
        RaiseEvent ThreadConnectionLost(Me, "Connection lost")
    End Sub

End Class
