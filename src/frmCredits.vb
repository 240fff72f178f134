''' <summary>
''' Displays caller-supplied credits text in a text box; OK closes the form.
''' </summary>
Public Class frmCredits
    Public Sub SetCredits(credits As String)
        txtCredits.Text = credits
    End Sub
    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Me.Close()
    End Sub
End Class
