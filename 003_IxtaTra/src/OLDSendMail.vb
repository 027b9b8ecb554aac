' Sends plain-text mail over authenticated SMTP and records the outcome for a numbered report.
' send_rap gets the body and recipient list from PrepMail and can add the MMAIL setting as a copy.
' It sends through SendMail.Send, then flags the RAPPORTS row as sent or excluded, using a
' connection the caller has already opened. Send in this module builds the message the same way,
' but takes its sender address from Ifrom and puts the report number in its error box.
Imports MimeKit
Imports MailKit
Imports MailKit.Net
Imports MailKit.Net.Smtp
Imports MailKit.Security
Module OLDSendMail
    Public Function Send(Ifrom As String, Ito As String, ISubject As String, IBody As String, Iattechement As String, smtp As String, numero As Integer) As Boolean
        Try
            Dim message As New MimeMessage 'MimeKit
            Dim M_from As New MailboxAddress(My.Settings.TECH, Ifrom)
            message.From.Add(M_from)
            ' A comma-separated list becomes one recipient per entry, and the empty entries left
            ' by doubled or trailing commas are skipped. Entries are not trimmed, so "a, b" yields
            ' " b" as the second address.
            If Ito.Contains(",") Then
                Dim allTo As String() = Ito.Split(","c)
                For Each t As String In allTo
                    If t <> "" Then
                        Dim M_to1 As New MailboxAddress(t, t)
                        message.To.Add(M_to1)
                    End If
                Next
            Else
                Dim M_to As New MailboxAddress(Ito, Ito)
                message.To.Add(M_to)
            End If
            message.Subject = ISubject
            Dim body As New TextPart("plain") With {
                .Text = (IBody)
            }

            message.Body = body

            ' A non-empty attachment path replaces the plain part with a multipart body. The file
            ' is read from disk at this point, so a missing file throws and ends up in the Catch.
            If Iattechement <> "" Then
                Dim builder As New BodyBuilder
                builder.TextBody = IBody
                builder.Attachments.Add(Iattechement)
                message.Body = builder.ToMessageBody
            End If
            Using client As New Smtp.SmtpClient
                Dim nc As New System.Net.NetworkCredential(My.Settings.SMTPUSER, My.Settings.SMTPPWD)
                ' With StartTls, the connection fails unless the server offers STARTTLS on the
                ' configured port.
                client.Connect(smtp, My.Settings.SMTPPORT, SecureSocketOptions.StartTls)
                client.Authenticate(nc)
                client.Send(message)
                client.Disconnect(True)
            End Using
        Catch ex As Exception
            MsgBox("Envoi du mail pour le rapport " & numero & vbNewLine & ex.Message & vbNewLine)
            Return False
        End Try
        Return True
    End Function


    Public Sub send_rap(num As Integer, ByVal con As System.Data.OleDb.OleDbConnection)
        Dim msg As String = PrepMail.prepare(num)
        Dim to_ As String = PrepMail.email
        If My.Settings.sendCopy Then
            to_ &= "," & My.Settings.MMAIL
        End If
        ' A failed send returns False, so the row is flagged exclure instead of envoye. con must
        ' already be open, because ExecuteNonQuery needs an open connection.
        If SendMail.Send(My.Settings.MMAIL, to_, "Pensez à faire réviser vos détendeurs", msg, "", My.Settings.SMTP, False) Then
            Dim cmd As System.Data.OleDb.OleDbCommand = New System.Data.OleDb.OleDbCommand("update RAPPORTS set envoye=Yes where numero = " & num, con)
            cmd.ExecuteNonQuery()
        Else
            Dim cmd As System.Data.OleDb.OleDbCommand = New System.Data.OleDb.OleDbCommand("update RAPPORTS set exclure=Yes where numero = " & num, con)
            cmd.ExecuteNonQuery()
        End If
    End Sub

End Module
