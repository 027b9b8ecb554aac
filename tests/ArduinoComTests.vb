''' <summary>
''' 001_ArduinoCom: the debug window, the trace log and find without a bench. The bench's replies
''' need it on a serial port, which Mono cannot drive here (no DataReceived, no pty).
''' </summary>
Public Class ArduinoComTests
    Inherits WorkFolder

    <Fact>
    Public Sub AddBuffFromAnotherThreadPutsNewestLineFirst()
        Dim f As New ArduinoCom.debugForm
        f.Show()
        f.addBuff("premier")
        Dim t As New Thread(Sub() f.addBuff("second"))
        t.Start()
        t.Join()
        ' addBuff queued the row with BeginInvoke: let the form's thread run it.
        Pump(300)
        Assert.EndsWith(" second", CStr(f.DataGridView1.Rows(0).Cells(0).Value))
        Assert.EndsWith(" premier", CStr(f.DataGridView1.Rows(1).Cells(0).Value))
        f.Close()
    End Sub

    <Fact>
    Public Sub LogAppendsADatedLine()
        ArduinoCom.M_Arduino.log("un")
        ArduinoCom.M_Arduino.log("deux")
        Dim lines = File.ReadAllLines("c:\durili\log.txt")
        Assert.Equal(2, lines.Length)
        Assert.EndsWith(" - deux", lines(1))
        Assert.Contains(DateTime.Now.ToLongDateString(), lines(0))
    End Sub

    <Fact>
    Public Sub FindWithoutBenchReturnsFalse()
        Dim a As New ArduinoCom.M_Arduino
        Assert.False(a.find())
        Assert.False(a.ArduinoFound)
        Assert.Equal("", a.Port)
    End Sub
End Class
