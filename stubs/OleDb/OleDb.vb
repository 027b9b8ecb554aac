' Stand-in for System.Data.OleDb, which Mono does not implement, and for the shop's Access
' database: only the members IxtaTra calls. The connection string's Data Source names an SQLite
' file (its schema: rapports.sql beside this file), opened through Mono's Mono.Data.Sqlite.

Public Class OleDbConnection
    Friend ReadOnly Sqlite As Mono.Data.Sqlite.SqliteConnection

    Public Sub New(connectionString As String)
        Dim b As New Global.System.Data.Common.DbConnectionStringBuilder With {.ConnectionString = connectionString}
        Sqlite = New Mono.Data.Sqlite.SqliteConnection("Data Source=" & CStr(b("Data Source")))
    End Sub

    ''' <summary>
    ''' Throws on a connection that is already open, as OleDb does.
    ''' </summary>
    Public Sub Open()
        Sqlite.Open()
    End Sub

    Public Sub Close()
        Sqlite.Close()
    End Sub
End Class

Public Class OleDbCommand
    Private ReadOnly Sql As String
    Private ReadOnly Connection As OleDbConnection

    Public Sub New(cmdText As String, connection As OleDbConnection)
        Sql = cmdText
        Me.Connection = connection
    End Sub

    ''' <summary>
    ''' Access's Yes and No literals become SQLite's 1 and 0.
    ''' </summary>
    Public Function ExecuteNonQuery() As Integer
        Dim text = Global.System.Text.RegularExpressions.Regex.Replace(Sql, "\bYes\b", "1", Global.System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        text = Global.System.Text.RegularExpressions.Regex.Replace(text, "\bNo\b", "0", Global.System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        Using cmd As New Mono.Data.Sqlite.SqliteCommand(text, Connection.Sqlite)
            Return cmd.ExecuteNonQuery()
        End Using
    End Function
End Class
