''' <summary>
''' Sends a typed command, followed by CR, to the board and shows its answer. An empty answer is
''' the timeout of sendAndReceive.
''' </summary>
Public Class frmTestCommand

    Private Sub btnSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSend.Click
        If Not (frmConnectAudioGen.status = onLineStatus.onLine) Then
            Exit Sub
        End If
        txtAnswer.Text = frmConnectAudioGen.sendAndReceive(txtCommand.Text & vbCr)
    End Sub

End Class
