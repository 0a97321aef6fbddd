Imports System.Linq

''' <summary>
''' The jobs that talk to the generator board, here its stand-in of stubs/.
''' </summary>
<TestFixture>
Public Class BoardTests
    Inherits ProgramFixture

    ''' <summary>
    ''' These are the Windows device-change message and its nodes-changed code, which DeviceChange
    ''' hands to the main window's WndProc.
    ''' </summary>
    Private Const WM_DEVICECHANGE As Integer = &H219
    Private Const DBT_DEVNODES_CHANGED As Integer = &H7

    <Test> Public Sub ConnectFindsTheBoardAndGoesOnLine()
        Dim main As frmMain = StartMain()

        Assert.AreEqual("Audio Generator found.", Forms.frmConnectAudioGen.lblMessage.Text)
        Assert.IsFalse(Forms.frmConnectAudioGen.Visible)
        ' Status 2 goes with "On Line" here; the disconnect tests expect 0 for off line.
        Assert.AreEqual(2, Forms.frmConnectAudioGen.status)
        Assert.AreEqual("On Line", main.tssOnLine.Text)
        Assert.IsTrue(main.btnTxTable.Enabled And main.btnRxTable.Enabled And main.btnDisconnect.Enabled)
    End Sub

    <Test> Public Sub WithTheBoardAbsentTheProgramStartsOffLine()
        ' The variable is set before StartMain, so FindTheHid reports no board; CloseAll clears it
        ' after the test.
        Environment.SetEnvironmentVariable("AUDIOGEN_NO_BOARD", "1")

        Dim main As frmMain = StartMain()

        Assert.AreEqual("Audio Generator not found.", Forms.frmConnectAudioGen.lblMessage.Text)
        Assert.IsTrue(main.Enabled)
        Assert.AreEqual("Off Line", main.tssOnLine.Text)
        Assert.IsFalse(main.btnTxTable.Enabled Or main.btnRxTable.Enabled Or main.btnDisconnect.Enabled)
    End Sub

    <Test> Public Sub UpdateThenReadGivesTheTableBackInOrder()
        Dim main As frmMain = StartMain()
        ' Seven is odd, so i*7 Mod 256 gives no two of the first 256 indices the same value; i =
        ' 37 gives 259 Mod 256 = 3. A packet sent or read out of order therefore shows.
        Dim table(ASSE_X) As Byte
        For i As Integer = 0 To ASSE_X
            table(i) = (i * 7) Mod 256
        Next
        dataTable = table.Clone()

        main.nudTableNr.Value = 3
        main.btnTxTable.PerformClick()
        ' Clearing dataTable between the two jobs makes the read, not the earlier contents, supply
        ' the values asserted.
        Array.Clear(dataTable, 0, dataTable.Length)
        main.btnRxTable.PerformClick()

        Assert.AreEqual(table, dataTable.Take(ASSE_X + 1).ToArray())
        ' This test writes only table 3, so the board's table 4 does not hold the pattern.
        main.nudTableNr.Value = 4
        main.btnRxTable.PerformClick()
        Assert.AreNotEqual(table, dataTable.Take(ASSE_X + 1).ToArray(), "table 4 is another table")
    End Sub

    <Test> Public Sub DisconnectResetsTheBoardAndGoesOffLine()
        Dim main As frmMain = StartMain()
        Dim lost As String = Nothing
        AddHandler Forms.frmConnectAudioGen.connectionLost, Sub(sender, status) lost = status

        main.btnDisconnect.PerformClick()

        ' After the reset, SerialHID raises the lost connection from a new background thread when
        ' its reception runs. The asserts therefore wait and pump messages, instead of reading the
        ' state at once.
        Assert.IsTrue(WaitFor(Function() main.tssOnLine.Text = "Off Line"))
        Assert.IsTrue(WaitFor(Function() lost IsNot Nothing), "a handler of a class that is no control")
        Assert.AreEqual(0, Forms.frmConnectAudioGen.status)
        Assert.IsFalse(main.btnTxTable.Enabled Or main.btnRxTable.Enabled Or main.btnDisconnect.Enabled)
    End Sub

    <Test> Public Sub DeviceChangeConnectsWhenOffLineAndNoticesTheBoardGone()
        Dim main As frmMain = StartMain()
        ' Going off line first lets the first device change show the reconnect.
        main.btnDisconnect.PerformClick()
        WaitFor(Function() main.tssOnLine.Text = "Off Line")

        DeviceChange(main)
        Assert.AreEqual("On Line", main.tssOnLine.Text)
        Assert.AreEqual(2, Forms.frmConnectAudioGen.status)

        Environment.SetEnvironmentVariable("AUDIOGEN_NO_BOARD", "1")
        DeviceChange(main)
        Assert.AreEqual("Off Line", main.tssOnLine.Text)
        Assert.AreEqual(0, Forms.frmConnectAudioGen.status)
    End Sub

    Private Sub DeviceChange(ByVal main As frmMain)
        ' WndProc is protected, so reflection calls it with a built message in place of a real
        ' plug event.
        Dim message As Message = Message.Create(main.Handle, WM_DEVICECHANGE, New IntPtr(DBT_DEVNODES_CHANGED), IntPtr.Zero)
        GetType(frmMain).GetMethod("WndProc", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(main, {message})
    End Sub

    <Test> Public Sub TestCmdShowsTheAnswerOfTheBoard()
        StartDebug(IO.Path.GetTempPath())

        CType(Forms.frmLog.Controls("btnTestCmd"), Button).PerformClick()
        Dim test As frmTestCommand = Forms.frmTestCommand
        Assert.IsTrue(test.Visible)
        test.txtCommand.Text = ":99"
        test.btnSend.PerformClick()
        ' The board's answer ends in CR, and the asserted text has none, so the answer reaches
        ' txtAnswer without it.
        Assert.AreEqual(STR_ID & "01.00", test.txtAnswer.Text)

        ' SerialHID queues nothing for an unknown command, so each read gets the empty message and
        ' sendAndReceive times out.
        test.txtCommand.Text = ":42"
        test.btnSend.PerformClick()
        Assert.AreEqual("", test.txtAnswer.Text, "the timeout's empty answer")
    End Sub

    <Test> Public Sub SendAckRetriesUntilTheAckAndMissesItAfterThree()
        StartMain()
        Dim connect As frmConnectAudioGen = Forms.frmConnectAudioGen

        ' SerialHID queues nothing for this command, so every try finds only the empty message.
        ' Next, CMD_ID's answer is left unread in the queue, ahead of the ACK that CMD_TAKECONTROL
        ' queues.
        Assert.IsFalse(connect.sendAck(CMD_EXITCONTROL), "the board does not answer :96")
        connect.sendCMD(CMD_ID)
        Assert.IsTrue(connect.sendAck(CMD_TAKECONTROL), "the id answer first, then the ACK")
    End Sub

End Class
