Partial Class scaleUnitX
    Inherits Panel

    Private components As System.ComponentModel.IContainer

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso Not (components Is Nothing) Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
    Private Sub InitializeComponent()
        Me.Name = "scaleUnitX"
        Me.TabIndex = 1
        Me.TabStop = False
        Me.BackColor = Color.Transparent
        Dim i As Single
        For i = 0 To lbl.GetUpperBound(0)
            lbl(i) = New Label
            lbl(i).Text = "lbl " & i.ToString
            lbl(i).Location = New Point(CInt(i * 30), 0)
            lbl(i).TextAlign = ContentAlignment.MiddleLeft
            lbl(i).BackColor = Color.Transparent

            lbl(i).Visible = False
            lbl(i).AutoSize = True
            lbl(i).Font = New Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Controls.Add(lbl(i))
        Next

    End Sub

End Class
