Partial Class panelData
    Inherits Panel

    Private components As System.ComponentModel.IContainer

    Private WithEvents scaleScreen1 As New scaleScreen
    Private WithEvents scaleUnitY1 As scaleUnitY
    Private WithEvents scaleUnitX1 As scaleUnitX

    Private Sub InitializeComponent()
        Me.scaleScreen1 = New scaleScreen
        Me.scaleUnitY1 = New scaleUnitY
        Me.scaleUnitX1 = New scaleUnitX
        Me.SuspendLayout()
        Me.BackColor = SystemColors.Control
        Me.Location = New Point(0, 0)
        Me.Name = "PanelData1"
        Me.TabIndex = 1
        Me.BorderStyle = BorderStyle.FixedSingle
        Me.scaleScreen1.Size = New Size(Me.Width - 35, Me.Height - 25)
        Me.scaleScreen1.Location = New Point(35, 0)
        Me.scaleScreen1.Anchor = (((AnchorStyles.Top Or AnchorStyles.Bottom) _
            Or AnchorStyles.Left) _
            Or AnchorStyles.Right)
        Me.scaleScreen1.Name = "ScaleScreen1"
        Me.scaleScreen1.fondoScalaDb = ASSE_Y
        Me.scaleScreen1.TabIndex = 1
        Me.scaleUnitY1.Size = New Size(35, Me.Height - 25)
        Me.scaleUnitY1.Location = New Point(0, 0)
        Me.scaleUnitY1.Anchor = (AnchorStyles.Top Or AnchorStyles.Bottom) Or AnchorStyles.Left
        Me.scaleUnitY1.BackColor = Color.Transparent
        Me.scaleUnitY1.Name = "ScaleUnitY1"
        Me.scaleUnitY1.asseY = ASSE_Y
        Me.scaleUnitY1.TabIndex = 4
        Me.scaleUnitX1.Size = New Size(Me.Width, 25)
        Me.scaleUnitX1.Location = New Point(0, Me.Height - 25)
        Me.scaleUnitX1.Anchor = ((AnchorStyles.Bottom Or AnchorStyles.Left) _
            Or AnchorStyles.Right)
        Me.scaleUnitX1.Name = "ScaleUnitX1"
        Me.scaleUnitX1.TabIndex = 3
        Me.scaleUnitX1.asseX = ASSE_X

        Me.Controls.Add(Me.scaleUnitY1)
        Me.Controls.Add(Me.scaleScreen1)
        Me.Controls.Add(Me.scaleUnitX1)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso Not (components Is Nothing) Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
