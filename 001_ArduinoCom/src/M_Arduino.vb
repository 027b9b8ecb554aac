' Talks to a serial-attached controller over a line-based text protocol. Outgoing commands are
' framed by SerialWrite as "#" & code & "!". Incoming lines are checked for a device prefix,
' filtered by valide and dispatched on their 3-letter code in Serial_DataReceived, which fills the
' parameter tables and raises events. find and findOne probe ports at 115200 baud by sending WHO
' and polling ArduinoFound, which the receive handler sets from another thread. Tracing, and a
' debug window created in find, are switched on when their marker files exist.
Imports System.ComponentModel
Imports System.IO.Ports

Public Class M_Arduino
    ''' <summary>
    ''' Decimal and group separators of the current culture; incoming numbers use ".", which is
    ''' swapped for separateur1 before the implicit culture-aware conversion, e.g. "3.5" becomes
    ''' "3,5" under a comma-decimal culture.
    ''' </summary>
    Dim separateur1 As Char = Convert.ToChar(System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
    Dim separateur2 As Char = Convert.ToChar(System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberGroupSeparator)
    Dim nm As Integer = 0
    ''' <summary>
    ''' Dir returns an empty string for a missing file, so each flag is true only when its marker
    ''' file exists; both are read once, when the instance is built.
    ''' </summary>
    Dim doDebug As Boolean = Not (Dir("c:\durili\debug.txt") = "")
    Dim doTrace As Boolean = Not (Dir("c:\durili\trace.txt") = "")
    Dim lastElapsed As Double = -1
    Public dbgFrm As debugForm
    Const version As String = "4"
    Public debitOn As Boolean = False

    Public Property moteurIsOnProperty As Boolean = False
    Public Property allowMesure As Boolean = False
    Public Property temp As Double
    Public Property debit As Double
    Public Property debitLtMin As Double
    Public Property temperature As Double
    Dim millis As Integer

    Dim _port As String = ""
    Dim _BP As Double
    Dim _MP As Double
    Dim _MP2 As Double
    Dim _MPInt1 As Integer
    Dim _MPInt2 As Integer
    Dim _FC As Boolean
    Public ArduinoFound As Boolean
    Public ArduinoVersion As String
    Public legalVersion As String = "4"
    Dim waiting As Boolean
    ''' <summary>
    ''' VB array bounds are upper indexes: _bpt holds 0-8, _mpt and _mpt2 hold 0-10, _dbr holds 0-7
    ''' and _mot holds 0-2. A received index outside these throws, and the Try around each store
    ''' swallows the error.
    ''' </summary>
    Private _bpt(8) As Double
    Private _mpt(10) As Double
    Private _dbr(7) As Integer
    Private _mpt2(10) As Double
    Private _mot(2) As Long
    ''' <summary>
    ''' WithEvents lets Serial_DataReceived handle DataReceived, which SerialPort raises on a
    ''' secondary thread, so every event raised from the handler reaches subscribers off the UI
    ''' thread.
    ''' </summary>
    WithEvents Serial As New SerialPort
    Property isMilitaire As Boolean = False
    Property militairePerc As Double
    Public BPVT() As Long = {-7, -6, -4, -2, 0, 2, 4, 6, 7}
    Public MPVT() As Long = {0, 7, 8, 9, 10, 11}

    Public Event BpSet(num As Long, value As Long)
    Public Event MpSet(num As Long, value As Long)
    Public Event MpSet2(num As Long, value As Long)
    Public Event DbSet(num As Long, value As Long)
    Public Event MotSet(num As Long, value As Long)
    Public Event ConsigneMotChanged(num As Long)

    Public Event BpReceived()
    Public Event MpReceived()
    Public Event Mp2Received()
    Public Event MotReceived()
    Public Event RegDebitReceived()
    Public Event decalTempReceived(decal As Integer)

    Public Event CapFinOn()
    Public Event CapFinOff()

    Public Event moteur_is_on()
    Public Event moteur_is_off()
    Public Event mesure_is_on()
    Public Event mesure_is_off()

    Public Event mesureReceived(millis As Integer, MP As Double, MP2 As Double, BP As Double, FC As Boolean)
    Public Event debitReceived(debit As Double, temperature As Double, time As Long, moteurIsOn As Boolean)
    Public Event rawDebit(vdeb As Integer, vtemp As Integer)
    Dim Cap_Fin As Boolean

    ReadOnly Property Port As String
        Get
            Return _port
        End Get
    End Property

    ''' <summary>
    ''' Returns the backing array itself, so callers see later updates from the receive handler, and
    ''' any write goes straight into the table.
    ''' </summary>
    ReadOnly Property BPT As Array
        Get
            Return _bpt
        End Get
    End Property

    ReadOnly Property MPT2 As Array
        Get
            Return _mpt2
        End Get
    End Property

    ReadOnly Property MPT As Array
        Get
            Return _mpt
        End Get
    End Property

    ReadOnly Property DBR As Array
        Get
            Return _dbr
        End Get
    End Property

    ReadOnly Property MOT As Array
        Get
            Return _mot
        End Get
    End Property

    Property BP As Double
        Get
            Return _BP
        End Get
        Set(value As Double)
            _BP = value
        End Set
    End Property

    Property MP As Double
        Get
            Return _MP
        End Get
        Set(value As Double)
            _MP = value
        End Set
    End Property

    Property MP2 As Double
        Get
            Return _MP2
        End Get
        Set(value As Double)
            _MP2 = value
        End Set
    End Property

    Property FC As Boolean
        Get
            Return _FC
        End Get
        Set(value As Boolean)
            _FC = value
        End Set
    End Property

    ''' <summary>
    ''' Reopens the port recorded by the last successful findOne; any failure, including an empty
    ''' _port before a port was ever found, is shown in a message box.
    ''' </summary>
    Sub reconnect()
        Try
            Serial.PortName = _port
            Serial.Open()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Probes one port: clears ArduinoFound, opens the port, sends WHO and waits for the receive
    ''' handler to set it again.
    ''' </summary>
    Function findOne(port As String) As Boolean
        ' Counts 100 ms polls; 20 polls plus the 1 s pause after Open means a silent port costs
        ' about 3 s before the next one is tried.
        Dim i As Integer = 0
        Try
            ' PortName can only be changed while the port is closed, so any earlier connection is
            ' closed first.
            Serial.Close()
        Catch ex As Exception
        End Try
        Try
            Serial.PortName = port
            If doTrace Then log("try open " & port)
            ' Cleared before the port opens, so only a reply to this probe can set it again.
            ArduinoFound = False
            Serial.Open()
            Threading.Thread.Sleep(1000)
            SerialWrite("WHO")
            Do While Not ArduinoFound And i < 20
                Threading.Thread.Sleep(100)
                i += 1
            Loop
            If ArduinoFound Then
                ' _port is updated only on success, so a failed probe leaves the previously found
                ' port in place.
                _port = port
                If doTrace Then log("found " & port)
                Return True
            End If
        Catch ex As Exception
            If doTrace Then log("try open error " & ex.Message)
        End Try

        Return False


    End Function


    ''' <summary>
    ''' Tries oldPort first, then every port name the system reports, and stops at the first one
    ''' that answers WHO.
    ''' </summary>
    Function find(Optional oldPort As String = "") As Boolean
        If doDebug Then
            dbgFrm = New debugForm
            dbgFrm.Show()
            dbgFrm.Refresh()
        End If
        Serial.BaudRate = 115200

        If oldPort <> "" Then
            ' OFM is sent on whatever port is still open before it is closed; if none is open,
            ' SerialWrite drops the command silently.
            mesure_off()
            Serial.Close()
            If findOne(oldPort) Then Return True


        End If
        Dim s As String
        For Each s In IO.Ports.SerialPort.GetPortNames()
            If findOne(s) Then Return True

        Next s
        ' Returns True when an earlier call recorded a port, even though this scan found none;
        ' reconnect can then reopen that port.
        If _port <> "" Then Return True


        Return False


    End Function

    Sub mesure_off()
        SerialWrite("OFM")
    End Sub
    Sub mesure_debit_on()
        ' debitOn changes only when a DBON or DBOF line arrives, so repeated calls made before
        ' that reply each send MDB.
        If debitOn = False Then
            SerialWrite("MDB")
        End If

    End Sub
    Sub mesure_debit_off()
        SerialWrite("MDO")
    End Sub
    Sub mesure_on()
        SerialWrite("ONM")
    End Sub
    Sub close()
        ' END has to go out before Close, because SerialWrite needs an open port.
        SerialWrite("END")
        Serial.Close()
    End Sub

    Sub SetMot(OnOff As Boolean)
        If OnOff Then
            SerialWrite("4MN")
        Else
            SerialWrite("4MF")
        End If
    End Sub
    Sub SetMotMin()
        SerialWrite("MO0")
    End Sub
    Sub SetMotMax()
        SerialWrite("MO1")
    End Sub
    ''' <summary>
    ''' The number is appended as text, e.g. SetMotVit(250) sends "#FMO250!".
    ''' </summary>
    Sub SetMotVit(TempsCycle As Long)
        SerialWrite("FMO" & TempsCycle)
    End Sub
    Sub StoreMotCons(num As Long)
        SerialWrite("SMO" & num)
    End Sub

    Sub get_params()
        SerialWrite("PRM")
    End Sub

    Private Sub Serial_DataReceived(sender As Object, e As SerialDataReceivedEventArgs) Handles Serial.DataReceived

        Dim inputString As String = ""

        Try

            Do Until Serial.BytesToRead = 0
                Try
                    ' ReadLine blocks until a full line arrives; the loop keeps reading as long as
                    ' bytes are still buffered.
                    inputString = Serial.ReadLine()
                    If doDebug Then dbgFrm.addBuff(inputString)
                    If doTrace Then log(">" & inputString)
                    ' Either the 7-character device prefix or the WHO reply form is accepted. The
                    ' first recognised line sets ArduinoFound, which unblocks findOne's polling
                    ' loop.
                    If Mid(inputString, 1, 7) = "DURILI-" Or inputString.StartsWith("#WHO!DURILI-VER4.0") Then
                        If Not (ArduinoFound) Then
                            If inputString.StartsWith("DURILI-V") Then
                                ArduinoFound = True
                                ' Takes everything from the 11th character on as the version; the
                                ' WHO-reply form instead gets the number 4, stored as the string
                                ' "4".
                                ArduinoVersion = Mid(inputString, 11).Trim
                            ElseIf inputString.StartsWith("#WHO!DURILI-VER4.0") Then
                                ArduinoFound = True
                                ArduinoVersion = 4
                            End If
                        End If
                        ' Cuts the 7-character prefix off, so the 3-letter command code starts the
                        ' string that Select Case looks at.
                        inputString = Mid(inputString, 8, 999)
                    Else
                        Exit Sub
                    End If
                    ' valide strips characters such as spaces, carriage returns and lowercase
                    ' letters before the code is matched.
                    inputString = valide(inputString)


                Catch ex As Exception
                    ' A read or parse error leaves an empty string, which matches no Case, so that
                    ' line is ignored.
                    inputString = ""
                End Try
                Select Case Mid(inputString, 1, 3)
                    Case "CMO"
                        Try
                            ' Fields are separated by "|"; s(1) is converted implicitly to the
                            ' Long parameter of the event.
                            Dim s() As String = Split(inputString, "|")
                            RaiseEvent ConsigneMotChanged(s(1))
                        Catch ex As Exception

                        End Try


                    Case "DSB"
                        Try
                            Dim s() As String = Split(inputString, "|")
                            ' s(1) is the table index and s(2) is the value; the same pair is
                            ' passed on through BpSet.
                            _bpt(s(1)) = s(2)
                            RaiseEvent BpSet(s(1), s(2))
                        Catch ex As Exception

                        End Try

                    Case "DSD"
                        Try
                            If Mid(inputString, 1, 4) = "DSDB" Then
                                Dim s() As String = Split(inputString, "|")
                                _dbr(s(1)) = s(2)
                                RaiseEvent DbSet(s(1), s(2))
                            End If
                            ' The DSDT form carries its offset in the fourth field, s(3), not in
                            ' s(2).
                            If Mid(inputString, 1, 4) = "DSDT" Then
                                Dim s() As String = Split(inputString, "|")
                                RaiseEvent decalTempReceived(s(3))
                            End If
                        Catch ex As Exception

                        End Try


                    Case "DSM"
                        ' DSMP2 must be tested before DSMP, because "DSMP" is also the start of
                        ' "DSMP2" and would otherwise catch it.
                        If Mid(inputString, 1, 5) = "DSMP2" Then
                            Try
                                Dim s() As String = Split(inputString, "|")
                                _mpt2(s(1)) = s(2)
                                RaiseEvent MpSet2(s(1), s(2))
                            Catch ex As Exception

                            End Try
                        ElseIf Mid(inputString, 1, 4) = "DSMP" Then
                            Try
                                Dim s() As String = Split(inputString, "|")
                                _mpt(s(1)) = s(2)
                                RaiseEvent MpSet(s(1), s(2))
                            Catch ex As Exception

                            End Try
                        ElseIf Mid(inputString, 1, 4) = "DSMO" Then
                            Try
                                Dim s() As String = Split(inputString, "|")
                                _mot(s(1)) = s(2)
                                RaiseEvent MotSet(s(1), s(2))
                            Catch ex As Exception

                            End Try
                        End If


                    ' s(1) picks the table, s(2) the index and s(3) the value. The completion
                    ' event fires only when the index equal to that table's last expected entry
                    ' arrives: 8 for BP, 5 for MP and MP2, 7 for DB, 1 for MO. It does not check
                    ' whether the earlier entries arrived.
                    Case "PRM"
                        Dim s() As String = Split(inputString, "|")
                        If s(1) = "BP" Then
                            Try
                                _bpt(s(2)) = s(3)
                                If s(2) = 8 Then RaiseEvent BpReceived()
                            Catch ex As Exception

                            End Try
                        ElseIf s(1) = "MP" Then
                            Try
                                _mpt(s(2)) = s(3)
                                If s(2) = 5 Then RaiseEvent MpReceived()
                            Catch ex As Exception

                            End Try
                        ElseIf s(1) = "MP2" Then
                            Try
                                _mpt2(s(2)) = s(3)
                                If s(2) = 5 Then RaiseEvent Mp2Received()
                            Catch ex As Exception

                            End Try
                        ElseIf s(1) = "DB" Then
                            Try
                                _dbr(s(2)) = s(3)
                                If s(2) = 7 Then RaiseEvent RegDebitReceived()
                            Catch ex As Exception

                            End Try
                        ElseIf s(1) = "MO" Then
                            Try
                                _mot(s(2)) = s(3)

                                If s(2) = 1 Then RaiseEvent MotReceived()

                            Catch ex As Exception

                            End Try
                        End If


                    Case "MES"
                        If doTrace Then log("mesure reçue")
                        Try
                            ' Field layout: s(3) is BP, s(4) is MP and s(5) is the switch flag. On
                            ' the MILITAIRE variant s(6) is MP2 and s(7) is millis; otherwise s(6)
                            ' is millis.
                            Dim s() As String = Split(inputString, "|")
                            If doTrace Then log("split OK : " & s.Length.ToString)
                            BP = stringToDbl(s(3))
                            MP = stringToDbl(s(4))
                            Try
                                ' Any value other than "0" sets the flag; conversion problems are
                                ' logged even when tracing is off.
                                If s(5) = "0" Then
                                    _FC = False
                                Else
                                    _FC = True
                                End If
                            Catch ex As Exception
                                log(ex.Message)
                            End Try


                            If doTrace Then log("OK 5")
                            If doTrace Then log("BP:" & BP.ToString & " MP:" & MP.ToString)


                            ' CapFinOff or CapFinOn fires only when s(5) differs from the flag
                            ' stored from the previous MES line, so repeated identical readings
                            ' raise nothing.
                            If Cap_Fin <> s(5) Then
                                If s(5) = 1 Then
                                    RaiseEvent CapFinOff()
                                ElseIf s(5) = 0 Then
                                    RaiseEvent CapFinOn()
                                End If
                            End If
                            Cap_Fin = s(5)
                            If isMilitaire Then

                                _MP2 = stringToDbl(s(6))
                                If _MP <> 0 Then
                                    ' Relative gap between MP and MP2 in percent, e.g. MP=10 and
                                    ' MP2=9.5 give |0.5/10*100| = 5. When MP is 0 the result is
                                    ' set to 0 instead of dividing.
                                    militairePerc = Math.Abs((_MP - _MP2) / _MP * 100)
                                Else
                                    militairePerc = 0
                                End If
                                millis = s(7)
                            Else
                                millis = s(6)
                            End If


                        Catch ex As Exception
                            If doTrace Then log("Erreur dans la mesure !")
                        End Try

                        ' allowMesure only gates delivery: BP, MP, MP2 and FC keep updating while
                        ' it is false.
                        If allowMesure Then RaiseEvent mesureReceived(millis, _MP, _MP2, _BP, _FC)

                    Case "DEB"
                        Try
                            Dim s() As String = Split(inputString, "|")
                            ' "." becomes the culture's decimal separator and the string then goes
                            ' through an implicit conversion that uses the current culture.
                            temp = Replace(s(1), ".", separateur1)
                            debit = Replace(s(2), ".", separateur1)
                            debitLtMin = Replace(s(3), ".", separateur1)
                            temperature = Replace(s(4), ".", separateur1)
                            ' s(9) is the motor flag. rawDebit receives s(6) and s(7) converted to
                            ' Integer, and debitReceived sends the millis stored by the most
                            ' recent MES line.
                            If s(9) = "1" Then
                                moteurIsOnProperty = True
                            Else
                                moteurIsOnProperty = False
                            End If
                            RaiseEvent rawDebit(s(6).Replace(".", separateur1), s(7).Replace(".", separateur1))
                            RaiseEvent debitReceived(debitLtMin, temperature, millis, moteurIsOnProperty)
                        Catch ex As Exception
                            MsgBox("ERREUR : " & ex.Message & vbCrLf & inputString)
                        End Try

                    Case "WAI"
                        waiting = True
                        ' Each WAI line is answered straight away with GOO.
                        SerialWrite("GOO")

                    Case "VER"
                        ' Once set, isMilitaire stays true for this instance and switches MES
                        ' parsing to the extra MP2 field.
                        If inputString.Contains("MILITAIRE") Then
                            isMilitaire = True
                        End If

                    Case "DBO"
                        If inputString = "DBON" Then
                            ' debitOn follows these replies, and mesure_debit_on checks it before
                            ' sending MDB.
                            debitOn = True
                        ElseIf inputString = "DBOF" Then
                            debitOn = False
                        End If

                    Case "MOO"
                        If inputString = "MOON" Then
                            ' The event is raised before moteurIsOnProperty is updated, so a
                            ' handler that reads the property during the event still sees the
                            ' previous state.
                            RaiseEvent moteur_is_on()
                            moteurIsOnProperty = True
                        ElseIf inputString = "MOOF" Then
                            RaiseEvent moteur_is_off()
                            moteurIsOnProperty = False
                        End If

                    Case "MEO"
                        If inputString = "MEON" Then
                            RaiseEvent mesure_is_on()
                        ElseIf inputString = "MEOF" Then
                            RaiseEvent mesure_is_off()

                        End If


                End Select

            Loop
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' The first Return hands the converted string to the Double return type, which is converted
    ''' under the current culture, e.g. "12.5" becomes "12,5" and then 12.5. If that throws, the
    ''' second try swaps separateur1 for separateur2 and uses CDbl. If both fail, the preset -99 is
    ''' the result.
    ''' </summary>
    Private Function stringToDbl(input As String) As Double
        stringToDbl = -99
        Try
            Return (Replace(input, ".", separateur1))
        Catch ex As Exception
            Try
                input = Replace(input, separateur1, separateur2)
                Return (CDbl(input))
            Catch ex2 As Exception
                log("Can't convert " & input)
            End Try


        End Try
    End Function
    ''' <summary>
    ''' Shared so it can be called without an instance; the file is opened for append and closed on
    ''' every call through Using.
    ''' </summary>
    Public Shared Sub log(text As String)
        Using w As System.IO.StreamWriter = System.IO.File.AppendText("c:\durili\log.txt")
            log(text, w)
        End Using
    End Sub

    Public Shared Sub log(logMessage As String, w As System.IO.TextWriter)

        ' Each entry is written as long time, long date, then the message.
        w.WriteLine("{0} {1} - {2}", DateTime.Now.ToLongTimeString(), DateTime.Now.ToLongDateString(), logMessage)

    End Sub

    Sub SerialWrite(inp As String)
        Try
            ' Errors such as a closed port are swallowed, so a command sent while the port is
            ' closed is silently dropped.
            Serial.Write("#" & inp & "!")
            If doTrace Then log(">" & inp)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Keeps characters from "0" to "Z" in ordinal order, which covers digits, uppercase letters
    ''' and a few symbols between them, plus "|", "-" and "."; Mid is 1-based, hence the loop from
    ''' 1.
    ''' </summary>
    Private Function valide(inp As String) As String
        Dim c As Char
        Dim res As String = ""
        For i As Long = 1 To Len(inp)
            c = Mid(inp, i, 1)
            If c >= "0" And c <= "Z" Or c = "|" Or c = "-" Or c = "." Then res &= c
        Next
        Return res
    End Function

    ''' <summary>
    ''' e.g. setMP(3) sends "#SMP3!".
    ''' </summary>
    Public Sub setMP(i As Long)
        SerialWrite("SMP" & i)
    End Sub

    ''' <summary>
    ''' The step count is appended as text, e.g. SetMotPlus(5) sends "#MPL5!".
    ''' </summary>
    Public Sub SetMotPlus(pas As Long)
        SerialWrite("MPL" & pas)
    End Sub

    Public Sub SetMotMoins(pas As Long)
        SerialWrite("MMO" & pas)
    End Sub

    Public Sub setBP(i As Long)
        SerialWrite("SBP" & i)
    End Sub

    ''' <summary>
    ''' Same framing as setMP and setBP, with the prefix SDB.
    ''' </summary>
    Public Sub setDB(i As Long)
        SerialWrite("SDB" & i)
    End Sub
End Class
