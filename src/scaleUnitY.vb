' Control showing value labels down a vertical axis, rebuilt only on resize: drawScaleY hides and
' restyles all sixteen labels, then places six of them at quarter-height steps with texts counting
' down by 64 from 256.
Imports System.Drawing
Imports Microsoft.VisualBasic.FileIO
Public Class scaleUnitY

    Private nDivisioniAsseY As Integer
    Private nDivisioniAsseX As Integer
    Private stepScala As Single
    Private meta As Single
    Private lbl(15) As Label
    Private meWidth As Single
    Private meHeight As Single
    Private myAsseY As Integer

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub
    Private Sub scaleUnitY_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        meWidth = Me.Width
        meHeight = Me.Height

        drawScaleY()

    End Sub
    Public WriteOnly Property asseY() As Int32
        Set(ByVal Value As Int32)
            myAsseY = Value
        End Set
    End Property


    Private Sub drawScaleY()
        Dim i As Integer
        Dim val As Integer
        ' SCALA -------------------------------< 
        For i = 0 To lbl.GetUpperBound(0)
            lbl(i).Visible = False
            lbl(i).BorderStyle = BorderStyle.None
            lbl(i).BackColor = Color.Transparent
            lbl(i).Font = New Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Next
        stepScala = meHeight / 4
        val = 4
        For i = 0 To 5
            ' Each label is centred on its tick by lifting it half its own height; e.g. height 200
            ' puts ticks at 0, 50, 100, 150, 200 and 250.
            lbl(i).Location = New Point(0, CInt(i * stepScala - lbl(i).Height / 2))
            lbl(i).Visible = True
            ' val falls from 4 to -1, so the texts run 256, 192, 128, 64, 0 and -64.
            lbl(i).Text = Format(val * 64, "##0")
            val -= 1
        Next
        ' Labels 0 and 4 are pinned inside the top and bottom edges instead of centred on their
        ' ticks.
        lbl(0).Location = New Point(0, 0)
        lbl(4).Location = New Point(0, CInt(meHeight - lbl(4).Height))

    End Sub

End Class
