''' <summary>
''' Runs a two-phase flow measurement that is driven by the debitReceived samples raised by the
''' owning Form1. init arms the form. For each phase, the first sample only starts timing, and every
''' later sample updates the minimum pressure, the maximum flow and a time-integrated flow total.
''' When the elapsed time reaches db1 seconds (phase 1) or db2 seconds (phase 2), the time-weighted
''' mean flow is stored in dmax1 or dmax2. Phase 2 switches the motor on through Ardui.SetMot and
''' restarts its clock when the motor first reports on. At the end of phase 2 it switches the motor
''' off, disarms itself and hides the form.
''' </summary>
Public Class F_MesDebit
    Public WithEvents myp As Form1
    Public Property pmax As Double
    Public Property pmin As Double
    Public Property dmax As Double
    Public Property dmax1 As Double
    Public Property dmax2 As Double
    Public Property tempMin As Double
    Public Property pmin1 As Double
    Public Property pmin2 As Double
    Public Property inspiDebit As Double
    Const tempsCycle = 700 'tps pour effectuer un aller-retour
    Const multi = 50 'Combien de fois le moteur va faire le tps de cycle
    ''' <summary>
    ''' Running sum of flow multiplied by milliseconds. Dividing it by the elapsed milliseconds
    ''' gives the mean flow.
    ''' </summary>
    Private totalTpsDebit As Double
    ''' <summary>
    ''' A value of -1 means the next sample opens a phase instead of being measured.
    ''' </summary>
    Public firstMillis As Long = -1 'temps du début de la mesure
    Public lastMillis As Long = -1
    Public Property mesureNum As Integer = 1 'Numéro de la mesure (1= sans moteur enclenché, 2=avec moteur enclenché)
    ''' <summary>
    ''' Blocks a second init while a run is in progress, and makes debitReceived ignore samples
    ''' until init has run. It is cleared only when phase 2 finishes.
    ''' </summary>
    Private active As Boolean = False
    Public loaded As Boolean = False
    Public resetMes2Done As Boolean = False
    Public motWasOn As Boolean = False


    Public Sub F_MesDebit_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Location = New Point(Form1.Location.X + 100, Form1.Location.Y + 100)
    End Sub
    Public Sub init()
        Try
            If active Then Exit Sub
            active = True
            chTxt(etape, "Mesure du débit moyen")
            mesureNum = 1
            firstMillis = -1
            System.Threading.Thread.Sleep(100)
            Label1.Text = "Pression sans débit au premier étage " & Format(pmax, "#0.0") + " b"
            pmin = pmax
            Label2.Text = "Chute de pression : " + Format((pmax - pmin), "#0.0") + " b"
            dmax = 0
            Label3.Text = "Débit max " & Format(dmax, "###0") & " lt/min"
            Label4.Text = "Débit instantané " & Format(dmax, "###0") & " lt/min"
            Label5.Text = "Température de l'air au 2° étage " & Format(myp.Ardui.temp, "###0") & "°"
            Me.Location = New Point(myp.Location.X + 200, myp.Location.Y + 200)
            ProgressBar1.Minimum = 0

            loaded = True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Samples can arrive off the UI thread, so this re-invokes itself on the form's thread. It
    ''' hides the form rather than closing it, so the same instance can be armed again by init.
    ''' </summary>
    Public Sub doClose()
        If Me.InvokeRequired Then
            Me.Invoke(New closeMe(AddressOf doClose))
        Else
            Me.Hide()
        End If
    End Sub
    Public Sub doRefresh()
        If Me.InvokeRequired Then
            Me.Invoke(New closeMe(AddressOf doRefresh))
        Else
            Me.Refresh()
        End If
    End Sub
    Private Sub chPro(ByVal TB As ProgressBar, ByVal value As Integer)
        If TB.InvokeRequired Then
            Dim d As New changeProgress(AddressOf chPro)
            TB.Invoke(d, New Object() {TB, value})
        Else
            TB.Value = value
        End If
    End Sub
    Private Sub chProMax(ByVal TB As ProgressBar, ByVal value As Integer)
        If TB.InvokeRequired Then
            Dim d As New changeProgress(AddressOf chProMax)
            TB.Invoke(d, New Object() {TB, value})
        Else
            TB.Maximum = value
        End If
    End Sub

    Private Sub chTxt(ByVal TB As Label, ByVal txt As String)
        If TB.InvokeRequired Then
            Dim d As New changeText(AddressOf chTxt)
            TB.Invoke(d, New Object() {TB, txt})
        Else
            TB.Text = txt
        End If
    End Sub

    Private Sub mesure1Start()

        tempMin = 100
        dmax = 0
        pmin = pmax
        chTxt(etape, "Mesure du débit moyen")

        ' db1 is in seconds, so the bar maximum is in milliseconds to match the elapsed-time
        ' values fed by mesure1Do.
        chProMax(ProgressBar1, 1000 * My.Settings.db1)
        totalTpsDebit = 0
    End Sub

    Private Sub mesure2Start()
        chTxt(etape, "Mesure du débit avec respiration")
        myp.Ardui.SetMot(True)
        dmax = 0
        pmin = pmax
        inspiDebit = 0
        chTxt(Label4, "Inspiration max en débit continu : " & Format(inspiDebit, "#0.0") & " mb")
        chProMax(ProgressBar1, 1000 * CInt(My.Settings.db2))
        chPro(ProgressBar1, 0)
        totalTpsDebit = 0
        resetMes2Done = False
    End Sub
    Private Sub mesure1Do(debit As Double, temperature As Double, MP As Double, BP As Double, time As Long)
        Application.DoEvents()

        chTxt(Label4, "Débit instantané " & Format(debit, "###0") & " lt/min")
        chTxt(Label5, "Température de l'air au 2° étage " & Format(temperature, "###0") & "°")
        ' Flows of 100 or less never count toward the maximum.
        If debit > dmax And debit > 100 Then
            dmax = debit
        End If
        chTxt(Label3, "Débit max " & Format(dmax, "###0") & " lt/min")


        If tempMin > temperature Then tempMin = temperature
        If MP < pmin Then pmin = MP
        chTxt(Label2, "Chute de pression : " + Format((pmax - pmin), "#0.0") + " b")

        ' Elapsed time is scaled by 1.2, so the bar fills before the phase ends. With db1 = 10,
        ' the maximum is 10000, and at 8334 ms tps is 10001, so the bar is held at full.
        Dim tps As Integer = CInt((time - firstMillis) * 1.2)
        If tps > 1000 * My.Settings.db1 Then
            chPro(ProgressBar1, ProgressBar1.Maximum)
        Else
            chPro(ProgressBar1, tps)

        End If

    End Sub
    Private Sub mesure2Do(debit As Double, temperature As Double, MP As Double, BP As Double, time As Long)
        Application.DoEvents()
        If debit > dmax And debit > 100 Then
            dmax = debit
        End If
        chTxt(Label3, "Débit max " & Format(dmax, "###0") & " lt/min")
        If tempMin > temperature Then tempMin = temperature
        If MP < pmin Then pmin = MP
        chTxt(Label2, "Chute de pression : " + Format((pmax - pmin), "#0.0") + " b")
        ' inspiDebit starts at 0 and only ever moves lower, so it keeps the most negative BP seen.
        If BP < inspiDebit Then inspiDebit = BP
        chTxt(Label4, "Inspiration max en débit continu : " & Format(inspiDebit, "#0.0") & " mb")
        chTxt(Label5, "Température de l'air au 2° étage " & Format(temperature, "###0") & "°")


        Dim tps As Integer = CInt((time - firstMillis) * 1.2)
        If tps > 1000 * CInt(My.Settings.db2) Then
            chPro(ProgressBar1, ProgressBar1.Maximum)
        Else
            chPro(ProgressBar1, tps)

        End If
    End Sub

    Private Sub mesure1End()
        pmin1 = pmin
        ' Resetting firstMillis makes the next sample call mesure2Start.
        mesureNum = 2
        firstMillis = -1

    End Sub

    Private Sub mesure2End()
        pmin2 = pmin
        myp.Ardui.SetMot(False)
        mesureNum = 1
        firstMillis = -1

    End Sub

    Private Delegate Sub changeProgress(ByVal TB As ProgressBar, ByVal value As Integer)
    Private Delegate Sub changeText(ByVal TB As Label, ByVal txt As String)
    Private Delegate Sub closeMe()
    Private Sub myp_debitReceived(debit As Double, temperature As Double, MP As Double, BP As Double, time As Long, moteurIsOn As Boolean) Handles myp.debitReceived
        If Not active Then Exit Sub
        doRefresh()

        ' The opening sample of a phase only resets the timing. Its flow is not added to the
        ' total.
        If firstMillis = -1 Then
            If mesureNum = 1 Then
                mesure1Start()
            Else
                motWasOn = False
                mesure2Start()
            End If
            firstMillis = time
            totalTpsDebit = 0
            lastMillis = time
            chPro(ProgressBar1, 0)
        Else
            If mesureNum = 1 Then
                mesure1Do(debit, temperature, MP, BP, time)

            Else
                ' On the first sample that reports the motor on, the phase-2 clock and total
                ' restart. Phase 2 is therefore timed from motor start, and earlier samples are
                ' dropped from the average.
                If Not motWasOn And moteurIsOn Then
                    motWasOn = True

                    firstMillis = time

                    totalTpsDebit = 0
                    lastMillis = time
                End If

                mesure2Do(debit, temperature, MP, BP, time)


            End If


            ' Rectangle rule: each sample's flow is multiplied by the interval since the previous
            ' sample. For example, a flow of 120 over 50 ms adds 6000.
            totalTpsDebit += debit * (time - lastMillis)
            chTxt(Label6, totalTpsDebit)


            lastMillis = time

            ' Settings are in seconds and sample times are in milliseconds, hence the factor of
            ' 1000.
            If (time - firstMillis >= 1000 * My.Settings.db1 And mesureNum = 1) Or (time - firstMillis >= 1000 * CInt(My.Settings.db2) And mesureNum = 2) Then
                If mesureNum = 1 Then
                    ' Mean flow is the integrated total divided by the elapsed time. For example,
                    ' 600000 over 5000 ms gives 120. The value is written through the property's
                    ' backing field.
                    _dmax1 = totalTpsDebit / (time - firstMillis)
                    mesure1End()
                Else
                    _dmax2 = totalTpsDebit / (time - firstMillis)
                    mesure2End()
                    ' Clearing active makes later samples ignored until init is called again.
                    active = False
                    myp.fdebVisible = False
                    Me.doClose()
                End If
            End If
        End If
    End Sub

    Private Sub F_MesDebit_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Every showing starts from phase 1, regardless of where a previous run stopped.
        mesureNum = 1
    End Sub

    Private Sub F_MesDebit_Closed(sender As Object, e As EventArgs) Handles Me.Closed

    End Sub

End Class
