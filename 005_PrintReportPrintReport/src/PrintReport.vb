' Turns one service report, stored as XML and named by its number, into a one-page A4 PDF. The
' constructor loads the XML and keeps its root element, and print reads that root to draw
' everything. print draws the header, the owner box and the item, extra-cost and total rows from
' the top down, passing one running y position from block to block. It then adds two pictures and
' one or two pressure graphs, moving the same position down, and writes the PDF under the same
' number. The fonts must be created by setFonts before any text is drawn, because every DrawText
' call uses them.
Imports System.Xml
Imports PdfFileWriter
Imports System.Drawing


Public Class PrintReport
    '--- TEXT STYLES ---
    Dim ArialNormal As PdfFont
    Dim ArialBold As PdfFont
    Dim ArialItalic As PdfFont
    Dim ArialBoldItalic As PdfFont
    Dim TimesNormal As PdfFont
    Dim Comic As PdfFont
    Dim WaterMark As PdfTilingPattern
    ''' <summary>
    ''' The constructor loads doc once, and print only reads it, so calling print again redraws the
    ''' same data.
    ''' </summary>
    Dim doc As New XmlDocument
    Dim root As XmlElement
    ''' <summary>
    ''' The report number is used in every file name: the XML and PDF files and the BP_ and MP_
    ''' graph images.
    ''' </summary>
    Dim num As Long

    ''' <summary>
    ''' The XML load error is shown here; root is then Nothing when the file is missing or invalid,
    ''' and print then stops in its outer handler without writing a PDF.
    ''' </summary>
    Public Sub New(ByVal numero As Long)
        num = numero
        Try
            ' For numero 123 this loads Rapport_123.xml from the report folder.
            doc.Load("C:\Solvilix\Rapports\Rapport_" & num & ".xml")
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        root = doc.DocumentElement
    End Sub


    ''' <summary>
    ''' Builds the whole report on one A4 page, in millimetres, with y measured upward from the
    ''' bottom edge. Boxes are stacked downward from a running y named line. Each row is linedec (6
    ''' mm) tall and its text baseline sits 5 mm below the row top. With printPrix False the price
    ''' column, the prices and the total are left out.
    ''' </summary>
    Public Sub print(ByVal printPrix As Boolean)

        Try
            ' Because the unit is millimetres, every coordinate below is in mm. The origin is the
            ' bottom-left corner of a 210 by 297 page.
            Dim Document As New PdfDocument(PaperType.A4, False, UnitOfMeasure.mm)
            Dim Page As New PdfFileWriter.PdfPage(Document)
            Dim Contents As New PdfContents(Page)

            ' This must run before the first DrawText, since ArialNormal and Comic are still
            ' Nothing until it does.
            setFonts(Document)

            ' Each missing element or attribute read below gives Nothing, and the following .Value
            ' then throws into the outer handler. That stops the layout before the PDF is written.
            Dim magNode As XmlNode = root.SelectSingleNode("Magasin")
            Dim propNode As XmlNode = root.SelectSingleNode("Proprietaire")
            Dim line As Double = 240
            Dim linedec As Double = 6
            ' x 70 is the centre of the 20 to 120 header box, so the title and the four lines
            ' below it are centred over that box. The four lines are 4 mm apart.
            Contents.DrawText(Comic, 24, 70, 282, TextJustify.Center, DrawStyle.Normal, Color.Black, magNode.Attributes("Nom").Value)
            Contents.SetLineWidth(0.4)
            Contents.DrawRectangle(20, 270, 100, 8, PaintOp.CloseStroke)
            Contents.DrawText(ArialNormal, 13, 70, 272, TextJustify.Center, DrawStyle.Normal, Color.Black, "Fiche de révision numéro " & root.Attributes("Numero").Value)
            Contents.DrawText(ArialNormal, 11, 70, 265, TextJustify.Center, DrawStyle.Normal, Color.Black, "Effectuée par " & magNode.Attributes("Technicien").Value)
            Contents.DrawText(ArialNormal, 11, 70, 261, TextJustify.Center, DrawStyle.Normal, Color.Black, "Le " & magNode.Attributes("Date").Value)
            Contents.DrawText(ArialNormal, 11, 70, 257, TextJustify.Center, DrawStyle.Normal, Color.Black, "Téléphone : " & magNode.Attributes("Telephone").Value)
            Contents.DrawText(ArialNormal, 11, 70, 253, TextJustify.Center, DrawStyle.Normal, Color.Black, "eMail : " & magNode.Attributes("Mail").Value)

            Dim Prop As String = propNode.Attributes("Nom").Value

            ' A name of up to 45 characters fits on one line in an 8 mm box from 243 to 251. A
            ' longer name gets a 20 mm box from 231 to 251, with two text lines at 245 and 235.
            If Prop.Length <= 45 Then
                Contents.DrawRectangle(20, 243, 150, 8, PaintOp.CloseStroke)
                Contents.DrawText(ArialNormal, 13, 21, 245, TextJustify.Left, DrawStyle.Normal, Color.Black, "Propriétaire : " & propNode.Attributes("Nom").Value)
            Else
                ' The drop of 12 mm matches the box bottom moving from 243 to 231, so the rows
                ' below start 12 mm lower, at 228 instead of 240.
                line -= 12
                ' This 45-character prefix is only used to search for the break point. T1 is
                ' rebuilt from Prop in both branches.
                Dim T1 As String = Prop.Substring(0, 45)
                Dim T2 As String = ""
                ' The split uses the last space within the first 45 characters, so the first line
                ' fits the box. InStrRev is 1-based, so T1 keeps the space and T2 starts just after
                ' it. For "Jean Dupont" the position is 5, giving "Jean " and "Dupont".
                If T1.Contains(" ") Then
                    Dim pos As Integer = InStrRev(T1, " ")
                    T1 = Prop.Substring(0, pos)
                    T2 = Prop.Substring(pos)
                Else
                    ' With no space in the first 45 characters, the name is cut hard at 45. T2
                    ' then holds everything from the 46th character on.
                    T1 = Prop.Substring(0, 45)
                    T2 = Prop.Substring(45)
                End If
                Contents.DrawRectangle(20, 231, 150, 20, PaintOp.CloseStroke)
                Contents.DrawText(ArialNormal, 13, 21, 245, TextJustify.Left, DrawStyle.Normal, Color.Black, "Propriétaire : " & T1)
                Contents.DrawText(ArialNormal, 13, 21, 235, TextJustify.Left, DrawStyle.Normal, Color.Black, T2)
            End If


            If printPrix Then
                Contents.SetColorNonStroking(Color.LightGray)
                ' The fill colour stays light grey after this call. Text is not affected, because
                ' every DrawText call passes its colour explicitly.
                Contents.DrawRectangle(140, line - linedec, 30, linedec, PaintOp.Fill)
                Contents.DrawText(ArialNormal, 13, 155, line - 5, TextJustify.Center, DrawStyle.Normal, Color.Black, "Prix")
                drawRect(Contents, 140, line - linedec, 170, line)
                line = line - linedec
            End If

            Dim node As XmlNode = root.SelectSingleNode("Principal")
            ' The main item takes two rows: the type on the first row and its details, indented to
            ' x 32, on the second. In the price-less layout this box spans 228 to 240 and line
            ' ends at 228.
            Contents.DrawText(ArialNormal, 13, 22, line - 5, TextJustify.Left, DrawStyle.Normal, Color.Black, node.Attributes("Type").Value)
            Contents.DrawText(ArialNormal, 13, 32, line - 5 - linedec, TextJustify.Left, DrawStyle.Normal, Color.Black, node.Attributes("Marque").Value & " - " & node.Attributes("Modele").Value & " - " & node.Attributes("Numero").Value)
            If printPrix Then
                ' Prices are right-aligned at x 167, 3 mm inside the right edge of the 140 to 170
                ' column.
                Contents.DrawText(ArialNormal, 13, 167, line - 5, TextJustify.Right, DrawStyle.Normal, Color.Black, node.Attributes("Prix").Value)
            End If

            drawRect(Contents, 20, line - 2 * linedec, 140, line)
            If printPrix Then drawRect(Contents, 140, line - 2 * linedec, 170, line)
            line = line - linedec * 2

            ' The comparison is with the exact lowercase string true. Any other value, such as
            ' True, leaves out the three-row Octopus block.
            If node.Attributes("Octo_Pres").Value = "true" Then
                Dim node_o As XmlNode = root.SelectSingleNode("Octopus")
                drawRect(Contents, 20, line - 3 * linedec, 140, line)
                If printPrix Then drawRect(Contents, 140, line - 3 * linedec, 170, line)
                Contents.DrawText(ArialNormal, 13, 22, line - 5, TextJustify.Left, DrawStyle.Normal, Color.Black, node_o.Attributes("Type").Value)
                Contents.DrawText(ArialNormal, 13, 32, line - 5 - linedec, TextJustify.Left, DrawStyle.Normal, Color.Black, node_o.Attributes("Marque").Value & " - " & node_o.Attributes("Modele").Value & " - " & node_o.Attributes("Numero").Value)
                Contents.DrawText(ArialNormal, 13, 32, line - 5 - 2 * linedec, TextJustify.Left, DrawStyle.Normal, Color.Black, "Inspiration : " & node_o.Attributes("Inspi").Value & "mb; Expiration : " & node_o.Attributes("Expi").Value & "mb")
                If printPrix Then
                    Contents.DrawText(ArialNormal, 13, 167, line - 5, TextJustify.Right, DrawStyle.Normal, Color.Black, node_o.Attributes("Prix").Value)
                End If
                line = line - linedec * 3
            End If

            ' The cost lines are counted first so the box can be drawn at full height before its
            ' rows: one heading row plus one row per cost. For 3 costs the box is 6 × 4 = 24 mm
            ' tall.
            Dim Couts As Long = root.SelectNodes("Cout").Count
            If Couts <> 0 Then
                drawRect(Contents, 20, line - linedec * (1 + Couts), 140, line)
                If printPrix Then drawRect(Contents, 140, line - linedec * (1 + Couts), 170, line)
                Contents.DrawText(ArialNormal, 13, 22, line - 5, TextJustify.Left, DrawStyle.Normal, Color.Black, "Coûts complémentaires")
                line = line - linedec
                ' Each cost row moves line down by 6 mm. After the loop, line sits exactly at the
                ' bottom of the box drawn above.
                For Each CoutNode As XmlNode In root.SelectNodes("Cout")
                    Contents.DrawText(ArialNormal, 13, 32, line - 5, TextJustify.Left, DrawStyle.Normal, Color.Black, CoutNode.Attributes("Intitule").Value)
                    If printPrix Then
                        Contents.DrawText(ArialNormal, 13, 167, line - 5, TextJustify.Right, DrawStyle.Normal, Color.Black, CoutNode.Attributes("Prix").Value)
                    End If
                    line = line - linedec
                Next
            End If

            ' The total row is shaded from x 80 to 170. Its label is centred at x 110, the middle
            ' of the 80 to 140 cell.
            If printPrix Then
                Contents.SetColorNonStroking(Color.LightGray)
                Contents.DrawRectangle(80, line - linedec, 90, linedec, PaintOp.Fill)
                drawRect(Contents, 80, line - linedec, 140, line)
                drawRect(Contents, 140, line - linedec, 170, line)
                Contents.DrawText(ArialNormal, 13, 110, line - 5, TextJustify.Center, DrawStyle.Normal, Color.Black, "TOTAL en Euros")
                Contents.DrawText(ArialNormal, 13, 167, line - 5, TextJustify.Right, DrawStyle.Normal, Color.Black, root.Attributes("Total").Value)
                line = line - linedec
            End If

            Dim observations As XmlNode = root.SelectSingleNode("Observations")
            If Not observations Is Nothing Then
                ' A 5 mm gap separates this wider box, from x 15 to 175, from the table. For line
                ' at 180, the box spans 169 to 175 and line ends at 169.
                line = line - 5
                drawRect(Contents, 15, line - linedec, 175, line)
                ' The text is drawn on a single 6 mm row with no wrapping.
                Contents.DrawText(ArialNormal, 13, 17, line - 5, TextJustify.Left, DrawStyle.Normal, Color.Black, observations.Attributes("Text").Value)
                line = line - linedec
            End If


            Dim remarques As XmlNode = root.SelectSingleNode("Remarques")
            If Not remarques Is Nothing Then
                line = line - 5
                ' Only the box outline is red. The stroke colour is set back to black right after,
                ' so later drawRect calls draw black lines again.
                Contents.SetColorStroking(Color.Red)
                drawRect(Contents, 15, line - linedec, 175, line)
                Contents.SetColorStroking(Color.Black)
                Contents.DrawText(ArialNormal, 13, 17, line - 5, TextJustify.Left, DrawStyle.Normal, Color.Red, remarques.Attributes("Text").Value)
                line = line - linedec
            End If

            ' The logo and the bottom image are placed at fixed positions and do not move line.
            drawLogo(Document, Contents)
            drawBouteilles(Document, Contents)

            ' line is passed ByRef: drawBP moves it down 65 mm, 5 mm of gap and 60 mm of block, so
            ' drawMP starts below the low-pressure block.
            drawBP(Document, Contents, line, node)
            ' The medium-pressure graph is drawn only when DeS is exactly the string false.
            If node.Attributes("DeS").Value = "false" Then
                drawMP(Document, Contents, line, node)
            End If

            ' The white strip is drawn after the bottom image, so the left footer text sits on a
            ' blank patch rather than on the picture.
            Contents.SetColorNonStroking(Color.White)
            Contents.DrawRectangle(16, 9, 20, 3, PaintOp.Fill)
            Contents.DrawText(ArialNormal, 8, 25, 10, TextJustify.Center, DrawStyle.Normal, Color.Black, "www.solvilix.fr")
            Contents.DrawText(ArialNormal, 8, 180, 10, TextJustify.Center, DrawStyle.Normal, Color.Black, "(c) SARL Comparateur & Solvilix")
            ' A failure to write the file is reported here on its own, apart from layout errors,
            ' which reach the outer handler.
            Try
                Document.CreateFile("C:\Solvilix\Rapports\Rapport_" & num & ".pdf")
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        Catch ex As Exception
            MsgBox(ex.StackTrace)
        End Try
    End Sub


    ''' <summary>
    ''' Draws the outline as four separate lines, so it works whichever corner comes first. Callers
    ''' pass the bottom y as y1 and the top y as y2. It uses the current stroke colour and line
    ''' width.
    ''' </summary>
    Private Sub drawRect(ByVal Contents As PdfContents, ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double)
        Contents.DrawLine(x1, y1, x2, y1)
        Contents.DrawLine(x1, y2, x2, y2)
        Contents.DrawLine(x1, y2, x1, y1)
        Contents.DrawLine(x2, y2, x2, y1)
    End Sub

    ''' <summary>
    ''' Each font has its own Try, so one missing font does not stop the others from loading. A
    ''' failed font stays Nothing and only throws later, when text is drawn with it.
    ''' </summary>
    Private Sub setFonts(ByVal document As PdfDocument)
        Dim arial As String = "Arial"
        Dim times As String = "Times New Roman"
        Try
            ArialNormal = New PdfFont(document, arial, FontStyle.Regular, True)
        Catch ex As Exception
            MsgBox("Erreur ArialNormal")
        End Try
        Try
            ArialBold = New PdfFont(document, arial, FontStyle.Bold, True)
        Catch ex As Exception
            MsgBox("Erreur ArialBold")
        End Try
        Try
            ArialItalic = New PdfFont(document, arial, FontStyle.Italic, True)
        Catch ex As Exception
            MsgBox("Erreur ArialItalic")
        End Try
        Try
            TimesNormal = New PdfFont(document, times, FontStyle.Regular, True)
        Catch ex As Exception
            MsgBox("Erreur TimesNormal")
        End Try

        Try
            Comic = New PdfFont(document, "Comic Sans MS", FontStyle.Bold, True)
        Catch ex As Exception
            MsgBox("Erreur ComicBold")
        End Try

    End Sub


    ''' <summary>
    ''' The column edges are worked out right to left from the table's right edge at 3.05. Each
    ''' column's text is right-aligned 0.04 inside its edge, and Translate shifts the whole table
    ''' before it is drawn. SaveGraphicsState and RestoreGraphicsState undo both the translation and
    ''' the line width.
    ''' </summary>
    Private Sub DrawBookOrderForm(ByVal Contents As PdfFileWriter.PdfContents)
        ' Set the linespacing of the font
        Dim lineSpacing As Double = ArialNormal.LineSpacing(9)

        ' Work out how far below the baseline of the text the font drops through
        Dim descent As Double = ArialNormal.Descent(9)

        ' Work out the width of the columns
        Dim TotalWidth As Double = ArialNormal.TextWidth(9, "9999.99") + 0.08
        Dim QtyWidth As Double = ArialNormal.TextWidth(9, "Qty") + 0.08
        ' The Total column is as wide as the text 9999.99 plus padding. The Qty column is as wide
        ' as its own header plus padding. The Price column reuses the Total width.
        Dim ColumnEdge3 As Double = 3.05 - TotalWidth
        Dim ColumnEdge2 As Double = ColumnEdge3 - QtyWidth
        Dim ColumnEdge1 As Double = ColumnEdge2 - TotalWidth

        ' Work out trhe position of the column edges
        Dim Column1 As Double = 0.04
        Dim Column2 As Double = ColumnEdge2 - 0.04
        Dim Column3 As Double = ColumnEdge3 - 0.04
        Dim Column4 As Double = 3.01

        ' Save the graphics state
        Contents.SaveGraphicsState()

        ' Set the Line Width
        Contents.SetLineWidth(0.01)

        ' Work out where the main rectangle and grey box finish
        Dim RectFinish As Double = 3.65 - lineSpacing - 0.08
        ' The grey footer area has room for three lines of text, matching the three footer rows
        ' drawn at the end.
        Dim GreyFinish As Double = 0.08 + 3 * lineSpacing

        ' translate the origin
        Contents.Translate(4.35, 1.1)

        ' Draw the Rectangle and Lines
        Contents.DrawRectangle(0, 0, 3.05, 3.65, PaintOp.CloseStroke)
        Contents.DrawLine(0, RectFinish, 3.05, RectFinish)
        Contents.DrawLine(0, GreyFinish, 3.05, GreyFinish)
        Contents.DrawLine(ColumnEdge1, 3.65, ColumnEdge1, GreyFinish)
        Contents.DrawLine(ColumnEdge2, 3.65, ColumnEdge2, GreyFinish)
        Contents.DrawLine(ColumnEdge3, 3.65, ColumnEdge3, 0)

        ' Draw the header
        Dim LineBase As Double = RectFinish + 0.04 + descent
        Contents.DrawText(ArialNormal, 9, Column1, LineBase, "Description")
        Contents.DrawText(ArialNormal, 9, Column2, LineBase, PdfFileWriter.TextJustify.Right, "Price")
        Contents.DrawText(ArialNormal, 9, Column3, LineBase, PdfFileWriter.TextJustify.Right, "Qty")
        Contents.DrawText(ArialNormal, 9, Column4, LineBase, PdfFileWriter.TextJustify.Right, "Total")

        ' Create a wrapping text area and put the title and distributor into it
        Dim TextArea As New PdfFileWriter.TextBox(ColumnEdge1 - 0.08)
        LineBase = RectFinish - 0.04
        TextArea.Clear()
        TextArea.AddText(ArialNormal, 9, "Titre")
        TextArea.AddText(ArialNormal, 9, "Par")
        TextArea.AddText(ArialNormal, 9, "Moi")

        ' Draw the TextArea in the first column
        Contents.DrawText(Column1, LineBase, GreyFinish, 0, TextArea)

        ' Draw the rest of the information in the table
        LineBase = LineBase + descent
        Contents.DrawText(ArialNormal, 9, Column2, LineBase, PdfFileWriter.TextJustify.Right, "41")
        Contents.DrawText(ArialNormal, 9, Column3, LineBase, PdfFileWriter.TextJustify.Right, "1.8")
        Contents.DrawText(ArialNormal, 9, Column4, LineBase, PdfFileWriter.TextJustify.Right, "72")

        ' Draw the table footer information
        LineBase = LineBase - (descent + 0.5 * lineSpacing)
        ' The footer starts one ascent below the top of the grey area. Each further row is placed
        ' one lineSpacing lower.
        LineBase = GreyFinish - 0.04 - ArialNormal.Ascent(9)
        Contents.DrawText(ArialNormal, 9, Column3, LineBase, PdfFileWriter.TextJustify.Right, "Total before tax")
        Contents.DrawText(ArialNormal, 9, Column4, LineBase, PdfFileWriter.TextJustify.Right, "72")
        LineBase = LineBase - lineSpacing
        Contents.DrawText(ArialNormal, 9, Column3, LineBase, PdfFileWriter.TextJustify.Right, "Tax (13%)")
        Contents.DrawText(ArialNormal, 9, Column4, LineBase, PdfFileWriter.TextJustify.Right, "1.23")
        LineBase = LineBase - lineSpacing
        Contents.DrawText(ArialNormal, 9, Column3, LineBase, PdfFileWriter.TextJustify.Right, "Total payable")
        Contents.DrawText(ArialNormal, 9, Column4, LineBase, PdfFileWriter.TextJustify.Right, "73.23")

        ' Restore the graphics state
        Contents.RestoreGraphicsState()
    End Sub

    ''' <summary>
    ''' The logo is fitted into 45 by 45 at the top right, at x 155 and y 252, level with the header
    ''' block.
    ''' </summary>
    Private Sub drawLogo(ByVal document As PdfDocument, ByVal Contents As PdfContents)
        Dim Pic1 As PdfImage = New PdfImage(document, "C:\Solvilix\Data\logo.jpg")
        Pic1.SetImageQuality(100) ' Used in case the picture has to be rescaled later to fit in a smaller area
        Dim PicSize As SizeD = Pic1.ImageSizeAndDensity(45, 45, 100)
        Contents.SaveGraphicsState()
        Contents.DrawImage(Pic1, 155, 252, PicSize.Width, PicSize.Height)
        Contents.RestoreGraphicsState()

    End Sub


    ''' <summary>
    ''' Draws a picture of the low-pressure graph with a framed title bar from x 74 to 184.5 above
    ''' it. The picture is drawn 6 mm below lastline, under the title bar. To its left are two 7 mm
    ''' value boxes, from 13 to 27 mm below lastline, for the inspiration and expiration values. The
    ''' block reserves 60 mm in total.
    ''' </summary>
    Private Sub drawBP(ByVal document As PdfDocument, ByVal Contents As PdfContents, ByRef lastline As Double, ByVal node As XmlNode)
        lastline = lastline - 5
        Dim Pic1 As PdfImage = New PdfImage(document, "C:\Solvilix\Rapports\BP_" & num & ".jpg")
        Pic1.SetImageQuality(100) ' Used in case the picture has to be rescaled later to fit in a smaller area
        Dim PicSize As SizeD = Pic1.ImageSizeAndDensity(120, 45, 100)
        Contents.SaveGraphicsState()
        Contents.DrawImage(Pic1, 70, lastline - PicSize.Height - 6, PicSize.Width, PicSize.Height)

        Contents.DrawText(ArialNormal, 13, 130, lastline - 5, TextJustify.Center, DrawStyle.Normal, Color.Black, "Graphique basse pression en millibars")
        drawRect(Contents, 74, lastline - 6, 184.5, lastline)

        Contents.SetColorNonStroking(Color.White)
        ' The white fill hides whatever lies under the value boxes before their frames and text
        ' are drawn. The fill colour stays white until print sets it again.
        Contents.DrawRectangle(10, lastline - 27, 55, 14, PaintOp.Fill)

        drawRect(Contents, 10, lastline - 20, 65, lastline - 13)
        drawRect(Contents, 10, lastline - 27, 65, lastline - 20)
        Contents.DrawText(ArialNormal, 11, 12, lastline - 18, TextJustify.Left, DrawStyle.Normal, Color.Black, "Inspiration :")
        Contents.DrawText(ArialNormal, 11, 12, lastline - 25, TextJustify.Left, DrawStyle.Normal, Color.Black, "Expiration :")
        Contents.DrawText(ArialNormal, 11, 62, lastline - 18, TextJustify.Right, DrawStyle.Normal, Color.Black, node.Attributes("Inspi").Value & " mb")
        Contents.DrawText(ArialNormal, 11, 62, lastline - 25, TextJustify.Right, DrawStyle.Normal, Color.Black, node.Attributes("Expi").Value & " mb")

        Try
            ' When Debit is present, a third value box is drawn 40 mm lower than the first. If
            ' Debit cannot be converted, CInt throws before anything is drawn, and the catch
            ' leaves that box out without stopping the page.
            If node.Attributes("Debit") IsNot Nothing Then ' Pour vieux rapports
                Dim debit As Integer = CInt(node.Attributes("Debit").Value)
                Dim lastlinedelta As Integer = -40
                Contents.DrawRectangle(10, lastline - 27 + lastlinedelta, 55, 14, PaintOp.Fill)
                drawRect(Contents, 10, lastline - 20 + lastlinedelta, 65, lastline - 13 + lastlinedelta)
                Contents.DrawText(ArialNormal, 11, 12, lastline - 18 + lastlinedelta, TextJustify.Left, DrawStyle.Normal, Color.Black, "Débit :")
                Contents.DrawText(ArialNormal, 11, 62, lastline - 18 + lastlinedelta, TextJustify.Right, DrawStyle.Normal, Color.Black, debit & " lt/min")
            End If
        Catch ex As Exception ' Pour vieux rapports
        End Try
        Contents.RestoreGraphicsState()


        ' This 60 mm step sets where drawMP, or nothing, continues. A taller picture than the
        ' space left would overlap the next block.
        lastline = lastline - 60
    End Sub

    ''' <summary>
    ''' Draws the medium-pressure graph with the same layout and 60 mm step as drawBP. Here the
    ''' value boxes show the Prep and ChP attributes in bars, and there is no optional third box.
    ''' </summary>
    Private Sub drawMP(ByVal document As PdfDocument, ByVal Contents As PdfContents, ByRef lastline As Double, ByVal node As XmlNode)
        lastline = lastline - 5
        Dim Pic2 As PdfImage = New PdfImage(document, "C:\Solvilix\Rapports\MP_" & num & ".jpg")
        Pic2.SetImageQuality(100) ' Used in case the picture has to be rescaled later to fit in a smaller area
        Dim PicSize2 As SizeD = Pic2.ImageSizeAndDensity(120, 45, 100)
        Contents.SaveGraphicsState()
        Contents.DrawImage(Pic2, 70, lastline - PicSize2.Height - 6, PicSize2.Width, PicSize2.Height)


        Contents.DrawText(ArialNormal, 13, 130, lastline - 5, TextJustify.Center, DrawStyle.Normal, Color.Black, "Graphique moyenne pression en bars")
        drawRect(Contents, 74, lastline - 6, 184.5, lastline)

        Contents.SetColorNonStroking(Color.White)
        Contents.DrawRectangle(10, lastline - 27, 55, 14, PaintOp.Fill)

        drawRect(Contents, 10, lastline - 20, 65, lastline - 13)
        drawRect(Contents, 10, lastline - 27, 65, lastline - 20)
        Contents.DrawText(ArialNormal, 11, 12, lastline - 18, TextJustify.Left, DrawStyle.Normal, Color.Black, "Pression de repos :")
        Contents.DrawText(ArialNormal, 11, 12, lastline - 25, TextJustify.Left, DrawStyle.Normal, Color.Black, "Chute de pression :")
        Contents.DrawText(ArialNormal, 11, 62, lastline - 18, TextJustify.Right, DrawStyle.Normal, Color.Black, node.Attributes("Prep").Value & " b")
        Contents.DrawText(ArialNormal, 11, 62, lastline - 25, TextJustify.Right, DrawStyle.Normal, Color.Black, node.Attributes("ChP").Value & " b")
        Contents.RestoreGraphicsState()
        lastline = lastline - 60
    End Sub


    ''' <summary>
    ''' The bottom-left image is fitted into 100 by 100 and anchored at x 5, y 5. The white strip
    ''' that print draws later masks part of it under the footer text.
    ''' </summary>
    Private Sub drawBouteilles(ByVal document As PdfDocument, ByVal Contents As PdfContents)
        Dim Pic1 As PdfImage = New PdfImage(document, "C:\Solvilix\Data\bouteilles.bmp")
        Pic1.SetImageQuality(100) ' Used in case the picture has to be rescaled later to fit in a smaller area
        Dim PicSize As SizeD = Pic1.ImageSizeAndDensity(100, 100, 100)
        Contents.SaveGraphicsState()
        Contents.DrawImage(Pic1, 5, 5, PicSize.Width, PicSize.Height)
        Contents.RestoreGraphicsState()

    End Sub

End Class
