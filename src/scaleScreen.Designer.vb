Partial Class scaleScreen
    Inherits Panel

    Private Sub InitializeComponent()
        Me.Name = "scaleScreen"
        Me.TabIndex = 1
        Me.TabStop = False
        Me.BackColor = Color.Black
        Me.Cursor = Cursors.Cross
    End Sub

End Class
