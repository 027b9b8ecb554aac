''' <summary>
''' Runs each test in a new empty working folder, since the code's Windows paths
''' ("c:\durili\log.txt", "C:\Solvilix\...") are plain file names relative to it under Mono.
''' </summary>
Public MustInherit Class WorkFolder
    Implements IDisposable

    Private ReadOnly oldDir As String = Environment.CurrentDirectory
    Protected ReadOnly Dir As String = Path.Combine(Path.GetTempPath(), "tests-" & Guid.NewGuid().ToString("N"))

    Protected Sub New()
        Directory.CreateDirectory(Dir)
        Environment.CurrentDirectory = Dir
    End Sub

    ''' <summary>
    ''' Lays out a Windows folder name both ways Mono reads it: real nested folders (what XmlDocument
    ''' and other Uri-based readers open) and a link under the one-piece name (what Directory.GetFiles
    ''' lists). Returns the real folder.
    ''' </summary>
    Protected Shared Function WindowsFolder(name As String) As String
        Dim real = name.Replace("\", "/")
        Directory.CreateDirectory(real)
        Process.Start("ln", "-sfn """ & Path.GetFullPath(real) & """ """ & name & """").WaitForExit()
        Return real
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.CurrentDirectory = oldDir
    End Sub
End Class
