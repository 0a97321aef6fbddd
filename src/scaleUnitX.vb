' Control showing time labels along a horizontal axis: drawScaleX resets all sixteen labels in
' lbl, then places the first six at quarter-width steps with texts rising from 0uS by 64. It runs
' on each resize, using the size cached there, and after every Refresh.
Imports System.Drawing
Imports Microsoft.VisualBasic.FileIO
Public Class scaleUnitX

    Private myStartFrequency As Integer
    Private myStepFrequency As Integer
    Private myStopFrequency As Integer
    Private myCenterFrequency As Integer
    Private myStartFrequencyStr As String
    Private myStopFrequencyStr As String
    Private myCenterFrequencyStr As String
    Private meWidth As Single
    Private meHeight As Single
    Private lbl(15) As Label
    Private myAsseX As Integer

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' Refresh is overridden so that every repaint request also repositions the labels.
    ''' </summary>
    Public Overrides Sub Refresh()
        MyBase.Refresh()
        drawScaleX()
    End Sub

    Private Sub scaleUnitX_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        meWidth = Me.Width
        meHeight = Me.Height

        drawScaleX()
    End Sub


    Private Sub drawScaleX()
        ' SCALA Delay 0-300 -----------------------< 
        Dim i As Integer
        Dim step_lbl As Single
        For i = 0 To lbl.GetUpperBound(0)
            lbl(i).Visible = False
            lbl(i).BorderStyle = BorderStyle.None
            lbl(i).BackColor = Color.Transparent
            lbl(i).Font = New Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Next
        ' e.g. width 400 gives step 100 and labels at x 0, 100, 200, 300, 400 and 500; then label
        ' 0 moves to x 15, and label 4, reading 256uS, moves so its right edge meets the control's
        ' right edge.
        step_lbl = meWidth / 4
        For i = 0 To 5
            lbl(i).Location = New Point(CInt(i * step_lbl), 0)
            lbl(i).Visible = True
            lbl(i).Text = Format(i * 64, "##0") & "uS"
        Next
        lbl(0).Location = New Point(15, 0)
        lbl(4).Location = New Point(CInt(meWidth - lbl(4).Width), 0)

    End Sub

    Public WriteOnly Property asseX() As Int32
        Set(ByVal Value As Int32)
            myAsseX = Value
        End Set
    End Property

End Class
