''' <summary>
''' Dialog that shows the prepared mail text for report num and, when canbesent is true, lets the
''' user send it. The caller sets num, canbesent and con before showing the form.
''' </summary>
Public Class Preview
    Public num As Integer
    Public canbesent As Boolean

    Public con As OleDb.OleDbConnection

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        con.Open()
        Try
            OLDSendMail.send_rap(num, con)
        Finally
            ' Finally closes the connection even when sending or the database update throws.
            con.Close()
        End Try
        Me.Close()
    End Sub

    Private Sub Preview_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = "Prévisualisation du mail"
        Button2.Enabled = canbesent
        TextBox1.Text = PrepMail.prepare(num)

    End Sub
End Class
