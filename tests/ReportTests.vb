''' <summary>
''' 005_PrintReportPrintReport and 004_ReimprimerRapport on the sample reports.
''' </summary>
Public Class ReportTests
    Inherits ReportFolder

    <Fact>
    Public Sub FullReportWithPrices()
        ' Passing True asks for prices, so the checks include the 12.50 kit line, the TOTAL
        ' heading and the 127.50 sum.
        Call New Report(10).print(True)
        Dim text = PdfText(10)
        For Each s In {"Plongée Azur", "Fiche de révision numéro 10", "Effectuée par Luc Martin", "Propriétaire : Claire Dubois",
                       "Aqualung - Legend - AL-55821", "Aqualung - Legend Octo - AO-11874", "Inspiration : -8mb; Expiration : 11mb",
                       "Kit membrane", "12.50", "TOTAL en Euros", "127.50", "Premier étage révisé", "Prochaine révision",
                       "Graphique basse pression en millibars", "1350 lt/min", "Graphique moyenne pression en bars", "9.8 b", "www.solvilix.fr"}
            ' pdftotext runs with -layout, so each fragment must appear with its spacing intact on
            ' one line.
            Assert.Contains(s, text)
        Next
        ' The raw file is read because the page box is lost in text extraction; 595 by 842 points
        ' is the A4 page size.
        Assert.Contains("/MediaBox[0 0 595 842]", File.ReadAllText("C:\Solvilix\Rapports\Rapport_10.pdf"))
    End Sub

    <Fact>
    Public Sub ReportWithoutPrices()
        ' With False the same report keeps its parts list but loses every price, the total and any
        ' text containing Prix.
        Call New Report(10).print(False)
        Dim text = PdfText(10)
        Assert.Contains("Kit membrane", text)
        Assert.DoesNotContain("TOTAL", text)
        Assert.DoesNotContain("Prix", text)
        Assert.DoesNotContain("127.50", text)
    End Sub

    <Fact>
    Public Sub LongOwnerOnTwoLinesWithoutMediumPressureGraph()
        Call New Report(9).print(True)
        ' Splitting on line feeds lets the checks see where the owner name wraps; Single also
        ' requires exactly one owner line.
        Dim lines = PdfText(9).Split(ControlChars.Lf)
        Dim first = lines.Single(Function(l) l.Contains("Propriétaire :"))
        Assert.Contains("Club Subaquatique des Calanques de Marseille", first)
        Assert.DoesNotContain("Sud", first)
        ' The wrapped remainder of report 9's long owner name must stand alone on the next line.
        Assert.Contains(lines, Function(l) l.Trim() = "Sud Association")
        Assert.DoesNotContain(lines, Function(l) l.Contains("moyenne pression"))
    End Sub

    <Fact>
    Public Sub ReportWithoutOctopusNorFlow()
        ' Report 2 has no octopus serial and no flow figures, yet it still draws the
        ' medium-pressure graph that report 9 lacks.
        Call New Report(2).print(True)
        Dim text = PdfText(2)
        Assert.Contains("Scubapro - MK25 - SP-90017", text)
        Assert.DoesNotContain("mb; Expiration", text)
        Assert.DoesNotContain("lt/min", text)
        Assert.Contains("Graphique moyenne pression en bars", text)
    End Sub

    <Fact>
    Public Sub MissingReportWritesNothing()
        ' One message for the missing file, then one when printing stops.
        Dim box = CloseNextMessageBox()
        ' The box closer has to be armed before each call that raises a message: the constructor
        ' first, then print.
        Dim r As New Report(42)
        Assert.True(box.Result)
        box = CloseNextMessageBox()
        r.print(True)
        Assert.True(box.Result)
        Assert.False(File.Exists("C:\Solvilix\Rapports\Rapport_42.pdf"))
    End Sub

    ''' <summary>
    ''' Reads column c of every grid row in display order as strings so that whole columns can be
    ''' compared at once.
    ''' </summary>
    Private Shared Function Column(f As ReimprimerRapport.Form1, c As Integer) As String()
        Return f.DataGridView1.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(c).Value)).ToArray()
    End Function

    <Fact>
    Public Sub ListsReportsNewestFirstAndKeepsItsWidth()
        Dim f As New ReimprimerRapport.Form1
        f.Show()
        ' Column 2 holds the report number; rows run from 10 down to 2, which also puts the later
        ' dates first.
        Assert.Equal({"10", "9", "2"}, Column(f, 2))
        Assert.Equal({"Claire Dubois", "Club Subaquatique des Calanques de Marseille Sud Association", "Marc Petit"}, Column(f, 0))
        Assert.Equal({"12/03/2026", "05/03/2026", "14/01/2026"}, Column(f, 1))
        Assert.Equal({"AL-55821", "MR-30412", "SP-90017"}, Column(f, 3))
        Assert.Equal({"AO-11874", "MO-77310", ""}, Column(f, 4))
        Assert.True(f.CheckBox1.Checked)

        ' Asking for a width of 900 still leaves 730, while the grid height follows the form
        ' height minus 122.
        f.Size = New Size(900, 500)
        Assert.Equal(730, f.Width)
        Assert.Equal(f.Height - 122, f.DataGridView1.Height)
        f.Button2.PerformClick()
        Assert.True(f.IsDisposed)
    End Sub

    <Fact>
    Public Sub SearchesByOwnerAndSerials()
        ' A report without a regulator: listed, and passed over by the serial searches.
        File.WriteAllText("C:\Solvilix\rapports\rapport_11.xml", "<Rapport Numero=""11""><Proprietaire Nom=""Paul Blanc"" /></Rapport>")
        ' Under Mono the backslashes are ordinary name characters, so the forward slash makes the
        ' copy land inside the folder named C:\Solvilix\rapports.
        File.Copy("C:\Solvilix\rapports\rapport_11.xml", "C:\Solvilix\rapports/rapport_11.xml")
        Dim f As New ReimprimerRapport.Form1
        f.Show()
        Assert.Equal(4, f.DataGridView1.Rows.Count)
        ' Each entry is query:expected number; the mixed case and partial serials show that
        ' matching ignores case and accepts substrings.
        For Each search In {"DUBOIS:10", "mo-773:9", "SP-900:2", "blanc:11"}
            f.TextBox1.Text = search.Split(":"c)(0)
            f.Button1.PerformClick()
            Assert.Equal({search.Split(":"c)(1)}, Column(f, 2))
            Assert.Equal("", f.TextBox1.Text)
        Next
        ' Searching with the box emptied brings back all four rows.
        f.Button1.PerformClick()
        Assert.Equal(4, f.DataGridView1.Rows.Count)
        f.Close()
    End Sub

    <Fact>
    Public Sub PrintPricesDefaultComesFromComparateurSettings()
        ' The path is relative because the ReportFolder constructor set UserProfile to profile.
        Dim config = "profile/Local Settings/Application Data/Solvilix/Comparateur.exe_x/1.0.0.0/user.config"
        Dim f As New ReimprimerRapport.Form1
        Assert.True(f.getPrintPricesFromCompareteurSettings())
        File.WriteAllText(config, File.ReadAllText(config).Replace("True", "False"))
        Assert.False(f.getPrintPricesFromCompareteurSettings())
        ' Renaming the printPrix entry gives True even though the value is still False, so a
        ' missing entry means printing prices.
        File.WriteAllText(config, File.ReadAllText(config).Replace("printPrix", "mesDebit"))
        Assert.True(f.getPrintPricesFromCompareteurSettings())
        ' A missing file gives False, and so does a missing folder.
        File.Delete(config)
        Assert.False(f.getPrintPricesFromCompareteurSettings())
        File.Delete("profile\Local Settings\Application Data\Solvilix\")
        Assert.False(f.getPrintPricesFromCompareteurSettings())
    End Sub

    <Fact>
    Public Sub DoubleClickPrintsTheReport()
        Dim f As New ReimprimerRapport.Form1
        f.Show()
        f.CheckBox1.Checked = False
        ' Mono cannot open the PDF with a viewer: Process.Start throws once the PDF is written.
        Dim handler = GetType(ReimprimerRapport.Form1).GetMethod("DataGridView1_CellDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance)
        ' Row 1 is report 9; the private handler is called through reflection, which wraps the
        ' viewer failure in TargetInvocationException.
        Dim ex = Assert.Throws(Of TargetInvocationException)(Sub() handler.Invoke(f, {f.DataGridView1, New DataGridViewCellEventArgs(0, 1)}))
        Assert.IsType(Of ComponentModel.Win32Exception)(ex.InnerException)
        Dim text = PdfText(9)
        Assert.Contains("Club Subaquatique", text)
        Assert.DoesNotContain("TOTAL", text)
        f.Close()
    End Sub
End Class
