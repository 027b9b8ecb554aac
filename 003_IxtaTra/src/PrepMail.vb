''' <summary>
''' Builds the reminder for one report from the report file that PrintReport reads.
''' </summary>
Module PrepMail
    ''' <summary>
    ''' The customer's address from the last prepared report; empty when it has none.
    ''' </summary>
    Public email As String = ""

    ''' <summary>
    ''' Returns the plain-text body for report num and sets email. A missing report gives an empty
    ''' body and address.
    ''' </summary>
    Public Function prepare(num As Integer) As String
        email = ""
        Dim doc As New XmlDocument
        Try
            doc.Load("C:\Solvilix\Rapports\Rapport_" & num & ".xml")
        Catch ex As Exception
            Return ""
        End Try
        Dim root As XmlElement = doc.DocumentElement
        Dim mag As XmlNode = root.SelectSingleNode("Magasin")
        Dim prop As XmlNode = root.SelectSingleNode("Proprietaire")
        Dim det As XmlNode = root.SelectSingleNode("Principal")
        Dim octo As XmlNode = root.SelectSingleNode("Octopus")
        If prop.Attributes("Mail") IsNot Nothing Then email = prop.Attributes("Mail").Value

        Dim msg As String = "Bonjour " & prop.Attributes("Nom").Value & "," & vbCrLf & vbCrLf &
            "Le " & mag.Attributes("Date").Value & ", " & mag.Attributes("Nom").Value & " a révisé votre détendeur " &
            det.Attributes("Marque").Value & " " & det.Attributes("Modele").Value & " (numéro " & det.Attributes("Numero").Value & ")"
        If octo IsNot Nothing Then
            msg &= " et votre octopus " & octo.Attributes("Marque").Value & " " & octo.Attributes("Modele").Value & " (numéro " & octo.Attributes("Numero").Value & ")"
        End If
        msg &= " (rapport numéro " & num & ")." & vbCrLf & vbCrLf &
            "Pensez à faire réviser vos détendeurs : une révision par an est conseillée." & vbCrLf & vbCrLf &
            "Cordialement," & vbCrLf & My.Settings.TECH & vbCrLf &
            mag.Attributes("Nom").Value & " - " & mag.Attributes("Telephone").Value
        Return msg
    End Function
End Module
