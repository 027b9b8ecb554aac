''' <summary>
''' A MsgBox runs a modal loop that nobody answers under Xvfb: this closes it from another thread.
''' </summary>
Public Module Dialogs
    ''' <summary>
    ''' Watches for the next message box for up to 30 s, closes it and returns True once it was seen.
    ''' </summary>
    Public Function CloseNextMessageBox() As Task(Of Boolean)
        Return Task.Run(Function()
                            For i = 1 To 600
                                Try
                                    For Each f As Form In Application.OpenForms
                                        If f.GetType().Name.Contains("MessageBox") Then
                                            f.BeginInvoke(Sub() f.Close())
                                            Return True
                                        End If
                                    Next
                                Catch ex As InvalidOperationException
                                End Try
                                Thread.Sleep(50)
                            Next
                            Return False
                        End Function)
    End Function

    ''' <summary>
    ''' Lets queued window messages run, as the program's own loop would.
    ''' </summary>
    Public Sub Pump(Optional ms As Integer = 200)
        Dim sw = Stopwatch.StartNew()
        Do While sw.ElapsedMilliseconds < ms
            Application.DoEvents()
            Thread.Sleep(10)
        Loop
    End Sub
End Module
