Partial Class scaleUnitY
    Inherits Panel

    Private Sub InitializeComponent()
        Me.Name = "scaleUnitY"
        Me.TabIndex = 1
        Me.TabStop = False
        Me.BackColor = Color.Transparent
        Dim i As Single
        For i = 0 To lbl.GetUpperBound(0)
            lbl(i) = New Label
            lbl(i).Text = "lbl " & i.ToString
            lbl(i).Location = New Point(0, CInt(i * 30))
            lbl(i).TextAlign = ContentAlignment.MiddleRight
            lbl(i).BackColor = Color.Transparent
            lbl(i).Visible = False
            lbl(i).Size = New Size(35, 25)
            lbl(i).Font = New Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Controls.Add(lbl(i))
        Next

    End Sub

End Class
