Imports System.Linq

''' <summary>
''' Each test opens the main window on new settings and checks one job through its controls, the
''' shared dataTable or pixels copied off the screen.
''' </summary>
<TestFixture>
Public Class MainWindowTests
    Inherits ProgramFixture

    <Test> Public Sub StartConnectsThenShowsTheMainWindowWhereItWas()
        ' Saved positions are read at start, so writing them before StartMain must place the
        ' window at 40,30.
        reg.registryWrite("Status", "MainPosX", 40)
        reg.registryWrite("Status", "MainPosY", 30)

        Dim main As frmMain = StartMain()

        Assert.AreEqual("Audio Generator", main.Text)
        Assert.AreEqual(New Point(40, 30), main.Location)
        ' The main window must be enabled again once the connect dialog is done.
        Assert.IsTrue(main.Enabled, "the connect dialog left the main window disabled")
        Assert.AreEqual("On Line", main.tssOnLine.Text)
        Dim picture As Bitmap = Graph(main)
        ' (5,5) is the black background; the middle column of the graph carries the red centre
        ' line.
        Assert.AreEqual(Color.Black.ToArgb, picture.GetPixel(5, 5).ToArgb)
        Assert.AreEqual(Color.Red.ToArgb, picture.GetPixel(picture.Width \ 2, 5).ToArgb, "the centre line")
    End Sub

    ''' <summary>
    ''' Each samples array holds pairs of index and expected value. For Sin(x) with 100 and offset
    ''' 0, index 0 is 128 and the quarters 64 and 192 are 128+50 and 128-50. For Pulse with
    ''' DutyCycle 20, 20 percent of 256 is 51.2, so indices 0 to 50 are high at 190 and 51 on are
    ''' low at 64. With 256 as the first parameter, the peak at index 64 would pass 255 and is held
    ''' at 255.
    ''' </summary>
    <TestCase(0, 1, 100, 0, New Integer() {0, 128, 64, 178, 192, 78}, TestName:="Sin(x)")>
    <TestCase(1, 1, 0, 0, New Integer() {0, 128, 64, 160, 192, 32}, TestName:="x * Sin(x)")>
    <TestCase(2, 1, 0, 0, New Integer() {0, 127, 64, 250, 127, 127, 255, 0}, TestName:="Cos(20x) * Sin(x)")>
    <TestCase(3, 3, 63, 0, New Integer() {0, 65}, TestName:="Sawtooth")>
    <TestCase(4, 1, 63, 20, New Integer() {0, 190, 50, 190, 51, 64, 255, 64}, TestName:="Pulse")>
    <TestCase(5, 1, 63, 0, New Integer() {0, 189, 127, 64}, TestName:="Triangle")>
    <TestCase(0, 1, 256, 0, New Integer() {64, 255, 128, 128}, TestName:="Sin(x) clipped at the top")>
    <TestCase(3, 1, 100, 50, New Integer() {228, 255, 255, 77}, TestName:="Sawtooth clipped at the top")>
    <TestCase(5, 1, 100, 50, New Integer() {0, 255, 127, 77}, TestName:="Triangle clipped at the top")>
    Public Sub GenerateFillsTheTableWithTheShape(ByVal shape As Integer, ByVal periods As Integer, ByVal parameter1 As Integer, ByVal parameter2 As Integer, ByVal samples() As Integer)
        Dim main As frmMain = StartMain()

        main.cmbWave.SelectedIndex = shape
        main.nudPeriod.Value = periods
        ' Shapes without a parameter hide its control, so a value given for them is not set.
        If main.nudParametro_1.Visible Then main.nudParametro_1.Value = parameter1
        If main.nudParametro_2.Visible Then main.nudParametro_2.Value = parameter2
        main.btnFunction.PerformClick()

        For i As Integer = 0 To samples.Length - 1 Step 2
            Assert.AreEqual(samples(i + 1), dataTable(samples(i)), "sample " & samples(i))
        Next
    End Sub

    <Test> Public Sub GenerateShowsTheParametersOfTheShape()
        Dim main As frmMain = StartMain()

        main.cmbWave.SelectedIndex = 4
        Assert.AreEqual("DutyCycle", main.lblParametro_2.Text)
        Assert.AreEqual(20, main.nudParametro_2.Value)
        main.cmbWave.SelectedIndex = 1
        Assert.IsFalse(main.nudParametro_1.Visible Or main.nudParametro_2.Visible)
        main.cmbWave.SelectedIndex = 0
        Assert.AreEqual("Offset", main.lblParametro_2.Text)
        Assert.IsTrue(main.nudParametro_2.Visible)
    End Sub

    <Test> Public Sub DragDrawsTheTableAndShiftDrawsAFlatLine()
        Dim main As frmMain = StartMain()
        Dim screen As Control = main.PanelData1.Controls("ScaleScreen1")
        ' One column is screen.Width / ASSE_X pixels wide; adding 0.5 aims at the middle of a
        ' column, so rounding picks that column.
        Dim stepX As Single = screen.Width / ASSE_X, stepY As Single = screen.Height / ASSE_Y
        Array.Clear(dataTable, 0, dataTable.Length)

        ' A drag from column 10 to column 20 gives every column between them the value under the
        ' move point, 204, and leaves column 21 alone.
        Mouse(screen, "Down", MouseButtons.Left, CInt(10.5 * stepX), 100)
        Mouse(screen, "Move", MouseButtons.Left, CInt(20.5 * stepX), CInt(50.5 * stepY))
        For column As Integer = 10 To 20
            Assert.AreEqual(204, dataTable(column), "column " & column)
        Next
        Assert.AreEqual(0, dataTable(21))

        ' With Shift held, the move to column 40 keeps the last value, 204, though the pointer
        ' sits at row 200.5 instead of 50.5.
        Shift(main, "keydown")
        Mouse(screen, "Move", MouseButtons.Left, CInt(40.5 * stepX), CInt(200.5 * stepY))
        Shift(main, "keyup")
        For column As Integer = 21 To 40
            Assert.AreEqual(204, dataTable(column), "Shift: column " & column)
        Next
        Mouse(screen, "Up", MouseButtons.Left, CInt(40.5 * stepX), CInt(200.5 * stepY))

        ' A move with no button only hovers; the hovered column is drawn orange.
        Mouse(screen, "Move", MouseButtons.None, CInt(30.5 * stepX), 10)
        Dim picture As Bitmap = Graph(main)
        Assert.AreEqual(Color.Orange.ToArgb, picture.GetPixel(CInt(30.5 * stepX), 200).ToArgb, "the hovered column is marked")
    End Sub

    <Test> Public Sub ClearZeroesTheTable()
        Dim main As frmMain = StartMain()
        For i As Integer = 0 To ASSE_X
            dataTable(i) = 200
        Next

        main.btnClear.PerformClick()

        Assert.IsTrue(dataTable.Take(ASSE_X + 1).All(Function(b) b = 0))
    End Sub

    <Test> Public Sub ZoomDoublesTheGraphUpToTwiceAndHalvesItBack()
        Dim main As frmMain = StartMain()
        Dim size As Size = main.PanelData1.Size

        ' Each Plus doubles the graph, but only twice, so three clicks give 4 times the size, not
        ' 8; three Minus clicks come back to the start, the third doing nothing.
        main.btnPlus.PerformClick()
        main.btnPlus.PerformClick()
        main.btnPlus.PerformClick()
        Assert.AreEqual(New Size(size.Width * 4, size.Height * 4), main.PanelData1.Size)
        ' At 4 times the size the graph outgrows its panel, which then scrolls.
        Assert.IsTrue(main.panelWaveForm.HorizontalScroll.Visible, "the panel scrolls")

        main.btnMinus.PerformClick()
        main.btnMinus.PerformClick()
        main.btnMinus.PerformClick()
        Assert.AreEqual(size, main.PanelData1.Size)
    End Sub

    <Test> Public Sub FullGridDrawsTheFinerLinesAndIsKept()
        Dim main As frmMain = StartMain()
        Array.Clear(dataTable, 0, dataTable.Length)
        ' Width/64 and 3/16 of the height lie on a line of the full grid only; with the table
        ' cleared, that pixel is black until the grid is turned on.
        Dim fineLine As New Point(CInt(Graph(main).Width / 64), CInt(Graph(main).Height * 3 / 16))
        Assert.AreEqual(Color.Black.ToArgb, Graph(main).GetPixel(fineLine.X, fineLine.Y).ToArgb)

        Click(main.cbGrid)

        Assert.AreEqual(Color.Green.ToArgb, Graph(main).GetPixel(fineLine.X, fineLine.Y).ToArgb)
        Assert.IsTrue(CBool(reg.registryRead("Scale", "FullGrid", False)))
    End Sub

    <Test> Public Sub ExportWritesTheTableAsStepValueCsv()
        Dim main As frmMain = StartMain()
        Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid.ToString & ".csv")
        For i As Integer = 0 To ASSE_X
            dataTable(i) = 255 - i
        Next

        AnswerModals(Sub() main.mnuExport.PerformClick(), Choose(main.SaveFileDialog1, file))

        Dim rows() As String = IO.File.ReadAllLines(file)
        IO.File.Delete(file)
        ' The file holds a header and 256 rows; with dataTable(i) = 255 - i, step 0 holds 255 and
        ' the last row, step 255, holds 0.
        Assert.AreEqual(257, rows.Length)
        Assert.AreEqual("STEP;VALUE", rows(0))
        Assert.AreEqual("0;255", rows(1))
        Assert.AreEqual("255;0", rows(256))
    End Sub

    <Test> Public Sub ImportReadsTheTableBack()
        Dim main As frmMain = StartMain()
        Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid.ToString & ".csv")
        ' Each row i holds i \ 2, so row 255 holds 127.
        IO.File.WriteAllText(file, "STEP;VALUE" & vbCrLf & String.Join("", Enumerable.Range(0, 256).Select(Function(i) i & ";" & (i \ 2) & vbCrLf)))

        Dim shown As List(Of Form) = AnswerModals(Sub() main.mnuImport.PerformClick(), Choose(main.OpenFileDialog1, file))

        IO.File.Delete(file)
        ' The open dialog is the only modal window; an error box would be a second.
        Assert.AreEqual(1, shown.Count, "no error box")
        For i As Integer = 0 To ASSE_X
            Assert.AreEqual(i \ 2, dataTable(i), "row " & i)
        Next
        Dim picture As Bitmap = Graph(main)
        Dim stepX As Single = picture.Width / ASSE_X, stepY As Single = picture.Height / ASSE_Y
        For Each column As Integer In {20, 200, 250}
            ' A value v is drawn at row ASSE_Y - v, so column 200, holding 100, is yellow at ((200
            ' + 0.5) * stepX, (ASSE_Y - 100) * stepY).
            Assert.AreEqual(Color.Yellow.ToArgb, picture.GetPixel(CInt((column + 0.5) * stepX), CInt((ASSE_Y - column \ 2) * stepY)).ToArgb, "the graph shows column " & column)
        Next
    End Sub

    <Test> Public Sub ImportOfAShortFileSaysSoAndKeepsTheRowsRead()
        Dim main As frmMain = StartMain()
        Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid.ToString & ".csv")
        IO.File.WriteAllText(file, "STEP;VALUE" & vbCrLf & "0;7" & vbCrLf & "1;9" & vbCrLf)
        Array.Clear(dataTable, 0, dataTable.Length)

        Dim shown As List(Of Form) = AnswerModals(Sub() main.mnuImport.PerformClick(), Choose(main.OpenFileDialog1, file))

        IO.File.Delete(file)
        ' The open dialog comes first, then the box titled Import file; the two rows read stay in
        ' the table.
        Assert.AreEqual(2, shown.Count)
        Assert.AreEqual("Import file", shown(1).Text)
        Assert.AreEqual(New Byte() {7, 9}, dataTable.Take(2).ToArray())
    End Sub

    <Test> Public Sub ExitKeepsThePositionAndSizeForTheNextStart()
        Dim main As frmMain = StartMain()
        ' The position set here, and the size as it is, are saved on Exit and read by the next
        ' start.
        main.Location = New Point(60, 50)
        Dim size As Size = main.Size

        main.mnuExit.PerformClick()

        Assert.IsTrue(main.IsDisposed)
        Assert.AreEqual(size.Width, reg.registryRead("Status", "MainWidth", 0))
        Assert.AreEqual(size.Height, reg.registryRead("Status", "MainHeight", 0))
        ' CloseAll drops the disposed form, so StartMain makes a new one.
        CloseAll()
        Assert.AreEqual(New Point(60, 50), StartMain().Location)
    End Sub

    <Test> Public Sub ASecondStartSaysAnotherInstanceRunsAndQuits()
        ' The second process finds the first still running and shows a box with that title; Return
        ' closes it, and the second must quit within 10 seconds while the first goes on.
        Dim first As Process = Launch()
        Try
            Assert.IsNotEmpty(FindWindow("^Audio Generator$"), "the first start")
            Dim second As Process = Launch()
            Dim box As String = FindWindow("^Already Running \[AudioGenerator\]$")
            Assert.IsNotEmpty(box)
            Xdotool("key --window " & box & " Return")
            Assert.IsTrue(second.WaitForExit(10000), "the second start quits")
            Assert.IsFalse(first.HasExited)
        Finally
            first.Kill()
        End Try
    End Sub

    <Test> Public Sub AnotherSettingsVersionWipesTheSettings()
        ' An older Version, 00.90, makes the start wipe the settings, MainPosX with them, and
        ' write 01.00.
        reg.registryWrite("Main", "Version", "00.90")
        reg.registryWrite("Status", "MainPosX", 40)

        StartMain()

        Assert.AreEqual("01.00", reg.registryRead("Main", "Version", Nothing))
        Assert.IsNull(reg.registryRead("Status", "MainPosX", Nothing))
    End Sub

End Class
