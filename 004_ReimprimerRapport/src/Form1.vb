' Lists the report XML files from a fixed folder in a grid, filtered by a search text, and prints
' the chosen report on double-click. Option Compare Text makes the plain = comparisons on strings
' ignore case. On load, fill builds the unfiltered rows, the price checkbox takes its default from
' another program's saved settings, and the grid is sorted by report number. fill writes each
' report's number into cell 2, and both CellDoubleClick and SortCompare read it back from there.
' So the cell layout in fill must stay in step with those handlers.
Option Compare Text

Imports System.ComponentModel
Imports System.IO
Imports System.Xml

Public Class Form1
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Quiter si une application est déjà lancée
        If Process.GetProcessesByName(Process.GetCurrentProcess.ProcessName).Length > 1 Then
            ' The count covers every running process with the same name, so a second copy of this
            ' program ends the new one here.
            MsgBox("Application déjà lancée !")
            End
        End If

        ' Faire le premier fill
        fill("")

        ' Check le prixPrint par défaut sur la valeur de comparateur
        CheckBox1.Checked = getPrintPricesFromCompareteurSettings()

        ' This must run after fill so the rows exist. DataGridView1_SortCompare orders the num
        ' column by number, so the newest report comes first.
        DataGridView1.Sort(num, System.ComponentModel.ListSortDirection.Descending)
    End Sub
    ''' <summary>
    ''' Returns False when the folder or any matching user.config is missing. It returns True when a
    ''' file is found but holds no printPrix entry. Otherwise it returns that entry's value.
    ''' </summary>
    Function getPrintPricesFromCompareteurSettings() As Boolean
        Dim strAppDir As String = System.Environment.GetEnvironmentVariable("UserProfile") & _
"\Local Settings\Application Data\Solvilix\"
        ' Dir returns an empty string when the directory does not exist, so the search below is
        ' skipped.
        If Dir(strAppDir, FileAttribute.Directory) = "" Then Return False
        Dim lastFile As String = ""
        Dim files As String()
        Dim mydate As Date
        Dim lastWrite As Date
        files = Directory.GetFiles(strAppDir, "*.*", SearchOption.AllDirectories)

        ' Find latest config file of comparateur looking on "Comparateur.exe" in its path
        If Not files.Length = 0 Then
            ' The date serves as a floor, so the file with the latest write time above it wins.
            mydate = New DateTime(2000, 1, 1)
            For Each Str As String In files
                If InStr(Str, "Comparateur.exe", vbTextCompare) Then
                    ' Check if extension is "user.config"
                    If Strings.Right(Str, 11) = "user.config" Then

                        lastWrite = File.GetLastWriteTime(Str)
                        If (lastWrite > mydate) Then
                            mydate = lastWrite
                            lastFile = Str
                        End If
                    End If
                End If
            Next
        End If

        Dim doc As XmlDocument = New XmlDocument()
        If Not lastFile = "" Then
            doc.Load(lastFile)

            ' By default if property doesn't exist in config file then it means property hasn't been modified then it have the default value which is True
            getPrintPricesFromCompareteurSettings = True

            ' Assigning to the function name only sets the return value and does not leave the
            ' loop. If several entries are named printPrix, the last one decides.
            For Each node As XmlNode In doc.SelectSingleNode("//Comparateur.My.MySettings").ChildNodes
                If node.Attributes("name").Value = "printPrix" Then
                    ' After ToLower the text is "true" or "false". The test against "True" still
                    ' works because Option Compare Text makes = ignore case.
                    getPrintPricesFromCompareteurSettings = node.SelectSingleNode("value").InnerText.ToLower = "True"
                End If
            Next

        End If
    End Function


    ''' <summary>
    ''' Rebuilds the grid with the typed text as the filter, then empties the box so the next click
    ''' without typing lists every report again.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        fill(TextBox1.Text)
        TextBox1.Text = ""
        DataGridView1.Refresh()
        DataGridView1.Invalidate()
    End Sub

    ''' <summary>
    ''' Clears the grid, then loads each rapport*.xml at the top level of the folder and adds one
    ''' row per kept report. An empty name keeps every file.
    ''' </summary>
    Public Sub fill(ByVal name As String)

        Dim node1 As XmlNode
        Dim strXml As String

        DataGridView1.Rows.Clear()
        For Each strXml In Directory.GetFiles("C:\Solvilix\rapports", "rapport*.xml", SearchOption.TopDirectoryOnly)
            With DataGridView1
                Dim xmlDoc As New XmlDocument
                xmlDoc.Load(strXml)
                Dim principal, octopus As XmlNode
                Try
                    principal = xmlDoc.SelectSingleNode("/*/Principal")
                Catch ex As Exception
                    principal = Nothing
                End Try
                Try
                    octopus = xmlDoc.SelectSingleNode("/*/Octopus")
                Catch ex As Exception
                    octopus = Nothing
                End Try
                ' A row is kept if the search text appears in the owner name, the regulator serial
                ' or the octopus serial. The regulator and the octopus are optional, so their tests
                ' are skipped when they are missing.
                If name = "" Or (InStr(xmlDoc.SelectSingleNode("/*/Proprietaire").Attributes("Nom").Value.ToLower, name.ToLower, vbTextCompare) <> 0 And name <> "") _
                  Or (principal IsNot Nothing AndAlso InStr(principal.Attributes("Numero").Value.ToLower, name.ToLower, vbTextCompare) <> 0 And name <> "") _
                    Or (octopus IsNot Nothing AndAlso InStr(octopus.Attributes("Numero").Value.ToLower, name.ToLower, vbTextCompare) <> 0 And name <> "") Then
                    .Rows.Add()
                    node1 = xmlDoc.SelectSingleNode("/*/Proprietaire")
                    Try
                        ' Each Try turns a missing node or attribute into an empty cell, so one
                        ' incomplete report still gets a row.
                        .Rows(.RowCount - 1).Cells(0).Value = node1.Attributes("Nom").Value
                    Catch ex As Exception
                        .Rows(.RowCount - 1).Cells(0).Value = ""
                    End Try
                    node1 = xmlDoc.SelectSingleNode("/*/Magasin")
                    Try
                        .Rows(.RowCount - 1).Cells(1).Value = node1.Attributes("Date").Value
                    Catch ex As Exception
                        .Rows(.RowCount - 1).Cells(1).Value = ""
                    End Try
                    node1 = principal
                    Try
                        .Rows(.RowCount - 1).Cells(3).Value = node1.Attributes("Numero").Value
                    Catch ex As Exception
                        .Rows(.RowCount - 1).Cells(3).Value = ""
                    End Try
                    node1 = octopus
                    If Not node1 Is Nothing Then
                        Try
                            .Rows(.RowCount - 1).Cells(4).Value = node1.Attributes("Numero").Value
                        Catch ex As Exception
                            .Rows(.RowCount - 1).Cells(4).Value = ""
                        End Try
                    Else
                        .Rows(.RowCount - 1).Cells(4).Value = ""
                    End If

                    Dim underscorePos As Integer
                    Dim dotPos As Integer
                    Dim number As String
                    ' For a file ending in rapport_123.xml, the last "_" and the last "." bracket
                    ' "123", and Mid takes the characters between them.
                    underscorePos = InStrRev(strXml, "_")
                    dotPos = InStrRev(strXml, ".")
                    number = Mid(strXml, underscorePos + 1, dotPos - underscorePos - 1)
                    .Rows(.RowCount - 1).Cells(2).Value = number
                End If
            End With
        Next
    End Sub

    ''' <summary>
    ''' The row index is -1 for a header double-click, which the test skips.
    ''' </summary>
    Private Sub DataGridView1_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellDoubleClick
        If e.RowIndex >= 0 Then
            Cursor = Cursors.WaitCursor
            ' The number from cell 2 selects both the report to print and the PDF opened
            ' afterwards.
            Dim reportNumber = CLng(DataGridView1.Rows(e.RowIndex).Cells(2).Value.ToString())
            Dim pr As New PrintReport.PrintReport.PrintReport(reportNumber)
            pr.print(CheckBox1.Checked)
            ' The PDF is opened by file association once print has returned, from the same folder
            ' as the XML reports.
            Process.Start("C:\solvilix\rapports\rapport_" + reportNumber.ToString + ".pdf")
            Cursor = Cursors.Arrow
        End If
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Compares the num column as numbers. For example, "9" against "10" gives 9 &lt; 10, so the
    ''' result is -1, where text order would put "10" first. Other columns leave Handled False and
    ''' keep the grid's default comparison.
    ''' </summary>
    Private Sub DataGridView1_SortCompare(sender As Object, e As DataGridViewSortCompareEventArgs) Handles DataGridView1.SortCompare
        If e.Column.Name = "num" Then
            Dim iFirstCellValue As Double = CDbl(e.CellValue1.ToString())
            Dim iSecondCellValue As Double = CDbl(e.CellValue2.ToString())
            If iFirstCellValue > iSecondCellValue Then
                e.SortResult = 1
            ElseIf iFirstCellValue < iSecondCellValue Then
                e.SortResult = -1
            Else
                e.SortResult = 0
            End If
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox1_TextChanged(sender As Object, e As EventArgs) Handles TextBox1.TextChanged

    End Sub

    Private Sub DataGridView1_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick

    End Sub

    ''' <summary>
    ''' Pins the form's width at 730. The grid's height follows the form's height, leaving 122
    ''' pixels for the other controls.
    ''' </summary>
    Private Sub Form1_Resize(sender As Object, e As EventArgs) Handles Me.Resize

        Dim s As Control = sender
        If s.Size.Width <> 730 Then
            s.Size = New System.Drawing.Size(730, s.Size.Height)
        End If
        DataGridView1.Height = s.Height - 122
    End Sub
End Class
