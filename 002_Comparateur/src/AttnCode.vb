''' <summary>
''' Window with two buttons: one opens a new SaisieClé form and closes this window, and the other
''' only closes it.
''' </summary>
Public Class attnCode
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Dim fsc As New SaisieClé
        fsc.Show()
        Me.Close()
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.Close()
    End Sub
End Class
