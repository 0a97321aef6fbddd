Imports System.Linq
Imports System.Reflection

<Assembly: Apartment(Threading.ApartmentState.STA)>

''' <summary>
''' Starts and closes the program's forms as the program joins them (its default instances), and
''' answers the modal windows that its jobs open, as a user does.
''' </summary>
Module Program

    Private Const HIDDEN As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance

    ReadOnly Property Forms() As AudioGenerator.My.MyProject.MyForms
        Get
            Return AudioGenerator.My.MyProject.Forms
        End Get
    End Property

    ''' <summary>
    ''' Removes every setting of the program, as on a new user's machine.
    ''' </summary>
    Sub ResetSettings()
        reg.registryKeyValue = REGISTRY_KEY
        reg.registryDelete(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Opens the main window as My.Application does; its Load runs the connect dialog first.
    ''' </summary>
    Function StartMain() As frmMain
        Forms.frmMain.Show()
        Application.DoEvents()
        Return Forms.frmMain
    End Function

    ''' <summary>
    ''' Starts the program in debug mode with its log window, logging to logFolder.
    ''' </summary>
    Function StartDebug(ByVal logFolder As String) As frmMain
        reg.registryWrite("Main", "Debug", True)
        reg.registryWrite("Main", "EnableDebugLog", True)
        reg.registryWrite("Main", "DebugLogPath", logFolder)
        Return StartMain()
    End Function

    ''' <summary>
    ''' Disposes every form of the program, so that the next test starts it anew.
    ''' </summary>
    Sub CloseAll()
        Forms.frmTestCommand = Nothing
        Forms.frmAbout = Nothing
        Forms.frmLog = Nothing
        Forms.frmMain = Nothing
        Forms.frmConnectAudioGen = Nothing
        Environment.SetEnvironmentVariable("AUDIOGEN_NO_BOARD", Nothing)
    End Sub

    ''' <summary>
    ''' Runs the message loop until done holds, for 5 seconds at the most.
    ''' </summary>
    Function WaitFor(ByVal done As Func(Of Boolean)) As Boolean
        Dim clock As Stopwatch = Stopwatch.StartNew()
        Do
            Application.DoEvents()
            If done() Then Return True
            Threading.Thread.Sleep(10)
        Loop While clock.ElapsedMilliseconds < 5000
        Return False
    End Function

    ''' <summary>
    ''' Runs job and answers each modal window that it opens, in turn, with answers (closing those
    ''' beyond them, or given as Nothing). Returns the windows answered.
    ''' </summary>
    Function AnswerModals(ByVal job As Action, ByVal ParamArray answers() As Action(Of Form)) As List(Of Form)
        Dim shown As New List(Of Form)
        Dim watch As New Timer With {.Interval = 50}
        AddHandler watch.Tick, Sub()
                                   For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                       If f.Modal AndAlso f.Visible AndAlso Not shown.Contains(f) Then
                                           shown.Add(f)
                                           Dim answer As Action(Of Form) = If(shown.Count > answers.Length, Nothing, answers(shown.Count - 1))
                                           If answer Is Nothing Then f.Close() Else answer(f)
                                       End If
                                   Next
                               End Sub
        watch.Start()
        job()
        watch.Stop()
        Return shown
    End Function

    ''' <summary>
    ''' The text of a message box that AnswerModal returned.
    ''' </summary>
    Function BoxText(ByVal box As Form) As String
        Return box.GetType().GetField("msgbox_text", HIDDEN).GetValue(box)
    End Function

    ''' <summary>
    ''' Answers a file dialog with path, as a user types it and presses Open or Save.
    ''' </summary>
    Function Choose(ByVal dialog As FileDialog, ByVal path As String) As Action(Of Form)
        Return Sub(f)
                   CType(GetType(FileDialog).GetField("fileNameComboBox", HIDDEN).GetValue(dialog), ComboBox).Text = path
                   CType(GetType(FileDialog).GetField("openSaveButton", HIDDEN).GetValue(dialog), Button).PerformClick()
               End Sub
    End Function

    ''' <summary>
    ''' Clicks a control as a user does: a check box toggles, then Click is raised.
    ''' </summary>
    Sub Click(ByVal target As Control)
        GetType(Control).GetMethod("OnClick", HIDDEN).Invoke(target, {EventArgs.Empty})
    End Sub

    ''' <summary>
    ''' Hands a mouse event (Down, Move or Up) to a control, as Windows Forms does.
    ''' </summary>
    Sub Mouse(ByVal target As Control, ByVal what As String, ByVal button As MouseButtons, ByVal x As Integer, ByVal y As Integer)
        GetType(Control).GetMethod("OnMouse" & what, HIDDEN).Invoke(target, {New MouseEventArgs(button, 1, x, y, 0)})
    End Sub

    ''' <summary>
    ''' Presses (keydown) or releases (keyup) Shift on a window, as the X server tells Mono.
    ''' </summary>
    Sub Shift(ByVal window As Control, ByVal action As String)
        Process.Start("xdotool", action & " --window " & window.Handle.ToInt64 & " shift").WaitForExit()
        WaitFor(Function() My.Computer.Keyboard.ShiftKeyDown = (action = "keydown"))
    End Sub

    ''' <summary>
    ''' Starts the program as the README does: Mono under the program's name, in the build folder.
    ''' A folder given goes first on its PATH.
    ''' </summary>
    Function Launch(Optional ByVal pathFirst As String = Nothing) As Process
        Dim folder As String = TestContext.CurrentContext.TestDirectory
        Dim launcher As String = IO.Path.Combine(folder, "AudioGenerator")
        If Not IO.File.Exists(launcher) Then IO.File.Copy("/usr/bin/mono-sgen", launcher)
        Dim start As New ProcessStartInfo(launcher, "AudioGenerator.exe") With {.WorkingDirectory = folder, .UseShellExecute = False}
        If pathFirst IsNot Nothing Then start.EnvironmentVariables("PATH") = pathFirst & ":" & start.EnvironmentVariables("PATH")
        Return Process.Start(start)
    End Function

    ''' <summary>
    ''' The first X window whose title matches pattern, waiting 20 seconds at the most.
    ''' </summary>
    Function FindWindow(ByVal pattern As String) As String
        For i As Integer = 1 To 40
            Dim search As Process = Process.Start(New ProcessStartInfo("xdotool", "search --name """ & pattern & """") With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Dim found As String = search.StandardOutput.ReadLine()
            search.WaitForExit()
            If found <> "" Then Return found
            Threading.Thread.Sleep(500)
        Next
        Return ""
    End Function

    Sub Xdotool(ByVal arguments As String)
        Process.Start("xdotool", arguments).WaitForExit()
    End Sub

    ''' <summary>
    ''' The graph of the main window, as the screen shows it now.
    ''' </summary>
    Function Graph(ByVal main As frmMain) As Bitmap
        Dim screen As Control = main.PanelData1.Controls("ScaleScreen1")
        Dim picture As New Bitmap(screen.Width, screen.Height)
        Application.DoEvents()
        Graphics.FromImage(picture).CopyFromScreen(screen.PointToScreen(Point.Empty), Point.Empty, screen.Size)
        Return picture
    End Function

End Module

''' <summary>
''' Each test starts from new settings and leaves no form of the program behind.
''' </summary>
Public MustInherit Class ProgramFixture

    <SetUp> Public Sub NewSettings()
        ResetSettings()
    End Sub

    <TearDown> Public Sub CloseProgram()
        CloseAll()
    End Sub

End Class
