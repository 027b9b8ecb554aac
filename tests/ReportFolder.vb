''' <summary>
''' A working folder laid out by the start script (stubs/start layout) with the sample reports
''' under the Windows names the code reads, and UserProfile pointing at its profile folder.
''' </summary>
Public MustInherit Class ReportFolder
    Inherits WorkFolder

    Protected Shared ReadOnly Root As String = FindRoot()

    Private Shared Function FindRoot() As String
        Dim d = AppDomain.CurrentDomain.BaseDirectory
        Do Until Directory.Exists(Path.Combine(d, "stubs"))
            d = Path.GetDirectoryName(d.TrimEnd("/"c))
        Loop
        Return d
    End Function

    Protected Sub New()
        Run("bash", """" & Root & "/stubs/start"" layout """ & Dir & """")
        Environment.SetEnvironmentVariable("UserProfile", "profile")
    End Sub

    Protected Shared Function Run(command As String, arguments As String) As String
        Dim p = Process.Start(New ProcessStartInfo(command, arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim output = p.StandardOutput.ReadToEnd()
        p.WaitForExit()
        Return output
    End Function

    ''' <summary>
    ''' The text of the PDF that PrintReport wrote for report n.
    ''' </summary>
    Protected Shared Function PdfText(n As Integer) As String
        Return Run("pdftotext", "-layout ""C:\Solvilix\Rapports\Rapport_" & n & ".pdf"" -")
    End Function
End Class
