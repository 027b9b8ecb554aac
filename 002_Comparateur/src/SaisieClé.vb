''' <summary>
''' Key entry window opened by attnCode. It only takes the text; nothing here checks a key.
''' </summary>
Public Class SaisieClé
    Private Sub Valider_Click(sender As Object, e As EventArgs) Handles Valider.Click
        Me.Close()
    End Sub
End Class
