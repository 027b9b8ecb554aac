''' <summary>
''' 002_Comparateur through the program's own forms and modules.
''' </summary>
Public Class ComparateurTests
    Inherits WorkFolder

    ''' <summary>
    ''' This is the program's single default settings instance. Every test resets it in the
    ''' constructor.
    ''' </summary>
    Private ReadOnly settings As Comparateur.My.MySettings = Comparateur.My.MySettings.Default

    Public Sub New()
        ' Reset drops the values left by the previous test. UserProfile "u" is the profile under
        ' which WriteUserConfig places the older user.config.
        settings.Reset()
        Environment.SetEnvironmentVariable("UserProfile", "u")
    End Sub

    Private Sub WriteUserConfig(technicien As String, disconAfter As String)
        WindowsFolder("u\AppData\Local\Solvilix")
        File.WriteAllText(WindowsFolder("u\AppData\Local\Solvilix\Comparateur.exe_x\1.0.0.0") & "/user.config",
            "<?xml version=""1.0"" encoding=""utf-8""?><configuration><userSettings><Comparateur.My.MySettings>" &
            "<setting name=""technicien"" serializeAs=""String""><value>" & technicien & "</value></setting>" &
            "<setting name=""disconAfter"" serializeAs=""String""><value>" & disconAfter & "</value></setting>" &
            "<setting name=""sendCopy"" serializeAs=""String""><value>True</value></setting>" &
            "</Comparateur.My.MySettings></userSettings></configuration>")
    End Sub

    <Fact>
    Public Sub RestoreSettingsCopiesTheOldVersionOnce()
        WriteUserConfig("Paul", "7")
        restore_settings()
        Assert.Equal("Paul", settings.technicien)
        Assert.Equal(7, settings.disconAfter)
        Assert.True(settings.sendCopy)
        Assert.NotEqual("", settings.settingsrestored)

        ' After the first call, settingsrestored is no longer empty, so this newer file is ignored
        ' and Paul and 7 stay.
        WriteUserConfig("Marc", "9")
        restore_settings()
        Assert.Equal("Paul", settings.technicien)
        Assert.Equal(7, settings.disconAfter)
    End Sub

    <Fact>
    Public Sub RestoreSettingsWithoutOldFileSavesDefaults()
        ' With no older file, the defaults stay: an empty technicien and disconAfter 5.
        restore_settings()
        Assert.Equal("", settings.technicien)
        Assert.Equal(5, settings.disconAfter)
        Assert.NotEqual("", settings.settingsrestored)
    End Sub

    <Fact>
    Public Sub SaveThenLoadParametersRoundTrips()
        ' Loaded first so that the arrays exist before they are written. Prix_acce(19) needs at
        ' least 20 entries.
        load_parameters()
        technicien = "Jean"
        Prix_dets(0).prix = 12.5
        Prix_acce(19).type = "Embout"
        Marques.Add("A")
        Marques.Add("B")
        BPliste(1).consigne = 3
        MOTliste(0).pression = 120
        save_parameters()

        ' Values are cleared here so the assertions can only pass if the values are read back.
        ' Loading twice also checks that Marques is not filled twice.
        technicien = ""
        Prix_dets(0).prix = 0
        Prix_acce(19).type = ""
        load_parameters()
        load_parameters()
        Assert.Equal("Jean", technicien)
        Assert.Equal(12.5, Prix_dets(0).prix)
        Assert.Equal("Détendeur non compensé", Prix_dets(0).type)
        Assert.Equal("Embout", Prix_acce(19).type)
        Assert.Equal(New String() {"A", "B"}, Marques.Cast(Of String)().ToArray())
        Assert.Equal(3.0, BPliste(1).consigne)
        Assert.Equal(-7.0, BPliste(1).pression)
        Assert.Equal(120.0, MOTliste(0).pression)

        ' "12.5 s" in TC_250 gives MOTliste(1) a pression of 12.5 and a consigne of 250.
        settings.TC_250 = "12.5 s"
        load_parameters()
        Assert.Equal(12.5, MOTliste(1).pression)
        Assert.Equal(250.0, MOTliste(1).consigne)

        ' A comma-decimal culture: the fractional pressure comes back whole.
        Dim culture = Thread.CurrentThread.CurrentCulture
        Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("fr-FR")
        Try
            MOTliste(0).pression = 2.5
            save_parameters()
            load_parameters()
            Assert.Equal(2.5, MOTliste(0).pression)
        Finally
            ' The culture is restored in Finally so the thread's later tests keep their own
            ' culture.
            Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

    ''' <summary>
    ''' Sets the bench's pressures, then calls the private handler through reflection, as if the
    ''' bench had sent the sample. The sample reaches F_MesDebit through Form1's debitReceived.
    ''' </summary>
    Private Shared Sub Sample(f As Form1, debit As Double, temperature As Double, MP As Double, BP As Double, time As Long, moteurIsOn As Boolean)
        f.Ardui.MP = MP
        f.Ardui.BP = BP
        GetType(Form1).GetMethod("Ardui_debitReceived", BindingFlags.NonPublic Or BindingFlags.Instance).
            Invoke(f, New Object() {debit, temperature, time, moteurIsOn})
    End Sub

    <Fact>
    Public Sub FlowMeasurementRunsBothStages()
        ' db1 = 1 gives stage 1 one second of samples: from 1000 to 2000 ms.
        settings.db1 = 1
        settings.db2 = 1.4                       ' stage 2 lasts 1 s, rounded
        Dim f As New Form1
        f.Show()
        f.Ardui.MP = 10
        f.MesDebit.PerformClick()
        Assert.True(f.fdebVisible)
        Dim fd = Application.OpenForms.OfType(Of F_MesDebit)().Single()

        Sample(f, 0, 20, 10, 0, 1000, False)     ' starts stage 1
        Sample(f, 120, 20, 9, 0, 1500, False)
        Sample(f, 80, 18, 8.5, 0, 2000, False)   ' 1 s: stage 1 ends
        ' The first sample only starts the stage. The mean of the others is (120 + 80) / 2 = 100,
        ' and the lowest MP is 8.5.
        Assert.Equal(100.0, fd.dmax1)
        Assert.Equal(8.5, fd.pmin1)
        Assert.Equal(2, fd.mesureNum)

        Sample(f, 0, 20, 10, 0, 2100, False)     ' starts stage 2, motor asked on
        Sample(f, 999, 20, 10, 0, 2600, False)   ' motor not running yet: not counted
        Sample(f, 60, 15, 9, -1, 3000, True)     ' motor runs: the time base restarts
        Sample(f, 50, 16, 7, -3, 3500, True)
        Sample(f, 70, 16, 8, -2, 4000, True)     ' 1 s with the motor: stage 2 ends
        ' The 999 sample, taken before the motor ran, is not counted. The mean is (60 + 50 + 70) /
        ' 3 = 60, with the lowest MP 7, the lowest temperature 15 and the lowest BP -3.
        Assert.Equal(60.0, fd.dmax2)
        Assert.Equal(7.0, fd.pmin2)
        Assert.Equal(15.0, fd.tempMin)
        Assert.Equal(-3.0, fd.inspiDebit)
        Assert.False(f.fdebVisible)
        Assert.False(fd.Visible)
        Assert.Contains("100 lt/min puis 60 lt/min", f.Resultat.Text)
        ' 10 - 8.5 = 1.5 and 10 - 7 = 3.0. Replace accepts a comma-decimal culture.
        Assert.Contains("1.5 b puis 3.0 b", f.Resultat.Text.Replace(",", "."))

        Sample(f, 500, 20, 1, 0, 5000, False)    ' the run is over: nothing changes
        Assert.Equal(60.0, fd.dmax2)
        f.Close()
    End Sub

    <Fact>
    Public Sub InactivityOpensReconnect()
        Dim f As New Form1
        f.Show()
        ' A 50 ms interval lets the tick fire within Pump(500).
        f.tim10.Interval = 50
        f.tim10.Enabled = True
        Pump(500)
        Dim r = Application.OpenForms.OfType(Of reconnect)().Single()
        Assert.Same(f, r.par)
        Assert.False(f.tim10.Enabled)

        ' No bench here: reopening the port shows its error, then measuring restarts all the same.
        Dim box = CloseNextMessageBox()
        r.Button1.PerformClick()
        Assert.True(box.Result)
        Assert.True(f.tim10.Enabled)
        Assert.True(r.IsDisposed)
        f.Close()
    End Sub

    <Fact>
    Public Sub CodeWarningOpensKeyEntry()
        Dim a As New attnCode
        a.Show()
        a.Button2.PerformClick()
        Assert.True(a.IsDisposed)
        Dim k = Application.OpenForms.OfType(Of SaisieClé)().Single()
        k.Close()

        a = New attnCode
        a.Show()
        a.Button1.PerformClick()
        Assert.True(a.IsDisposed)
        Assert.Empty(Application.OpenForms.OfType(Of SaisieClé)())
    End Sub

    <Fact>
    Public Sub ReportFilesSortByNumberHighestFirst()
        ' Ordered by the number in the name, so 10 comes before 9 even though "9" sorts after "1"
        ' as text.
        Dim files = {"rapport_9.xml", "rapport_10.xml", "rapport_2.xml"}.Select(Function(n) New FileInfo(n)).ToArray()
        Array.Sort(files, New DateComparer())
        Assert.Equal({"rapport_10.xml", "rapport_9.xml", "rapport_2.xml"}, files.Select(Function(i) i.Name).ToArray())
    End Sub
End Class
