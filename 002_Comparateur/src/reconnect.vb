''' <summary>
''' Dialog that closes the Ardui link when it opens; its button reopens the link, waits a second,
''' restarts measuring and re-enables tim10 before closing.
''' </summary>
Public Class reconnect

    Property par As Form1

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Button1.Enabled = False
        par.tim10.Enabled = False

        par.Ardui.reconnect()
        Threading.Thread.Sleep(1000)
        par.Ardui.mesure_on()

        par.tim10.Enabled = True
        Me.Close()
    End Sub

    Private Sub reconnect_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Button1.Enabled = True
        par.Ardui.close()
    End Sub
End Class
