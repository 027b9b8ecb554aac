' Keeps the application's shared settings and its price and set-point tables in module-level
' fields, so any code can read or edit them directly. load_parameters copies the values from
' My.Settings into these fields, fills in fixed pressures and default equipment labels, and
' replaces the brand list. save_parameters copies the editable values back and persists them with
' My.Settings.Save. Until load_parameters has run, the tables hold default structure values:
' Nothing for labels and 0 for numbers. The brand list is stored in settings as one string with
' "|" between brands.
Option Compare Text

Module Data

    Public technicien As String
    Public email, smtp, smtpUser, smtpPwd, nommag, telmag, last_sent As String
    Public printPrices, sendCopy, mesDebit As Boolean
    Public smtpPort, disconAfter As Integer

    ''' <summary>
    ''' Overwrites every field and table slot it touches with the stored values, so unsaved edits
    ''' are lost. Marques is cleared first, so a second call does not add each brand again.
    ''' </summary>
    Public Sub load_parameters()
        technicien = My.Settings.technicien
        printPrices = My.Settings.printPrix
        mesDebit = My.Settings.mesDebit
        disconAfter = My.Settings.disconAfter
        email = My.Settings.email
        smtp = My.Settings.smtp
        smtpPort = My.Settings.smtpPort
        smtpUser = My.Settings.smtpUser
        smtpPwd = My.Settings.smtpPwd
        sendCopy = My.Settings.sendCopy
        nommag = My.Settings.nommag
        telmag = My.Settings.telmag
        last_sent = My.Settings.lastsent
        Marques.Clear()
        ' An empty setting is skipped because Split of "" returns one empty element, which would
        ' add a blank brand. A brand containing "|" would come back as two brands.
        If My.Settings.marques <> "" Then
            Dim values As String() = Split(My.Settings.marques, "|")
            For Each value As String In values
                Marques.Add(value)
            Next
        End If

        ' When its stored label is empty, each Prix_dets slot falls back to a French default
        ' label, but its price is read either way. Slots 0..5 map to det1..det6 and to the price
        ' settings pxdnc, pxdc, pxdcr, pxdncn, pxdcn and pxdcrn, in that order.
        If My.Settings.det1 <> "" Then
            Prix_dets(0).type = My.Settings.det1
        Else
            Prix_dets(0).type = "Détendeur non compensé"
        End If
        Prix_dets(0).prix = My.Settings.pxdnc

        If My.Settings.det2 <> "" Then
            Prix_dets(1).type = My.Settings.det2
        Else
            Prix_dets(1).type = "Détendeur compensé"
        End If
        Prix_dets(1).prix = My.Settings.pxdc

        If My.Settings.det3 <> "" Then
            Prix_dets(2).type = My.Settings.det3
        Else
            Prix_dets(2).type = "Détendeur compensé réglable"
        End If
        Prix_dets(2).prix = My.Settings.pxdcr

        If My.Settings.det4 <> "" Then
            Prix_dets(3).type = My.Settings.det4
        Else
            Prix_dets(3).type = "Détendeur non compensé nitrox"
        End If
        Prix_dets(3).prix = My.Settings.pxdncn

        If My.Settings.det5 <> "" Then
            Prix_dets(4).type = My.Settings.det5
        Else
            Prix_dets(4).type = "Détendeur compensé nitrox"
        End If
        Prix_dets(4).prix = My.Settings.pxdcn

        If My.Settings.det6 <> "" Then
            Prix_dets(5).type = My.Settings.det6
        Else
            Prix_dets(5).type = "Détendeur compensé réglable nitrox"
        End If
        Prix_dets(5).prix = My.Settings.pxdcrn

        ' The six Prix_octo slots use the same fallback scheme, with oct1..oct6 and the prices
        ' pxonc, pxoc, pxocr, pxoncn, pxocn and pxocrn.
        If My.Settings.oct1 <> "" Then
            Prix_octo(0).type = My.Settings.oct1
        Else
            Prix_octo(0).type = "Octopus non compensé"
        End If
        Prix_octo(0).prix = My.Settings.pxonc

        If My.Settings.oct2 <> "" Then
            Prix_octo(1).type = My.Settings.oct2
        Else
            Prix_octo(1).type = "Octopus compensé"
        End If
        Prix_octo(1).prix = My.Settings.pxoc

        If My.Settings.oct3 <> "" Then
            Prix_octo(2).type = My.Settings.oct3
        Else
            Prix_octo(2).type = "Octopus compensé réglable"
        End If
        Prix_octo(2).prix = My.Settings.pxocr

        If My.Settings.oct4 <> "" Then
            Prix_octo(3).type = My.Settings.oct4
        Else
            Prix_octo(3).type = "Octopus non compensé nitrox"
        End If
        Prix_octo(3).prix = My.Settings.pxoncn

        If My.Settings.oct5 <> "" Then
            Prix_octo(4).type = My.Settings.oct5
        Else
            Prix_octo(4).type = "Octopus compensé nitrox"
        End If
        Prix_octo(4).prix = My.Settings.pxocn

        If My.Settings.oct6 <> "" Then
            Prix_octo(5).type = My.Settings.oct6
        Else
            Prix_octo(5).type = "Octopus compensé réglable nitrox"
        End If
        Prix_octo(5).prix = My.Settings.pxocrn

        ' Accessory slots have no fallback, so an empty acc setting leaves an empty label. Slot i
        ' reads acc(i+1) and pa(i+1), so slot 0 takes acc1 and pa1.
        Prix_acce(0).type = My.Settings.acc1
        Prix_acce(0).prix = My.Settings.pa1

        Prix_acce(1).type = My.Settings.acc2
        Prix_acce(1).prix = My.Settings.pa2

        Prix_acce(2).type = My.Settings.acc3
        Prix_acce(2).prix = My.Settings.pa3

        Prix_acce(3).type = My.Settings.acc4
        Prix_acce(3).prix = My.Settings.pa4

        Prix_acce(4).type = My.Settings.acc5
        Prix_acce(4).prix = My.Settings.pa5

        Prix_acce(5).type = My.Settings.acc6
        Prix_acce(5).prix = My.Settings.pa6

        Prix_acce(6).type = My.Settings.acc7
        Prix_acce(6).prix = My.Settings.pa7

        Prix_acce(7).type = My.Settings.acc8
        Prix_acce(7).prix = My.Settings.pa8

        Prix_acce(8).type = My.Settings.acc9
        Prix_acce(8).prix = My.Settings.pa9

        Prix_acce(9).type = My.Settings.acc10
        Prix_acce(9).prix = My.Settings.pa10

        Prix_acce(10).type = My.Settings.acc11
        Prix_acce(10).prix = My.Settings.pa11

        Prix_acce(11).type = My.Settings.acc12
        Prix_acce(11).prix = My.Settings.pa12

        Prix_acce(12).type = My.Settings.acc13
        Prix_acce(12).prix = My.Settings.pa13

        Prix_acce(13).type = My.Settings.acc14
        Prix_acce(13).prix = My.Settings.pa14

        Prix_acce(14).type = My.Settings.acc15
        Prix_acce(14).prix = My.Settings.pa15

        Prix_acce(15).type = My.Settings.acc16
        Prix_acce(15).prix = My.Settings.pa16

        Prix_acce(16).type = My.Settings.acc17
        Prix_acce(16).prix = My.Settings.pa17

        Prix_acce(17).type = My.Settings.acc18
        Prix_acce(17).prix = My.Settings.pa18

        Prix_acce(18).type = My.Settings.acc19
        Prix_acce(18).prix = My.Settings.pa19

        Prix_acce(19).type = My.Settings.acc20
        Prix_acce(19).prix = My.Settings.pa20

        ' Only the consigne of each BP slot comes from settings. The pressures -7, -6, -4, -2, 0,
        ' 2, 4, 6 and 7 are fixed here and are never written by save_parameters. Slot 0 is not
        ' touched.
        BPliste(1).pression = -7
        BPliste(1).consigne = My.Settings.BP_m7
        BPliste(2).pression = -6
        BPliste(2).consigne = My.Settings.BP_m6
        BPliste(3).pression = -4
        BPliste(3).consigne = My.Settings.BP_m4
        BPliste(4).pression = -2
        BPliste(4).consigne = My.Settings.BP_m2
        BPliste(5).pression = 0
        BPliste(5).consigne = My.Settings.BP_0
        BPliste(6).pression = 2
        BPliste(6).consigne = My.Settings.BP_2
        BPliste(7).pression = 4
        BPliste(7).consigne = My.Settings.BP_4
        BPliste(8).pression = 6
        BPliste(8).consigne = My.Settings.BP_6
        BPliste(9).pression = 7
        BPliste(9).consigne = My.Settings.BP_7

        ' MP slots 1..6 get the fixed pressures 7 through 12 in steps of 1, and only their
        ' consignes are stored. Slot 0 is not touched.
        MPliste(1).pression = 7
        MPliste(1).consigne = My.Settings.MP_7
        MPliste(2).pression = 8
        MPliste(2).consigne = My.Settings.MP_8
        MPliste(3).pression = 9
        MPliste(3).consigne = My.Settings.MP_9
        MPliste(4).pression = 10
        MPliste(4).consigne = My.Settings.MP_10
        MPliste(5).pression = 11
        MPliste(5).consigne = My.Settings.MP_11
        MPliste(6).pression = 12
        MPliste(6).consigne = My.Settings.MP_12

        ' For MOTliste the roles swap: the pressure is the stored value and the consigne is fixed
        ' at 150 and 250. Val parses a leading number with "." as the decimal point, so "12.5"
        ' gives 12.5 and a non-numeric string gives 0.
        MOTliste(0).pression = Val(My.Settings.TC_100)
        MOTliste(0).consigne = 150
        MOTliste(1).pression = Val(My.Settings.TC_250)
        MOTliste(1).consigne = 250
    End Sub

    ''' <summary>
    ''' Mirrors load_parameters in the other direction, with Save called last; values only reach
    ''' persisted storage through that final call. Fixed BP and MP pressures and fixed MOT consignes
    ''' are not written, because load_parameters sets them again on every load.
    ''' </summary>
    Public Sub save_parameters()
        ' Booleans are stored as their ToString text, "True" or "False", and load_parameters
        ' converts them back to Boolean when it reads them.
        My.Settings.printPrix = printPrices.ToString
        My.Settings.mesDebit = mesDebit.ToString
        My.Settings.disconAfter = disconAfter
        My.Settings.technicien = technicien
        My.Settings.email = email
        My.Settings.smtp = smtp
        My.Settings.smtpPort = smtpPort
        My.Settings.smtpUser = smtpUser
        My.Settings.smtpPwd = smtpPwd
        My.Settings.sendCopy = sendCopy
        My.Settings.nommag = nommag
        My.Settings.telmag = telmag
        My.Settings.lastsent = last_sent

        ' Default labels filled in by load_parameters are written back here as stored labels.
        ' After one save, the fallback labels in load_parameters no longer apply to those slots,
        ' even if the defaults in code change.
        My.Settings.pxdnc = Prix_dets(0).prix.ToString
        My.Settings.det1 = Prix_dets(0).type
        My.Settings.pxdc = Prix_dets(1).prix.ToString
        My.Settings.det2 = Prix_dets(1).type
        My.Settings.pxdcr = Prix_dets(2).prix.ToString
        My.Settings.det3 = Prix_dets(2).type
        My.Settings.pxdncn = Prix_dets(3).prix.ToString
        My.Settings.det4 = Prix_dets(3).type
        My.Settings.pxdcn = Prix_dets(4).prix.ToString
        My.Settings.det5 = Prix_dets(4).type
        My.Settings.pxdcrn = Prix_dets(5).prix.ToString
        My.Settings.det6 = Prix_dets(5).type

        My.Settings.pxonc = Prix_octo(0).prix.ToString
        My.Settings.oct1 = Prix_octo(0).type
        My.Settings.pxoc = Prix_octo(1).prix.ToString
        My.Settings.oct2 = Prix_octo(1).type
        My.Settings.pxocr = Prix_octo(2).prix.ToString
        My.Settings.oct3 = Prix_octo(2).type
        My.Settings.pxoncn = Prix_octo(3).prix.ToString
        My.Settings.oct4 = Prix_octo(3).type
        My.Settings.pxocn = Prix_octo(4).prix.ToString
        My.Settings.oct5 = Prix_octo(4).type
        My.Settings.pxocrn = Prix_octo(5).prix.ToString
        My.Settings.oct6 = Prix_octo(5).type

        My.Settings.pa1 = Prix_acce(0).prix
        My.Settings.acc1 = Prix_acce(0).type
        My.Settings.pa2 = Prix_acce(1).prix
        My.Settings.acc2 = Prix_acce(1).type
        My.Settings.pa3 = Prix_acce(2).prix
        My.Settings.acc3 = Prix_acce(2).type
        My.Settings.pa4 = Prix_acce(3).prix
        My.Settings.acc4 = Prix_acce(3).type
        My.Settings.pa5 = Prix_acce(4).prix
        My.Settings.acc5 = Prix_acce(4).type
        My.Settings.pa6 = Prix_acce(5).prix
        My.Settings.acc6 = Prix_acce(5).type
        My.Settings.pa7 = Prix_acce(6).prix
        My.Settings.acc7 = Prix_acce(6).type
        My.Settings.pa8 = Prix_acce(7).prix
        My.Settings.acc8 = Prix_acce(7).type
        My.Settings.pa9 = Prix_acce(8).prix
        My.Settings.acc9 = Prix_acce(8).type
        My.Settings.pa10 = Prix_acce(9).prix
        My.Settings.acc10 = Prix_acce(9).type
        My.Settings.pa11 = Prix_acce(10).prix
        My.Settings.acc11 = Prix_acce(10).type
        My.Settings.pa12 = Prix_acce(11).prix
        My.Settings.acc12 = Prix_acce(11).type
        My.Settings.pa13 = Prix_acce(12).prix
        My.Settings.acc13 = Prix_acce(12).type
        My.Settings.pa14 = Prix_acce(13).prix
        My.Settings.acc14 = Prix_acce(13).type
        My.Settings.pa15 = Prix_acce(14).prix
        My.Settings.acc15 = Prix_acce(14).type
        My.Settings.pa16 = Prix_acce(15).prix
        My.Settings.acc16 = Prix_acce(15).type
        My.Settings.pa17 = Prix_acce(16).prix
        My.Settings.acc17 = Prix_acce(16).type
        My.Settings.pa18 = Prix_acce(17).prix
        My.Settings.acc18 = Prix_acce(17).type
        My.Settings.pa19 = Prix_acce(18).prix
        My.Settings.acc19 = Prix_acce(18).type
        My.Settings.pa20 = Prix_acce(19).prix
        My.Settings.acc20 = Prix_acce(19).type

        ' Only slots 1..9 are written, matching the slots that load_parameters fills.
        My.Settings.BP_m7 = BPliste(1).consigne.ToString
        My.Settings.BP_m6 = BPliste(2).consigne.ToString
        My.Settings.BP_m4 = BPliste(3).consigne.ToString
        My.Settings.BP_m2 = BPliste(4).consigne.ToString
        My.Settings.BP_0 = BPliste(5).consigne.ToString
        My.Settings.BP_2 = BPliste(6).consigne.ToString
        My.Settings.BP_4 = BPliste(7).consigne.ToString
        My.Settings.BP_6 = BPliste(8).consigne.ToString
        My.Settings.BP_7 = BPliste(9).consigne.ToString

        My.Settings.MP_7 = MPliste(1).consigne.ToString
        My.Settings.MP_8 = MPliste(2).consigne.ToString
        My.Settings.MP_9 = MPliste(3).consigne.ToString
        My.Settings.MP_10 = MPliste(4).consigne.ToString
        My.Settings.MP_11 = MPliste(5).consigne.ToString
        My.Settings.MP_12 = MPliste(6).consigne.ToString

        ' Written with "." as the decimal point, since load_parameters reads them back with Val.
        My.Settings.TC_100 = MOTliste(0).pression.ToString(Globalization.CultureInfo.InvariantCulture)
        My.Settings.TC_250 = MOTliste(1).pression.ToString(Globalization.CultureInfo.InvariantCulture)

        ' Joins the brands with "|" in the form load_parameters splits. For example, brands A and
        ' B give "A|B". An empty collection gives "", which load_parameters skips.
        Dim coll As String = ""
        For Each item As Object In Marques
            ' The empty-string test puts a separator only between items, never before the first
            ' one.
            If coll = "" Then
                coll = item.ToString
            Else
                coll &= "|" & item.ToString
            End If
        Next
        My.Settings.marques = coll

        My.Settings.Save()
    End Sub

    ''' <summary>
    ''' One priced line, holding a label and its price. It is shared by Prix_dets, Prix_octo and
    ''' Prix_acce.
    ''' </summary>
    Public Structure pxdt
        Dim type As String
        Dim prix As Double
    End Structure

    ''' <summary>
    ''' VB array bounds are upper indices, so these tables hold 6, 6 and 20 slots. These counts
    ''' match det1..det6, oct1..oct6 and acc1..acc20.
    ''' </summary>
    Public Prix_dets(5) As pxdt
    Public Prix_octo(5) As pxdt
    Public Prix_acce(19) As pxdt

    ''' <summary>
    ''' Created once when the module loads and refilled by load_parameters. As an
    ''' AutoCompleteStringCollection, it can serve directly as a text box auto-complete source.
    ''' </summary>
    Public Marques As AutoCompleteStringCollection = New AutoCompleteStringCollection

    ''' <summary>
    ''' A bench set point: the pressure and the consigne sent for it.
    ''' </summary>
    Public Structure pscons
        Dim pression As Double
        Dim consigne As Double
    End Structure

    ''' <summary>
    ''' Upper bounds as load_parameters uses them: BP slots 1..9, MP slots 1..6, MOT slots 0..1.
    ''' </summary>
    Public BPliste(9) As pscons
    Public MPliste(6) As pscons
    Public MOTliste(1) As pscons
End Module
