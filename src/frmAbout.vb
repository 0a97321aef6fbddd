''' <summary>
''' On load, shows DESC_ID as the description and CURRENT_SW after "Version"; OK closes the window.
''' </summary>
Public Class frmAbout

    Private Sub frmAbout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lblDescription.Text = DESC_ID
        lblVersion.Text = "Version " & CURRENT_SW
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.Close()
    End Sub

End Class
