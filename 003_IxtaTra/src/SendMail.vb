' Builds and sends one plain-text message over authenticated SMTP with MailKit, using the host
' passed in and the port and credentials from settings. The sender is the SMTPUSER address, with
' the TECH setting as its display name. Recipients, body and an optional attachment are assembled
' first. The client then connects, authenticates, sends and disconnects inside one Using block.
Imports MimeKit
Imports MailKit
Imports MailKit.Net
Imports MailKit.Net.Smtp
Imports MailKit.Security
Module SendMail

    Public Function Send(Ifrom As String, Ito As String, ISubject As String, IBody As String, Iattechement As String, smtp As String, Optional noerr As Boolean = False) As Boolean

        Try
            Dim message As New MimeMessage 'MimeKit
            Dim M_from As New MailboxAddress(My.Settings.TECH, My.Settings.SMTPUSER)
            message.From.Add(M_from)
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

            If Iattechement <> "" Then
                Dim builder As New BodyBuilder
                builder.TextBody = IBody
                builder.Attachments.Add(Iattechement)
                message.Body = builder.ToMessageBody
            End If
            Using client As New Smtp.SmtpClient
                Dim nc As New System.Net.NetworkCredential(My.Settings.SMTPUSER, My.Settings.SMTPPWD)
                ' Auto lets MailKit choose implicit SSL or STARTTLS based on the port and on what
                ' the server offers.
                client.Connect(smtp, My.Settings.SMTPPORT, SecureSocketOptions.Auto)
                client.Authenticate(nc)
                client.Send(message)
                client.Disconnect(True)
            End Using
        Catch ex As Exception
            ' When noerr is False, an error shows a message box and returns False.
            If noerr = False Then
                MsgBox("Envoi du mail " & ex.Message & vbNewLine)
                Return False
            End If
        End Try
        Return True
    End Function


End Module
