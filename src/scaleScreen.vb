' Custom control that draws a grid and a curve taken from dataTable, and lets the user redraw that
' curve by dragging with the left mouse button. Resize turns the control size into stepX and
' stepY, the pixels per table step, which the drawing code and the mouse handlers both use to
' convert between pixels and table positions. Painting is double buffered: after a resize,
' DrawForm renders the grid once into m_BufferBitmap, then each paint copies that bitmap and draws
' the curve and the mouse overlay on top. drawMouse records the curve point under the pointer in
' myCurvePosition, and MouseDown then moves the pointer onto that point.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports Microsoft.VisualBasic.FileIO
Public Class scaleScreen

    ''' <summary>
    ''' One grid style: a background colour, the pen for the centre vertical line, and for each
    ''' direction two passes of lines, each given as a count that divides the grid plus the pen to
    ''' draw it with; graph_1 and graph_2 are extra pens stored with the style.
    ''' </summary>
    Public Structure gridParameters
        Dim backColor As Color
        Dim lineVCenterType As Pen
        Dim lineH1nr As Integer
        Dim lineH1type As Pen
        Dim lineH2nr As Integer
        Dim lineH2type As Pen
        Dim lineV1nr As Integer
        Dim lineV1type As Pen
        Dim lineV2nr As Integer
        Dim lineV2type As Pen
        Dim graph_1 As Pen
        Dim graph_2 As Pen
    End Structure


    Private nDivisioniAsseY As Integer
    Private nDivisioniAsseX As Integer
    Private m_BufferBitmap As Bitmap
    Private new_bitmap As Bitmap
    Private m_BufferGraphics As Graphics
    Private stepX As Single
    Private stepY As Single
    Private offsetX As Single
    Private offsetY As Single
    Private lblScaleWidth As Integer
    Private myFondoScala As Integer
    ''' <summary>
    ''' Curve pens, filled by inizializeGridType; drawFigure draws with them.
    ''' </summary>
    Private penS(4) As Pen
    Private myX0 As Single
    Private myY0 As Single
    Private myX1 As Single
    Private myY1 As Single
    Private myX2 As Single
    Private myY2 As Single
    Private myMousePosition As Point
    ''' <summary>
    ''' Table index of the last point written by a drag; MouseMove fills from here to the current
    ''' index.
    ''' </summary>
    Private myMouseStartDataTableX As Int16
    Private myMouseStartDataTableY As Int16
    Private myMouseStart As Point
    ''' <summary>
    ''' Pixel point on the curve under the pointer, set by drawMouse and read by MouseDown to place
    ''' the cursor.
    ''' </summary>
    Private myCurvePosition As Point
    Private myMouseButton As MouseButtons
    ''' <summary>
    ''' True after a resize until DrawForm has rebuilt the cached grid bitmap.
    ''' </summary>
    Private flagScale As Boolean
    Private flagMouseDown As Integer
    Private gridType() As gridParameters
    ''' <summary>
    ''' Selects the gridType entry; DrawForm sets it to 1 on every paint.
    ''' </summary>
    Private gridKey As Integer

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        refreshScale()
    End Sub

    ''' <summary>
    ''' Left empty so the background is not erased before OnPaint; DrawForm covers the whole area
    ''' from its own bitmap.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
    End Sub

    Protected Overrides Sub OnPaint(ByVal pEvent As System.Windows.Forms.PaintEventArgs)
        DrawForm(pEvent.Graphics)
    End Sub

    ''' <summary>
    ''' gridType is filled only here. Sub New runs it, so the first paint finds the grid.
    ''' </summary>
    Public Sub refreshScale()
        inizializeGridType()
        scaleScreen_Resize(Me, Nothing)
    End Sub

    Private Sub scaleScreen_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

    End Sub
    Private Sub scaleScreen_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        Dim myIncrement As Int16
        Dim myNewPos As Single ' X attuale in DataTable
        myMouseButton = e.Button
        If myMousePosition <> e.Location Then ' se mouse si e' spostato fai cose
            If e.Button = MouseButtons.Left Then
                Dim myY As Single
                ' Pixel to table value with the y axis flipped, so the top row gives ASSE_Y and
                ' the bottom row gives 0; e.g. stepY 2 and e.Y 40 give ASSE_Y - 20.
                myY = Int(ASSE_Y - e.Y / stepY)
                If myY > ASSE_Y Then myY = ASSE_Y
                If myY < 0 Then myY = 0
                Dim myX As Single
                myX = Int(e.X / stepX)
                If myX > ASSE_X Then myX = ASSE_X
                If myX < 0 Then myX = 0
                ' With Shift held, the value is kept at the one already stored at the previous
                ' index, so the drag only extends a flat line sideways.
                If My.Computer.Keyboard.ShiftKeyDown Then
                    myY = dataTable(myMouseStartDataTableX)
                    Me.Cursor = Cursors.SizeWE
                Else
                    Me.Cursor = Cursors.Default
                End If
                ' Every index between the previous and the current one gets the value, so a fast
                ' drag leaves no gaps; e.g. previous 10 and current 15 give Step -1 and write 15
                ' down to 10, six entries.
                If myMouseStartDataTableX < myX Then
                    myIncrement = -1
                Else
                    myIncrement = 1
                End If
                For myNewPos = myX To myMouseStartDataTableX Step myIncrement
                    ' An exception on one write is swallowed, so the rest of the range is still
                    ' written.
                    Try
                        dataTable(myNewPos) = myY
                    Catch ex As Exception
                    End Try
                Next
                ' The current index becomes the start for the next move event.
                myMouseStartDataTableX = myX
            End If
            myMousePosition = e.Location
            Me.Refresh()
        End If

    End Sub

    Private Sub scaleScreen_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        myMouseStart = e.Location
        ' Starting table index for the drag, taken from the press location.
        myMouseStartDataTableX = Int(e.X / stepX)

        myMouseButton = e.Button
        ' Moves the pointer onto the curve point that drawMouse last computed, so a drag starts on
        ' the curve.
        Cursor.Position = PointToScreen(myCurvePosition)
        Me.Refresh()

    End Sub

    Private Sub scaleScreen_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        ' Undoes the SizeWE cursor that a Shift drag may have set.
        Me.Cursor = Cursors.Default
        myMouseButton = e.Button
        Me.Refresh()
    End Sub

    Private Sub scaleScreen_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Pixels per table step; e.g. a 400-pixel-wide control over an ASSE_X of 200 gives stepX
        ' 2, and drawScale multiplies back, so the grid spans the control.
        stepX = Me.Width / ASSE_X
        stepY = Me.Height / ASSE_Y
        ' Forces DrawForm to rebuild the cached grid at the new size.
        flagScale = True
        Me.Refresh()
    End Sub

    Public WriteOnly Property fondoScalaDb() As Int32
        Set(ByVal Value As Int32)
            myFondoScala = Value
        End Set
    End Property

    ''' <summary>
    ''' Builds grid styles gridType(0) to gridType(3); the value read for Scale/FullGrid is tested
    ''' as a Boolean and chooses denser line counts for styles 1 and 3.
    ''' </summary>
    Private Sub inizializeGridType()
        Dim sDrawFullGrid As Object = reg.registryRead("Scale", "FullGrid", False)
        penS(0) = New Pen(Color.Yellow, 1)
        penS(1) = New Pen(Color.Fuchsia, 1)
        penS(2) = New Pen(Color.White, 1)
        penS(3) = New Pen(Color.Lime, 1)
        penS(4) = New Pen(Color.Yellow, 1)
        ' DashDashLine is one Pen object shared by styles 0 and 2, so changing it changes both.
        Dim DashDashLine As New Pen(Color.Black) : DashDashLine.DashStyle = DashStyle.Dash
        Dim DashDotLine As New Pen(Color.Black) : DashDotLine.DashStyle = DashStyle.Dot
        Dim DotBackLine As New Pen(Color.Green) : DotBackLine.DashStyle = DashStyle.Dash
        Dim BackLine As New Pen(Color.Green)
        ReDim gridType(4)
        gridType(1).backColor = Color.Black
        gridType(3).backColor = gridType(1).backColor
        gridType(0).lineVCenterType = New Pen(Color.Red, 1)
        gridType(0).lineV1nr = 0
        gridType(0).lineV1type = New Pen(Color.Black, 1)
        gridType(0).lineV2nr = 8
        gridType(0).lineV2type = DashDashLine
        gridType(0).lineH1nr = 0
        gridType(0).lineH1type = New Pen(Color.Black, 1)
        gridType(0).lineH2nr = 4
        gridType(0).lineH2type = DashDashLine
        gridType(0).graph_1 = New Pen(Color.Black, 1)
        gridType(0).graph_2 = New Pen(Color.Red, 1)
        gridType(1).lineVCenterType = New Pen(Color.Red, 1)
        ' Line counts are divisors in drawScale: 64 puts a vertical line every 1/64 of the width,
        ' 8 every 1/8.
        If sDrawFullGrid Then
            gridType(1).lineV1nr = 64
            gridType(1).lineV2nr = 4
            gridType(1).lineH1nr = 64
            gridType(1).lineH2nr = 4
        Else
            gridType(1).lineV1nr = 8
            gridType(1).lineV2nr = 4
            gridType(1).lineH1nr = 8
            gridType(1).lineH2nr = 4
        End If
        gridType(1).lineV1type = New Pen(Color.Green, 1)
        gridType(1).lineV2type = New Pen(Color.LightGreen, 1)
        gridType(1).lineH1type = New Pen(Color.Green, 1)
        gridType(1).lineH2type = New Pen(Color.LightGreen, 1)
        gridType(1).graph_1 = New Pen(Color.Yellow, 1)
        gridType(1).graph_2 = New Pen(Color.Blue, 1)
        gridType(2).lineVCenterType = New Pen(Color.Red, 1)
        gridType(2).lineV1nr = 40
        gridType(2).lineV1type = New Pen(Color.Green, 1)
        gridType(2).lineV2nr = 8
        gridType(2).lineV2type = New Pen(Color.LightGreen, 1)
        gridType(2).lineH1nr = 2
        gridType(2).lineH1type = DashDotLine
        gridType(2).lineH2type = DashDashLine
        gridType(2).graph_1 = New Pen(Color.Yellow, 1)
        gridType(3).lineVCenterType = New Pen(Color.Red, 1)
        If sDrawFullGrid Then
            gridType(3).lineV1nr = 40
            gridType(3).lineV2nr = 8
        Else
            gridType(3).lineV1nr = 20
            gridType(3).lineV2nr = 4
        End If
        gridType(3).lineV1type = New Pen(Color.Blue, 1)
        gridType(3).lineV2type = New Pen(Color.LightGreen, 1)
        If sDrawFullGrid Then
            gridType(3).lineH1nr = 10
        Else
            gridType(3).lineH1nr = 2
        End If
        gridType(3).lineH1type = New Pen(Color.Green, 1) : gridType(3).lineH1type.DashStyle = DashStyle.Dash
        gridType(3).lineH2type = New Pen(Color.LightGreen, 1)
        gridType(3).graph_1 = New Pen(Color.Yellow, 1)
        gridType(3).graph_2 = New Pen(Color.Blue, 1)
    End Sub
    Public Sub DrawForm(ByVal gr As Graphics)

        ' Only style 1 is drawn, whatever other styles refreshScale built.
        gridKey = 1

        Dim cacheBM As Bitmap
        ' Working bitmap the size of the control, created with the resolution of the target
        ' Graphics.
        cacheBM = New Bitmap(Me.Size.Width, Me.Size.Height, gr)

        ' Grid pass: the new bitmap becomes the cached background, and the previous one is
        ' disposed.
        If flagScale Then
            m_BufferGraphics = Graphics.FromImage(cacheBM)
            m_BufferGraphics.Clear(gridType(gridKey).backColor)
            drawScale(m_BufferGraphics)
            m_BufferGraphics.DrawImage(cacheBM, 0, 0)
            If m_BufferBitmap IsNot Nothing Then m_BufferBitmap.Dispose()
            m_BufferBitmap = cacheBM
        Else
            ' Overlay pass: the cached grid is copied first, then the curve and mouse marks go on
            ' top, so the grid is redrawn only after a resize; the constructor's resize makes the
            ' first paint a grid pass, so m_BufferBitmap exists by the time this runs.
            m_BufferGraphics = Graphics.FromImage(cacheBM)
            m_BufferGraphics.DrawImage(m_BufferBitmap, 0, 0)
            drawFigure(m_BufferGraphics)
            drawMouse(m_BufferGraphics)
        End If

        m_BufferGraphics.Dispose()
        gr.DrawImage(cacheBM, 0, 0)

        ' After a grid pass, the method calls itself once with flagScale off to add the overlay; a
        ' grid-pass cacheBM lives on as m_BufferBitmap and is not disposed, while an overlay
        ' bitmap is only temporary.
        If flagScale Then
            flagScale = False
            DrawForm(gr)
        Else
            cacheBM.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Renders only the grid into a new control-sized bitmap and stores it as the background,
    ''' clearing with the control's BackColor rather than the style colour.
    ''' </summary>
    Private Sub scaleToBitmap()
        ' Carica lo schermo
        Dim cacheBM As Bitmap
        cacheBM = New Bitmap(Me.Size.Width, Me.Size.Height, Me.CreateGraphics())
        m_BufferGraphics = Graphics.FromImage(cacheBM)
        m_BufferGraphics.Clear(BackColor)
        drawScale(m_BufferGraphics)
        m_BufferBitmap = cacheBM
    End Sub
    ''' <summary>
    ''' Renders grid and curve together into a new bitmap without clearing it first, and stores that
    ''' as the background.
    ''' </summary>
    Private Sub figureToBitmap()
        ' Carica curva
        Dim cacheBM As Bitmap
        cacheBM = New Bitmap(Me.Size.Width, Me.Size.Height, Me.CreateGraphics())
        m_BufferGraphics = Graphics.FromImage(cacheBM)
        drawScale(m_BufferGraphics)
        drawFigure(m_BufferGraphics)
        m_BufferBitmap = cacheBM
    End Sub
    Private Sub drawScale(ByVal gMG As Graphics)
        Dim nCounter As Single
        Dim gridWidth As Single
        Dim gridHeigth As Single
        Dim centerX As Single
        Dim myY As Single
        nDivisioniAsseX = 40
        ' ASSE_X * stepX gives back the control width, and ASSE_Y * stepY the height.
        gridWidth = ASSE_X * stepX
        gridHeigth = stepY * ASSE_Y
        ' Linea verticale centrale
        centerX = gridWidth / 2
        ' Griglia verticale
        For nCounter = 0 To gridWidth Step gridWidth / gridType(gridKey).lineV1nr
            ' One line per step of gridWidth / lineV1nr; e.g. width 400 and lineV1nr 8 give lines
            ' at 0, 50 … 400, nine in all, and the lineV2nr pass is drawn over them next.
            gMG.DrawLine(gridType(gridKey).lineV1type, nCounter, 0, nCounter, gridHeigth)
        Next
        For nCounter = 0 To gridWidth Step gridWidth / gridType(gridKey).lineV2nr
            gMG.DrawLine(gridType(gridKey).lineV2type, nCounter, 0, nCounter, gridHeigth)
        Next
        ' The centre line is drawn last, so it lies above both vertical passes.
        gMG.DrawLine(gridType(gridKey).lineVCenterType, centerX, 0, centerX, gridHeigth)
        ' Griglia orizzontale
        myY = gridHeigth / gridType(gridKey).lineH1nr
        For nCounter = 0 To gridHeigth Step myY
            gMG.DrawLine(gridType(gridKey).lineH1type, 0, nCounter, gridWidth, nCounter)
        Next
        myY = gridHeigth / gridType(gridKey).lineH2nr
        ' The second pass skips both edges: height 200 with lineH2nr 4 gives lines at 50, 100 and
        ' 150 only.
        For nCounter = myY To gridHeigth - myY Step myY
            gMG.DrawLine(gridType(gridKey).lineH2type, 0, nCounter, gridWidth, nCounter)
        Next


    End Sub


    ''' <summary>
    ''' Draws the curve as ASSE_X segments joining table entries 0 to ASSE_X, so the table needs
    ''' ASSE_X + 1 entries; any exception ends the drawing and keeps the segments already drawn.
    ''' </summary>
    Private Sub drawFigure(ByVal gMG As Graphics)
        Dim myX As Int32
        Dim i As Int32
        Dim myY As Single
        Dim myStartVal As Single
        Try
            ' disegna ultima riga
            myStartVal = -1 * (dataTable(0) - ASSE_Y) * stepY
            For myX = 1 To ASSE_X
                myY = -1 * (dataTable(myX) - ASSE_Y) * stepY
                ' converte la linea in un graphics scala e la disegna
                gMG.DrawLine(penS(i), (myX - 1) * stepX, myStartVal, myX * stepX, myY)
                ' i keeps its default 0 in this method, so penS(0) draws every segment; each
                ' segment starts where the previous one ended.
                myStartVal = myY
            Next

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' While the stored button is Left, draws a cyan crosshair at the raw pointer; otherwise draws
    ''' an orange crosshair snapped to the curve at the pointer's column, writes the table index at
    ''' the bottom and the stored value beside the horizontal line. Font and pens are made per call
    ''' and disposed on both exits.
    ''' </summary>
    Private Sub drawMouse(ByVal gMG As Graphics)
        Dim ff As New Font("Tahoma", 8, FontStyle.Bold, GraphicsUnit.Point, 0)
        Dim sf As Integer
        Dim penMark As New Pen(Color.Orange, 1)
        Dim penMouse As New Pen(Color.Cyan, 1)
        Dim sfX As String
        Dim myY As Int32
        Dim mys As String
        If myMouseButton = MouseButtons.Left Then
            gMG.DrawLine(penMouse, myMousePosition.X, 0, myMousePosition.X, Me.Height)
            gMG.DrawLine(penMouse, 0, myMousePosition.Y, Me.Width, myMousePosition.Y)
        Else
            ' Y comes from the table through the same mapping as drawFigure, so the marker sits on
            ' the curve.
            myCurvePosition.X = myMousePosition.X
            Try
                myCurvePosition.Y = ((ASSE_Y - dataTable(Int(myMousePosition.X / stepX))) * stepY)
            Catch ex As Exception
                ' Pointer column outside the table: nothing is drawn.
                ff.Dispose() : penMark.Dispose() : penMouse.Dispose()
                Exit Sub
            End Try
            gMG.DrawLine(penMark, myCurvePosition.X, 0, myCurvePosition.X, Me.Height)
            gMG.DrawLine(penMark, 0, myCurvePosition.Y, Me.Width, myCurvePosition.Y)
            sf = Int(myCurvePosition.X / stepX) : sfX = sf.ToString
            ' myY here holds the label's x position, pulled left when the index text would run
            ' past the right edge.
            myY = Me.adjustCursorPosX(myCurvePosition.X, gMG, ff, sfX)
            gMG.DrawString(sfX, ff, Brushes.Orange, myY, Me.Height - 15)
            mys = dataTable(Int(myMousePosition.X / stepX)).ToString
            ' Value text goes 15 pixels above the line, or just below it when the line is within
            ' 15 pixels of the top.
            If myCurvePosition.Y > 15 Then
                gMG.DrawString(mys, ff, Brushes.Orange, 0, myCurvePosition.Y - 15)
            Else
                gMG.DrawString(mys, ff, Brushes.Orange, 0, myCurvePosition.Y)
            End If
        End If
        ff.Dispose() : penMark.Dispose() : penMouse.Dispose()

    End Sub

    ''' <summary>
    ''' Returns the x at which to draw myStr: unchanged if it fits, otherwise shifted left by its
    ''' measured width; e.g. width 400 and a 20-wide text at 390 exceed 380, so 370 is returned.
    ''' </summary>
    Private Function adjustCursorPosX(ByVal myLocX As Single, ByVal mygMG As Graphics, ByVal myFont As Font, ByVal myStr As String) As Single
        Dim strWd As Single

        strWd = mygMG.MeasureString(myStr, myFont).Width

        If myLocX > (Me.Width - strWd) Then
            Return myLocX - strWd
        Else
            Return myLocX
        End If
    End Function


End Class
