' Stand-in for the PdfFileWriter library, which the package registry does not serve. Only the
' types and members that PrintReport uses, each handing its work on to PDFsharp. Coordinates are
' in the document's unit with y upward from the bottom of the page, as PdfFileWriter has them.

Public Enum PaperType
    A4
End Enum

Public Enum UnitOfMeasure
    mm
End Enum

Public Enum TextJustify
    Left
    Center
    Right
End Enum

Public Enum DrawStyle
    Normal
End Enum

Public Enum PaintOp
    CloseStroke
    Fill
End Enum

Public Structure SizeD
    Public Width As Double
    Public Height As Double
End Structure

''' <summary>
''' Declared by PrintReport, never drawn.
''' </summary>
Public Class PdfTilingPattern
End Class

Public Class PdfDocument
    Friend ReadOnly Pdf As New PdfSharp.Pdf.PdfDocument
    Friend ReadOnly Landscape As Boolean
    ''' <summary>Points per document unit.</summary>
    Friend ReadOnly Scale As Double

    Public Sub New(paper As PaperType, landscape As Boolean, unit As UnitOfMeasure)
        PdfFont.UseLiberationFonts()
        Me.Landscape = landscape
        Scale = 72 / 25.4
    End Sub

    Public Sub CreateFile(fileName As String)
        Pdf.Save(fileName)
    End Sub
End Class

Public Class PdfPage
    Friend ReadOnly Doc As PdfDocument
    Friend ReadOnly Page As PdfSharp.Pdf.PdfPage

    Public Sub New(document As PdfDocument)
        Doc = document
        Page = document.Pdf.AddPage()
        Page.Size = PdfSharp.PageSize.A4
        If document.Landscape Then Page.Orientation = PdfSharp.PageOrientation.Landscape
    End Sub
End Class

''' <summary>
''' Maps the families PrintReport asks for onto Debian's Liberation fonts.
''' </summary>
Friend Class LiberationFontResolver
    Implements PdfSharp.Fonts.IFontResolver

    Public Function ResolveTypeface(familyName As String, isBold As Boolean, isItalic As Boolean) As PdfSharp.Fonts.FontResolverInfo Implements PdfSharp.Fonts.IFontResolver.ResolveTypeface
        Dim style = If(isBold, "Bold", "") & If(isItalic, "Italic", "")
        Select Case familyName
            Case "Arial"
                Return New PdfSharp.Fonts.FontResolverInfo("LiberationSans-" & If(style = "", "Regular", style))
            Case "Times New Roman"
                Return New PdfSharp.Fonts.FontResolverInfo("LiberationSerif-" & If(style = "", "Regular", style))
            Case Else
                Return New PdfSharp.Fonts.FontResolverInfo("LiberationSans-Bold")
        End Select
    End Function

    Public Function GetFont(faceName As String) As Byte() Implements PdfSharp.Fonts.IFontResolver.GetFont
        Return File.ReadAllBytes("/usr/share/fonts/truetype/liberation/" & faceName & ".ttf")
    End Function
End Class

Public Class PdfFont
    Private ReadOnly Doc As PdfDocument
    Private ReadOnly Family As String
    Private ReadOnly Style As XFontStyleEx
    Private Shared ReadOnly Measure As XGraphics = XGraphics.CreateMeasureContext(New XSize(1000, 1000), XGraphicsUnit.Point, XPageDirection.Downwards)

    Friend Shared Sub UseLiberationFonts()
        If PdfSharp.Fonts.GlobalFontSettings.FontResolver Is Nothing Then PdfSharp.Fonts.GlobalFontSettings.FontResolver = New LiberationFontResolver
    End Sub

    Public Sub New(document As PdfDocument, fontFamilyName As String, fontStyle As System.Drawing.FontStyle, embed As Boolean)
        Doc = document
        Family = fontFamilyName
        Style = CType(fontStyle And (System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), XFontStyleEx)
        ' A font that can't be had fails here, as PrintReport's setFonts expects.
        XFontOf(10)
    End Sub

    Friend Function XFontOf(fontSize As Double) As XFont
        Return New XFont(Family, fontSize, Style)
    End Function

    ''' <summary>
    ''' One of the font's metrics, from design units to the document's unit.
    ''' </summary>
    Private Function Metric(fontSize As Double, pick As Func(Of XFontMetrics, Integer)) As Double
        Dim m = XFontOf(fontSize).Metrics
        Return pick(m) * fontSize / m.UnitsPerEm / Doc.Scale
    End Function

    Public Function Ascent(fontSize As Double) As Double
        Return Metric(fontSize, Function(m) m.Ascent)
    End Function

    Public Function Descent(fontSize As Double) As Double
        Return Metric(fontSize, Function(m) m.Descent)
    End Function

    Public Function LineSpacing(fontSize As Double) As Double
        Return XFontOf(fontSize).GetHeight() / Doc.Scale
    End Function

    Public Function TextWidth(fontSize As Double, text As String) As Double
        Return Measure.MeasureString(text, XFontOf(fontSize)).Width / Doc.Scale
    End Function
End Class

Public Class PdfImage
    Friend ReadOnly Image As XImage

    Public Sub New(document As PdfDocument, imageFileName As String)
        Image = XImage.FromStream(New MemoryStream(File.ReadAllBytes(imageFileName)))
    End Sub

    ''' <summary>
    ''' Nothing to set: PDFsharp embeds JPEG files as they are, without re-encoding.
    ''' </summary>
    Public Sub SetImageQuality(imageQuality As Integer)
    End Sub

    ''' <summary>
    ''' The largest size that fits width x height and keeps the picture's aspect ratio.
    ''' </summary>
    Public Function ImageSizeAndDensity(width As Double, height As Double, density As Double) As SizeD
        Dim ratio = Math.Min(width / Image.PixelWidth, height / Image.PixelHeight)
        Return New SizeD With {.Width = Image.PixelWidth * ratio, .Height = Image.PixelHeight * ratio}
    End Function
End Class

''' <summary>
''' Text runs wrapped within Width when drawn.
''' </summary>
Public Class TextBox
    Friend ReadOnly Width As Double
    Friend ReadOnly Runs As New List(Of Tuple(Of PdfFont, Double, String))

    Public Sub New(boxWidth As Double)
        Width = boxWidth
    End Sub

    Public Sub Clear()
        Runs.Clear()
    End Sub

    Public Sub AddText(font As PdfFont, fontSize As Double, text As String)
        Runs.Add(Tuple.Create(font, fontSize, text))
    End Sub
End Class

Public Class PdfContents
    Private ReadOnly Doc As PdfDocument
    Private ReadOnly G As XGraphics
    Private ReadOnly PageHeight As Double
    Private Stroke As XColor = XColors.Black
    Private NonStroke As XColor = XColors.Black
    Private LineWidth As Double = 1
    Private ReadOnly States As New Stack(Of Tuple(Of XGraphicsState, XColor, XColor, Double))

    Public Sub New(page As PdfPage)
        Doc = page.Doc
        G = XGraphics.FromPdfPage(page.Page)
        PageHeight = page.Page.Height.Point
    End Sub

    Private Function X(posX As Double) As Double
        Return posX * Doc.Scale
    End Function

    Private Function Y(posY As Double) As Double
        Return PageHeight - posY * Doc.Scale
    End Function

    Private Shared Function XColorOf(c As System.Drawing.Color) As XColor
        Return XColor.FromArgb(c.A, c.R, c.G, c.B)
    End Function

    Private Function Pen() As XPen
        Return New XPen(Stroke, LineWidth * Doc.Scale)
    End Function

    Public Sub SetLineWidth(width As Double)
        LineWidth = width
    End Sub

    Public Sub SetColorStroking(color As System.Drawing.Color)
        Stroke = XColorOf(color)
    End Sub

    Public Sub SetColorNonStroking(color As System.Drawing.Color)
        NonStroke = XColorOf(color)
    End Sub

    Public Sub SaveGraphicsState()
        States.Push(Tuple.Create(G.Save(), Stroke, NonStroke, LineWidth))
    End Sub

    Public Sub RestoreGraphicsState()
        Dim s = States.Pop()
        G.Restore(s.Item1)
        Stroke = s.Item2
        NonStroke = s.Item3
        LineWidth = s.Item4
    End Sub

    ''' <summary>
    ''' Moves the origin by (originX, originY) in the document's unit.
    ''' </summary>
    Public Sub Translate(originX As Double, originY As Double)
        G.TranslateTransform(originX * Doc.Scale, -originY * Doc.Scale)
    End Sub

    Public Sub DrawLine(x1 As Double, y1 As Double, x2 As Double, y2 As Double)
        G.DrawLine(Pen(), X(x1), Y(y1), X(x2), Y(y2))
    End Sub

    ''' <summary>
    ''' (originX, originY) is the bottom left corner.
    ''' </summary>
    Public Sub DrawRectangle(originX As Double, originY As Double, width As Double, height As Double, op As PaintOp)
        Dim r As New XRect(New XPoint(X(originX), Y(originY)), New XPoint(X(originX + width), Y(originY + height)))
        If op = PaintOp.Fill Then
            G.DrawRectangle(New XSolidBrush(NonStroke), r)
        Else
            G.DrawRectangle(Pen(), r)
        End If
    End Sub

    Public Sub DrawImage(image As PdfImage, originX As Double, originY As Double, width As Double, height As Double)
        G.DrawImage(image.Image, X(originX), Y(originY + height), width * Doc.Scale, height * Doc.Scale)
    End Sub

    ''' <summary>
    ''' Draws text on the baseline posY; justify anchors its left end, centre or right end at posX.
    ''' </summary>
    Public Sub DrawText(font As PdfFont, fontSize As Double, posX As Double, posY As Double, justify As TextJustify, style As DrawStyle, color As System.Drawing.Color, text As String)
        Dim format = If(justify = TextJustify.Center, XStringFormats.BaseLineCenter, If(justify = TextJustify.Right, XStringFormats.BaseLineRight, XStringFormats.BaseLineLeft))
        G.DrawString(text, font.XFontOf(fontSize), New XSolidBrush(XColorOf(color)), X(posX), Y(posY), format)
    End Sub

    Public Sub DrawText(font As PdfFont, fontSize As Double, posX As Double, posY As Double, justify As TextJustify, text As String)
        DrawText(font, fontSize, posX, posY, justify, DrawStyle.Normal, System.Drawing.Color.Black, text)
    End Sub

    Public Sub DrawText(font As PdfFont, fontSize As Double, posX As Double, posY As Double, text As String)
        DrawText(font, fontSize, posX, posY, TextJustify.Left, text)
    End Sub

    ''' <summary>
    ''' Draws the box's words from line lineNo on, wrapped within its width, the first line's top at
    ''' posYTop, stopping above posYBottom. posYTop comes back below the last line drawn; returns
    ''' the number of the next line.
    ''' </summary>
    Public Function DrawText(posX As Double, ByRef posYTop As Double, posYBottom As Double, lineNo As Integer, box As TextBox) As Integer
        Dim line = 0
        Dim lineX = 0.0
        For Each run In box.Runs
            Dim font = run.Item1, size = run.Item2
            For Each word In run.Item3.Split(" "c)
                Dim w = font.TextWidth(size, word & " ")
                If lineX > 0 AndAlso lineX + w > box.Width Then
                    If line >= lineNo Then posYTop -= font.LineSpacing(size)
                    line += 1
                    lineX = 0
                End If
                If line >= lineNo Then
                    If posYTop - font.LineSpacing(size) < posYBottom Then Return line
                    DrawText(font, size, posX + lineX, posYTop - font.Ascent(size), word)
                End If
                lineX += w
            Next
        Next
        If lineX > 0 AndAlso line >= lineNo Then posYTop -= box.Runs.Last().Item1.LineSpacing(box.Runs.Last().Item2)
        Return line + 1
    End Function
End Class
