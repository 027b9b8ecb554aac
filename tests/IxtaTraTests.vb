''' <summary>
''' 003_IxtaTra: prepare, preview and send on the sample reports, with the SMTP stand-in on this
''' machine.
''' </summary>
Public Class IxtaTraTests
    Inherits ReportFolder

    ''' <summary>
    ''' This is the shared default instance; StartSmtp overwrites its mail settings.
    ''' </summary>
    Private ReadOnly settings As IxtaTra.My.MySettings = IxtaTra.My.MySettings.Default

    <Fact>
    Public Sub PreparesTheReminder()
        ' Report 10 has an octopus and a Mail attribute.
        Dim text = PrepMail.prepare(10)
        For Each s In {"Bonjour Claire Dubois", "12/03/2026", "Plongée Azur", "Aqualung Legend (numéro AL-55821)",
                       "octopus Aqualung Legend Octo (numéro AO-11874)", "Pensez à faire réviser vos détendeurs"}
            Assert.Contains(s, text)
        Next
        Assert.Equal("claire.dubois@example.org", PrepMail.email)

        ' Report 2 has no octopus and no Mail, so email comes back empty.
        text = PrepMail.prepare(2)
        Assert.Contains("Scubapro MK25 (numéro SP-90017)", text)
        Assert.DoesNotContain("octopus", text)
        Assert.Equal("", PrepMail.email)

        ' Fills email first, to show that the missing report 42 clears it.
        PrepMail.prepare(10)
        Assert.Equal("", PrepMail.prepare(42))
        Assert.Equal("", PrepMail.email)
    End Sub

    ''' <summary>
    ''' con is set through reflection with a connection built from settings.BASE, as Start.Main
    ''' builds it.
    ''' </summary>
    Private Function NewPreview(num As Integer, canbesent As Boolean) As Preview
        Dim p As New Preview With {.num = num, .canbesent = canbesent}
        Dim con = GetType(Preview).GetField("con")
        con.SetValue(p, Activator.CreateInstance(con.FieldType, {settings.BASE}))
        p.Show()
        Return p
    End Function

    <Fact>
    Public Sub PreviewShowsTheTextAndSendsOnlyWhenItCan()
        Dim p = NewPreview(10, True)
        Assert.Equal(PrepMail.prepare(10), p.TextBox1.Text)
        Assert.True(p.Button2.Enabled)
        p.Close()
        p = NewPreview(2, False)
        Assert.False(p.Button2.Enabled)
        ' Button1 closes the preview without sending.
        p.Button1.PerformClick()
        Assert.True(p.IsDisposed)
    End Sub

    ''' <summary>
    ''' Runs the SMTP stand-in on a free port of this machine and points the settings at it.
    ''' </summary>
    Private Function StartSmtp(password As String) As Process
        ' Port 0 lets the system pick a free port. The listener is stopped so the SMTP server can
        ' bind that port.
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        Dim port = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
        ' The server gets the port, the user, the password it accepts ("secret"), and the folder
        ' where it writes each received mail as a numbered .eml file.
        Dim smtp = Process.Start(New ProcessStartInfo("/usr/bin/python3", """" & Root & "/stubs/smtp-server"" " & port & " atelier@plongee-azur.example secret mails") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        ' Reading its first output line waits until the server is ready before any mail is sent.
        smtp.StandardOutput.ReadLine()
        settings.SMTP = "127.0.0.1"
        settings.SMTPPORT = port
        settings.SMTPUSER = "atelier@plongee-azur.example"
        settings.SMTPPWD = password
        settings.MMAIL = "atelier@plongee-azur.example"
        settings.sendCopy = True
        Return smtp
    End Function

    Private Shared Function Marks(num As Integer) As String
        ' Prints the report's envoye and exclure columns from the SQLite file, for example "1 0".
        Return Run("/usr/bin/python3", "-c ""import sqlite3, sys; print(*sqlite3.connect(sys.argv[1]).execute('SELECT envoye, exclure FROM RAPPORTS WHERE numero = ?', (int(sys.argv[2]),)).fetchone())"" 'C:\Solvilix\Data\Rapports.mdb' " & num).Trim()
    End Function

    <Fact>
    Public Sub SendDeliversTheMailAndMarksTheReport()
        Dim smtp = StartSmtp("secret")
        Try
            NewPreview(10, True).Button2.PerformClick()
            Dim m = MimeKit.MimeMessage.Load("mails/1.eml")
            Assert.Equal("Pensez à faire réviser vos détendeurs", m.Subject)
            ' The copy to MMAIL is there because sendCopy is True.
            Assert.Equal({"claire.dubois@example.org", "atelier@plongee-azur.example"}, m.To.Mailboxes.Select(Function(a) a.Address).ToArray())
            Assert.Contains("AL-55821", m.TextBody)
            ' Report 10 is marked as sent; report 9 is left unchanged.
            Assert.Equal("1 0", Marks(10))
            Assert.Equal("0 0", Marks(9))
        Finally
            ' Killed in Finally so the server does not outlive a failing test.
            smtp.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub RefusedLoginExcludesTheReport()
        Dim smtp = StartSmtp("wrong")
        Try
            ' Started before the click, since the error MsgBox blocks PerformClick.
            Dim box = CloseNextMessageBox()
            NewPreview(10, True).Button2.PerformClick()
            Assert.True(box.Result)
            Assert.False(File.Exists("mails/1.eml"))
            ' With the login refused, no mail is written and the report is marked excluded instead
            ' of sent.
            Assert.Equal("0 1", Marks(10))
        Finally
            smtp.Kill()
        End Try
    End Sub
End Class
