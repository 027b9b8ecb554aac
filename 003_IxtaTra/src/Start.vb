''' <summary>
''' IxtaTra.exe n: previews the reminder mail for report n, which can be sent when the report
''' holds the customer's address.
''' </summary>
Module Start
    Public Sub Main(args() As String)
        Dim f As New Preview
        f.num = CInt(args(0))
        f.con = New OleDb.OleDbConnection(My.Settings.BASE)
        PrepMail.prepare(f.num)
        f.canbesent = PrepMail.email <> ""
        Application.Run(f)
    End Sub
End Module
