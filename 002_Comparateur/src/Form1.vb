''' <summary>
''' The bench's main window: finds the bench, forwards its flow samples to F_MesDebit and opens
''' reconnect after disconAfter minutes without action.
''' </summary>
Public Class Form1
    ''' <summary>
    ''' Created in Form1_Load. Its debitReceived is handled by Ardui_debitReceived, and its MP and
    ''' BP pressures are read there for each sample.
    ''' </summary>
    Public WithEvents Ardui As ArduinoCom.M_Arduino
    ''' <summary>
    ''' Carries each bench sample with the bench's MP and BP pressures, read at the moment the
    ''' sample arrives.
    ''' </summary>
    Public Event debitReceived(debit As Double, temperature As Double, MP As Double, BP As Double, time As Long, moteurIsOn As Boolean)
    ''' <summary>
    ''' Created on the first MesDebit click and reused on later clicks. Its myp points back to this
    ''' form, which gives it a way to set fdebVisible.
    ''' </summary>
    Private fdeb As F_MesDebit
    Private _fdebVisible As Boolean

    ''' <summary>
    ''' F_MesDebit sets it False when the measurement ends; the results are shown then.
    ''' </summary>
    Public Property fdebVisible As Boolean
        Get
            Return _fdebVisible
        End Get
        Set(value As Boolean)
            _fdebVisible = value
            If Not value AndAlso fdeb IsNot Nothing Then
                ' Built from fdeb's results. For example, dmax1 100, dmax2 60, pmax 10, pmin1 8.5
                ' and pmin2 7 give "100 lt/min puis 60 lt/min" and "1.5 b puis 3.0 b". The decimal
                ' separator follows the current culture.
                Dim txt As String = "Débit moyen : " & Format(fdeb.dmax1, "###0") & " lt/min puis " & Format(fdeb.dmax2, "###0") & " lt/min avec respiration" & vbCrLf &
                    "Chute de pression : " & Format(fdeb.pmax - fdeb.pmin1, "#0.0") & " b puis " & Format(fdeb.pmax - fdeb.pmin2, "#0.0") & " b"
                ' When the setter runs on a thread other than the one that created Resultat,
                ' Invoke runs the update on Resultat's thread and waits for it to finish.
                If Resultat.InvokeRequired Then
                    Resultat.Invoke(Sub() Resultat.Text = txt)
                Else
                    Resultat.Text = txt
                End If
            End If
        End Set
    End Property

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' restore_settings runs before load_parameters, so the parameters are read from the
        ' restored settings.
        restore_settings()
        load_parameters()
        Ardui = New ArduinoCom.M_Arduino
        ' Without a bench, find returns False and leaves Port empty. Ardui is still kept, so
        ' MesDebit and the sample handler always have an object to use.
        If Ardui.find() Then
            Ardui.mesure_on()
            Etat.Text = "Banc trouvé sur le port " & Ardui.Port
        Else
            Etat.Text = "Banc non trouvé"
        End If
        ' disconAfter is in minutes: 5 gives 300000 ms. Zero or a negative value leaves the
        ' inactivity timer off.
        If disconAfter > 0 Then
            tim10.Interval = disconAfter * 60000
            tim10.Enabled = True
        End If
    End Sub

    Private Sub Ardui_debitReceived(debit As Double, temperature As Double, time As Long, moteurIsOn As Boolean) Handles Ardui.debitReceived
        RaiseEvent debitReceived(debit, temperature, Ardui.MP, Ardui.BP, time, moteurIsOn)
    End Sub

    Private Sub MesDebit_Click(sender As Object, e As EventArgs) Handles MesDebit.Click
        ' Stop then Start restarts the countdown from zero, but only when the timer is running, so
        ' a disabled timer stays off.
        If tim10.Enabled Then
            tim10.Stop()
            tim10.Start()
        End If
        If fdeb Is Nothing Then fdeb = New F_MesDebit With {.myp = Me}
        ' The starting pressure is taken before measuring; the pressure drops shown at the end are
        ' pmax minus pmin1 and pmin2.
        fdeb.pmax = Ardui.MP
        ' Set to True before the run, so that the False written when the measurement ends is what
        ' shows the results.
        fdebVisible = True
        fdeb.Show()
        fdeb.init()
        ' Samples are requested only after init, so the stage state is reset before the first
        ' sample comes in.
        Ardui.mesure_debit_on()
    End Sub

    Private Sub tim10_Tick(sender As Object, e As EventArgs) Handles tim10.Tick
        ' Disabled first so the timer fires once. The reconnect window turns it back on.
        tim10.Enabled = False
        Dim f As New reconnect With {.par = Me}
        f.Show()
    End Sub
End Class
