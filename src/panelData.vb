''' <summary>
''' Container control: redraw repaints scaleScreen1 and scaleUnitX1, refreshScale has scaleScreen1
''' rebuild its grid styles, and plus and minus double or halve both the width and the height of the
''' panel.
''' </summary>
Public Class panelData
    Private myScaleType As Integer
    Private myStartFrequency As Integer
    Private myStepFrequency As Integer
    Private myFondoScalaDb As Integer

    Private myOffsetDB As Integer
    Private myDbScaleSign As Integer

    Public Sub New()
        InitializeComponent()
    End Sub
    Public Sub redraw()
        scaleScreen1.Refresh()
        scaleUnitX1.Refresh()
    End Sub
    Public Sub refreshScale()
        scaleScreen1.refreshScale()
    End Sub

    Public Sub plus()
        Me.Width = Me.Width * 2
        Me.Height = Me.Height * 2
    End Sub
    Public Sub minus()
        Me.Width = Me.Width / 2
        Me.Height = Me.Height / 2
    End Sub
End Class
