Imports System.Linq

''' <summary>
''' Help, About and User Guide, and the debug log window of the debug mode.
''' </summary>
<TestFixture>
Public Class HelpAndLogTests
    Inherits ProgramFixture

    ''' <summary>
    ''' Each test gets a new folder under the temp path, so its log file and viewer script start
    ''' absent; TearDown removes it with its contents.
    ''' </summary>
    Private logFolder As String

    <SetUp> Public Sub NewLogFolder()
        logFolder = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid.ToString)
        IO.Directory.CreateDirectory(logFolder)
    End Sub

    <TearDown> Public Sub RemoveLogFolder()
        IO.Directory.Delete(logFolder, True)
    End Sub

    ''' <summary>
    ''' These are the lines as the log window's list shows them, already cut to their time.
    ''' </summary>
    Private Function Lines() As List(Of String)
        Return Forms.frmLog.lbHex.Items.Cast(Of String).ToList()
    End Function

    <Test> Public Sub AboutShowsTheProgramAndItsButtonClosesIt()
        Dim main As frmMain = StartMain()
        Dim texts As String = ""

        ' The labels are read inside the answer, while the modal About window is still open; OK
        ' then closes it.
        Dim shown As List(Of Form) = AnswerModals(Sub() main.mnuAbout.PerformClick(),
                                                  Sub(about)
                                                      texts = about.Controls("lblDescription").Text & "|" & about.Controls("lblVersion").Text
                                                      CType(about.Controls("btnOK"), Button).PerformClick()
                                                  End Sub)

        Assert.AreEqual(DESC_ID & "|Version " & CURRENT_SW, texts)
        Assert.IsFalse(shown(0).Visible)
    End Sub

    <Test> Public Sub UserGuideOpensThePdfBesideTheProgram()
        ' New settings open the window at 0,0, its menu bar on top.
        Dim help As Rectangle = Forms.frmMain.HelpToolStripMenuItem.Bounds
        ' This writes a shell script named xdg-open that puts its first argument into a .opened
        ' file beside it. Launch puts its folder first on PATH, so the program's opening of the
        ' guide runs this script instead of a viewer.
        Dim viewer As String = IO.Path.Combine(logFolder, "xdg-open")
        IO.File.WriteAllText(viewer, "#!/bin/sh" & vbLf & "echo ""$1"" > """ & viewer & ".opened""" & vbLf)
        Process.Start("chmod", "+x """ & viewer & """").WaitForExit()

        Dim program As Process = Launch(logFolder)
        Try
            Dim window As String = FindWindow("^Audio Generator$")
            ' Mono drops a click that comes as the window opens.
            Threading.Thread.Sleep(2000)
            ' The pointer goes to the middle of the Help menu item, in screen coordinates.
            Xdotool("mousemove " & (help.X + help.Width \ 2) & " " & (help.Y + help.Height \ 2))
            Threading.Thread.Sleep(300)
            Xdotool("click 1")
            Threading.Thread.Sleep(500)
            Xdotool("key --window " & window & " Down Return")
            Assert.IsTrue(WaitFor(Function() IO.File.Exists(viewer & ".opened")), "the viewer is started")
        Finally
            ' Killing in Finally leaves no program window behind, even when the wait fails.
            program.Kill()
        End Try

        Dim guide As String = IO.File.ReadAllText(viewer & ".opened").Trim()
        ' The guide is looked for in the program's own folder, which for the launched program is
        ' the test directory.
        Assert.AreEqual(IO.Path.Combine(TestContext.CurrentContext.TestDirectory, "Audio Generator User Guide.pdf"), guide)
        ' %PDF begins every PDF file, so this checks that a real guide sits there.
        StringAssert.StartsWith("%PDF", IO.File.ReadAllText(guide))
    End Sub

    <Test> Public Sub UserGuideGoneSaysSo()
        ' Here the program's folder is the test host's, which holds no guide.
        Dim main As frmMain = StartMain()

        Dim shown As List(Of Form) = AnswerModals(Sub() main.mnuUserGuide.PerformClick())

        ' The box text ends with the looked-for path in brackets, under the test host's startup
        ' folder.
        Assert.AreEqual("User Manual not found." & vbCrLf & "[" & IO.Path.Combine(Application.StartupPath, "Audio Generator User Guide.pdf") & "]", BoxText(shown(0)))
    End Sub

    <Test> Public Sub DebugModeShowsTheLogWindowAndWritesTheLogFile()
        Dim main As frmMain = StartDebug(logFolder)

        Assert.IsTrue(Forms.frmLog.Visible)
        Assert.IsTrue(main.nudTableNr.Visible, "Table Nr shows in debug mode")
        Assert.That(Lines(), Has.Some.EndsWith(" 0 ===> " & IO.Path.GetFileName(Application.ExecutablePath)), "the banner")
        Assert.That(Lines(), Has.Some.EndsWith(" 0 AudioGen: unit CONNECTED."))
        ' The same line reaches AudioGenDebug.log in the folder set by DebugLogPath.
        Dim file() As String = IO.File.ReadAllLines(IO.Path.Combine(logFolder, "AudioGenDebug.log"))
        Assert.That(file, Has.Some.EndsWith(" 0 AudioGen: unit CONNECTED."))
    End Sub

    <Test> Public Sub ALineIsCutToItsTimeAndKeepsItsTypeWhereTheColourIsRead()
        StartDebug(logFolder)

        Log.logMsg(MessageType.Warning, "a warning")

        Dim shown As String = Lines().Last()
        StringAssert.IsMatch("^\d\d:\d\d:\d\d 3 a warning$", shown)
        ' What is left is "HH:mm:ss 3 a warning": eight characters of time, a space at 9 and the
        ' type at 10, where the colour is read.
        Assert.AreEqual("3", Mid(shown, 10, 1))
    End Sub

    <Test> Public Sub StopPausesTheLinesStartResumesThemClearEmptiesTheList()
        StartDebug(logFolder)
        Dim startStop As Button = Forms.frmLog.Controls("btnStartStop")

        ' The first click stops the lines and the second starts them again; a line logged while
        ' stopped never reaches the list, even after the start.
        startStop.PerformClick()
        Log.logMsg(MessageType.Info, "while stopped")
        startStop.PerformClick()
        Log.logMsg(MessageType.Info, "after the start")
        Assert.That(Lines(), Has.None.EndsWith("while stopped"))
        Assert.That(Lines(), Has.Some.EndsWith("after the start"))

        CType(Forms.frmLog.Controls("btnClear"), Button).PerformClick()
        ' Clear leaves only its own LOG line.
        Assert.That(Lines(), Has.Count.EqualTo(1).And.All.EndsWith("LOG: Log window cleared."))
    End Sub

    <Test> Public Sub MsgAliveAndVerboseAreKeptAndVerboseNamesTheCommands()
        StartDebug(logFolder)
        ' Both check boxes are toggled and the program closed, so the restart must read them back
        ' from the settings.
        Click(Forms.frmLog.chbMsgAlive)
        Click(Forms.frmLog.chbMsgVerbose)
        CloseAll()

        Dim main As frmMain = StartDebug(logFolder)
        ' flagAliveMsg is checked too, so the setting reaches the global flag as well as the box.
        Assert.IsTrue(Forms.frmLog.chbMsgAlive.Checked And flagAliveMsg)
        Assert.IsTrue(Forms.frmLog.chbMsgVerbose.Checked)
        main.btnRxTable.PerformClick()
        ' A table read sends CMD_ReadTable; in verbose mode its line names the command before the
        ' text sent.
        Assert.That(Lines(), Has.Some.Contains("CON: SendCMD [CMD_ReadTable][:100"))
    End Sub

    ''' <summary>
    ''' A known command is named in brackets before its text; an unknown one shows only its text.
    ''' The CR is kept in both.
    ''' </summary>
    <TestCase(":95" & vbCr, "CON: SendCMD [CMD_TAKECONTROL][:95" & vbCr & "].")>
    <TestCase(":77" & vbCr, "CON: SendCMD [:77" & vbCr & "].")>
    Public Sub VerboseNamesAKnownCommandAndLeavesAnUnknownOne(ByVal command As String, ByVal expected As String)
        StartDebug(logFolder)
        Click(Forms.frmLog.chbMsgVerbose)

        Forms.frmConnectAudioGen.sendCMD(command)

        ' Type 2 marks a sent command.
        StringAssert.EndsWith(" 2 " & expected, Lines().Last())
    End Sub

    <Test> Public Sub ClosingTheLogWindowKeepsItsPosition()
        StartDebug(logFolder)
        Forms.frmLog.Location = New Point(70, 60)

        ' Logging goes on after the window closes, from the main window's Clear and from logMsg,
        ' before the restart reads the position back.
        Forms.frmLog.Close()
        Forms.frmMain.btnClear.PerformClick()
        Log.logMsg(MessageType.Info, "after the window closed")
        CloseAll()

        StartDebug(logFolder)
        Assert.AreEqual(New Point(70, 60), Forms.frmLog.Location)
    End Sub

End Class
