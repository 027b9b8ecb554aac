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

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.CurrentDirectory = oldDir
    End Sub
End Class
