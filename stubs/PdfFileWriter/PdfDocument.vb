' Stand-in for the PdfFileWriter library (documents, pages, drawing, fonts, images, links), written
' from its callers in src; it writes real PDF through PdfSharpCore. Coordinates are in the
' document's unit (inches), origin at the bottom left of the page, y upwards; font sizes in points.
Imports PdfSharpCore.Drawing
Imports PS = PdfSharpCore.Pdf

Namespace PdfFileWriter

    Public Enum PaperType
        A4
    End Enum

    Public Enum UnitOfMeasure
        Inch
    End Enum

    Public Enum DrawStyle
        Normal
        Underline
    End Enum

    ' The value is the fraction of the text width that lies left of the given x, in halves.
    Public Enum TextJustify
        Left
        Center
        Right
    End Enum

    Public Enum TextBoxJustify
        Left
        Center
    End Enum

    Public Enum PaintOp
        Stroke
    End Enum

    ' Unset (0): an opaque image is stored as JPEG at PdfImageControl.ImageQuality; IndexedImage
    ' (and any image with alpha) is stored lossless.
    Public Enum SaveImageAs
        IndexedImage = 1
    End Enum

    Public Enum LocMarkerScope
        LocalDest
    End Enum

    Public Enum DestFit
        Fit
        FitB
    End Enum

    Public Class PdfRectangle
        Public Left, Bottom, Right, Top As Double

        ' Two values: a margin, horizontal (left and right) and vertical (bottom and top).
        Public Sub New(horizontal As Double, vertical As Double)
            Me.New(horizontal, vertical, horizontal, vertical)
        End Sub

        Public Sub New(left As Double, bottom As Double, right As Double, top As Double)
            Me.Left = left : Me.Bottom = bottom : Me.Right = right : Me.Top = top
        End Sub
    End Class

    Public Class PdfBookmark
    End Class

    Public Class PdfDocument
        Friend ReadOnly Doc As New PS.PdfDocument()
        Friend ReadOnly Pages As New List(Of PdfPage)
        Friend ReadOnly Markers As New Dictionary(Of String, PdfPage)
        Friend ReadOnly Links As New List(Of Tuple(Of PdfPage, String, PdfRectangle))
        Friend ReadOnly Scale As Double = 72 ' points per inch, the only unit used
        Friend ReadOnly PageW As Double = 595.28, PageH As Double = 841.89 ' A4 in points
        Private ReadOnly FileName As String

        Public Sub New(paper As PaperType, landscape As Boolean, unit As UnitOfMeasure, fileName As String)
            If landscape Then
                PageW = 841.89 : PageH = 595.28
            End If
            Me.FileName = fileName
        End Sub

        Public ReadOnly Property PageCount As Integer
            Get
                Return Pages.Count
            End Get
        End Property

        Public Function GetPage(index As Integer) As PdfPage
            Return Pages(index)
        End Function

        Public Function GetBookmarksRoot() As PdfBookmark
            Return New PdfBookmark()
        End Function

        ' Links to location markers are resolved here, when every page and marker exists.
        Public Sub CreateFile()
            For Each l In Links
                Dim target As PdfPage = Nothing
                If Markers.TryGetValue(l.Item2, target) Then
                    l.Item1.P.AddDocumentLink(l.Item1.Rect(l.Item3), Pages.IndexOf(target) + 1)
                End If
            Next
            For Each p In Pages
                p.Close()
            Next
            Doc.Save(FileName)
        End Sub
    End Class

    Public Class PdfInfo
        Private Info As PS.PdfDocumentInformation

        Public Shared Function CreatePdfInfo(document As PdfDocument) As PdfInfo
            Return New PdfInfo With {.Info = document.Doc.Info}
        End Function

        Public Sub Title(text As String)
            Info.Title = text
        End Sub

        Public Sub Author(text As String)
            Info.Author = text
        End Sub

        Public Sub Subject(text As String)
            Info.Subject = text
        End Sub
    End Class

    Public Class PdfPage
        Friend ReadOnly Doc As PdfDocument
        Friend ReadOnly P As PS.PdfPage
        Friend Contents As PdfContents
        Private Gfx As XGraphics

        Public Sub New(document As PdfDocument)
            Doc = document
            P = document.Doc.AddPage()
            P.Width = XUnit.FromPoint(document.PageW)
            P.Height = XUnit.FromPoint(document.PageH)
            document.Pages.Add(Me)
        End Sub

        ' One drawing surface per page, open until the file is written.
        Friend ReadOnly Property G As XGraphics
            Get
                If Gfx Is Nothing Then Gfx = XGraphics.FromPdfPage(P)
                Return Gfx
            End Get
        End Property

        Friend Sub Close()
            If Gfx IsNot Nothing Then Gfx.Dispose()
            Gfx = Nothing
        End Sub

        ' Document units (bottom-left origin) to the drawing surface (points, top-left origin).
        Friend Function X(v As Double) As Double
            Return v * Doc.Scale
        End Function

        Friend Function Y(v As Double) As Double
            Return Doc.PageH - v * Doc.Scale
        End Function

        ' Annotation rectangles are in points from the bottom left, as in the PDF file.
        Friend Function Rect(r As PdfRectangle) As PS.PdfRectangle
            Dim s = Doc.Scale
            Return New PS.PdfRectangle(New XPoint(r.Left * s, r.Bottom * s), New XPoint(r.Right * s, r.Top * s))
        End Function

        Friend Sub WebLink(left As Double, bottom As Double, right As Double, top As Double, url As String)
            P.AddWebLink(Rect(New PdfRectangle(left, bottom, right, top)), url)
        End Sub

        Public ReadOnly Property PageSize As SizeF
            Get
                Return New SizeF(CSng(Doc.PageW / Doc.Scale), CSng(Doc.PageH / Doc.Scale))
            End Get
        End Property

        Public Function GetCurrentContents() As PdfContents
            If Contents Is Nothing Then Contents = New PdfContents(Me)
            Return Contents
        End Function

        ' The page becomes the target of links with this name; scope, fit and side values do not matter here.
        Public Sub AddLocationMarker(name As String, scope As LocMarkerScope, fit As DestFit, sideValues As Double())
            Doc.Markers(name) = Me
        End Sub

        Public Sub AddLinkAction(markerName As String, area As PdfRectangle)
            Doc.Links.Add(Tuple.Create(Me, markerName, area))
        End Sub
    End Class

    Public Class PdfContents
        Private ReadOnly Page As PdfPage
        Private Pen As New XPen(XColors.Black, 1)
        Private ReadOnly States As New Stack(Of Tuple(Of XGraphicsState, XPen))

        Public Sub New(page As PdfPage)
            Me.Page = page
            page.Contents = Me
        End Sub

        Private Function S(v As Double) As Double
            Return v * Page.Doc.Scale
        End Function

        ' y is the baseline.
        Public Sub DrawText(font As PdfFont, fontSize As Double, x As Double, y As Double, justify As TextJustify, style As DrawStyle, color As Color, text As String)
            Dim f = font.XF(fontSize, style)
            Dim w = PdfFont.Measure.MeasureString(text, f).Width
            Page.G.DrawString(text, f, New XSolidBrush(XColor.FromArgb(color.ToArgb())), Page.X(x) - w * justify / 2, Page.Y(y))
        End Sub

        ' Draws the text box lines from yTop down, while they stay above yBottom; yTop ends below the
        ' last line drawn. Returns the number of the next line to draw (the count when all are drawn).
        Public Function DrawText(x As Double, ByRef yTop As Double, yBottom As Double, lineNo As Integer, lineExtraSpace As Double, parExtraSpace As Double, justify As TextBoxJustify, box As TextBox, page As PdfPage) As Integer
            Return box.Draw(Me, x, yTop, yBottom, lineNo, lineExtraSpace, parExtraSpace, If(justify = TextBoxJustify.Center, 0.5, 0), page)
        End Function

        ' The text is drawn blue and underlined, with a link annotation over it.
        Public Sub DrawWebLink(page As PdfPage, font As PdfFont, fontSize As Double, x As Double, y As Double, text As String, url As String)
            DrawText(font, fontSize, x, y, TextJustify.Left, DrawStyle.Underline, Color.Blue, text)
            page.WebLink(x, y - font.Descent(fontSize), x + font.TextWidth(fontSize, text), y - font.Descent(fontSize) + font.LineSpacing(fontSize), url)
        End Sub

        Public Sub DrawImage(image As PdfImage, x As Double, y As Double, width As Double, height As Double)
            Page.G.DrawImage(image.X, Page.X(x), Page.Y(y + height), S(width), S(height))
        End Sub

        Public Sub SetLineWidth(width As Double)
            Pen = New XPen(Pen.Color, S(width))
        End Sub

        Public Sub SetColorStroking(color As Color)
            Pen = New XPen(XColor.FromArgb(color.ToArgb()), Pen.Width)
        End Sub

        Public Sub DrawRectangle(x As Double, y As Double, width As Double, height As Double, op As PaintOp)
            Page.G.DrawRectangle(Pen, Page.X(x), Page.Y(y + height), S(width), S(height))
        End Sub

        ' A table cell: filled unless the colour is empty, framed by a thin black line.
        Friend Sub Cell(fill As Color, x As Double, y As Double, width As Double, height As Double)
            Dim brush = If(fill.IsEmpty, Nothing, New XSolidBrush(XColor.FromArgb(fill.ToArgb())))
            Page.G.DrawRectangle(New XPen(XColors.Black, 0.5), brush, Page.X(x), Page.Y(y + height), S(width), S(height))
        End Sub

        Public Sub SaveGraphicsState()
            States.Push(Tuple.Create(Page.G.Save(), Pen))
        End Sub

        Public Sub RestoreGraphicsState()
            Dim st = States.Pop()
            Page.G.Restore(st.Item1)
            Pen = st.Item2
        End Sub

        ' Moves the origin to (x, y), then scales and rotates (radians, counterclockwise), all in page
        ' terms. The page flip is applied on both sides, so later coordinates convert as usual.
        Public Sub TranslateScaleRotate(x As Double, y As Double, scaleX As Double, scaleY As Double, angle As Double)
            Dim c = Math.Cos(angle), sn = Math.Sin(angle)
            Dim flip As New XMatrix(1, 0, 0, -1, 0, Page.Doc.PageH)
            Dim m As New XMatrix(scaleX * c, scaleX * sn, -scaleY * sn, scaleY * c, S(x), S(y))
            Page.G.MultiplyTransform(flip * m * flip, XMatrixOrder.Prepend)
        End Sub
    End Class

    Public Class PdfFont
        Friend Shared ReadOnly Measure As XGraphics = XGraphics.CreateMeasureContext(New XSize(2000, 2000), XGraphicsUnit.Point, XPageDirection.Downwards)
        Private Doc As PdfDocument
        Private Family As String
        Private Style As XFontStyle
        Private ReadOnly Cache As New Dictionary(Of String, XFont)

        ' Families missing on the machine (Arial under Mono on Linux) fall back to DejaVu Sans.
        Public Shared Function CreatePdfFont(document As PdfDocument, fontFamilyName As String, fontStyle As FontStyle, embed As Boolean) As PdfFont
            Dim known = New PdfSharpCore.Utils.FontResolver() With {.NullIfFontNotFound = True}.ResolveTypeface(fontFamilyName, False, False) IsNot Nothing
            Return New PdfFont With {.Doc = document, .Family = If(known, fontFamilyName, "DejaVu Sans"), .Style = CType(fontStyle And (FontStyle.Bold Or FontStyle.Italic), XFontStyle)}
        End Function

        Friend Function XF(size As Double, Optional ds As DrawStyle = DrawStyle.Normal) As XFont
            Dim key = size & "/" & ds
            Dim f As XFont = Nothing
            If Not Cache.TryGetValue(key, f) Then
                f = New XFont(Family, size, Style Or If(ds = DrawStyle.Underline, XFontStyle.Underline, XFontStyle.Regular), New XPdfFontOptions(PS.PdfFontEncoding.Unicode))
                Cache(key) = f
            End If
            Return f
        End Function

        Public Function LineSpacing(fontSize As Double) As Double
            Return XF(fontSize).GetHeight() / Doc.Scale
        End Function

        Public Function Descent(fontSize As Double) As Double
            Dim m = XF(fontSize).Metrics
            Return Math.Abs(m.Descent) * fontSize / m.UnitsPerEm / Doc.Scale
        End Function

        Public Function TextWidth(fontSize As Double, text As String) As Double
            Return Measure.MeasureString(text, XF(fontSize)).Width / Doc.Scale
        End Function
    End Class

    Public Class PdfImageControl
        Public Property ImageQuality As Integer = 75
        Public Property SaveAs As SaveImageAs
    End Class

    ' The image is copied at once, so the caller may dispose its bitmap before the file is written.
    Public Class PdfImage
        Implements IDisposable
        Friend ReadOnly X As XImage

        Shared Sub New()
            MigraDocCore.DocumentObjectModel.MigraDoc.DocumentObjectModel.Shapes.ImageSource.ImageSourceImpl = New PdfSharpCore.Utils.ImageSharpImageSource(Of SixLabors.ImageSharp.PixelFormats.Rgba32)()
        End Sub

        Public Sub New(document As PdfDocument, image As Image, control As PdfImageControl)
            Dim ms As New IO.MemoryStream()
            If control.SaveAs = SaveImageAs.IndexedImage OrElse Drawing.Image.IsAlphaPixelFormat(image.PixelFormat) Then
                image.Save(ms, Imaging.ImageFormat.Png)
            Else
                Dim q As New Imaging.EncoderParameters(1)
                q.Param(0) = New Imaging.EncoderParameter(Imaging.Encoder.Quality, CLng(control.ImageQuality))
                image.Save(ms, Imaging.ImageCodecInfo.GetImageEncoders().First(Function(c) c.FormatID = Imaging.ImageFormat.Jpeg.Guid), q)
            End If
            Dim bytes = ms.ToArray()
            ' The name must be unique: images of the same name are stored once.
            X = XImage.FromImageSource(MigraDocCore.DocumentObjectModel.MigraDoc.DocumentObjectModel.Shapes.ImageSource.FromStream(Guid.NewGuid().ToString(), Function() New IO.MemoryStream(bytes), control.ImageQuality))
        End Sub

        ' The image data stay until the file is written.
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace
