' Stand-in for the DocX Word-document library (namespace Novacode): the members the program
' calls, kept as an Open XML body in memory and written as a real .docx by Save.
Imports W = DocumentFormat.OpenXml.Wordprocessing
Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Packaging
Imports A = DocumentFormat.OpenXml.Drawing
Imports DW = DocumentFormat.OpenXml.Drawing.Wordprocessing
Imports PIC = DocumentFormat.OpenXml.Drawing.Pictures

Namespace Novacode

    Public Enum Alignment
        left
        center
        right
    End Enum

    Public Enum TableDesign
        None
        TableGrid
    End Enum

    Public Enum AutoFit
        Window
    End Enum

    ' Run formatting; unset members leave Word's default.
    Public Class Formatting
        Public Property Size As Double?
        Public Property Bold As Boolean
        Public Property Italic As Boolean
        Public Property FontColor As Color = Color.Empty
        Public Property FontFamily As String

        Friend Function ToRunProperties() As W.RunProperties
            Dim rp As New W.RunProperties()
            If Not String.IsNullOrEmpty(FontFamily) Then rp.Append(New W.RunFonts() With {.Ascii = FontFamily, .HighAnsi = FontFamily, .ComplexScript = FontFamily})
            If Bold Then rp.Append(New W.Bold())
            If Italic Then rp.Append(New W.Italic())
            If Not FontColor.IsEmpty Then rp.Append(New W.Color() With {.Val = Hex(FontColor)})
            If Size.HasValue Then rp.Append(New W.FontSize() With {.Val = CInt(Size.Value * 2).ToString()})
            Return rp
        End Function

        Friend Shared Function Hex(c As Color) As String
            Return c.R.ToString("X2") & c.G.ToString("X2") & c.B.ToString("X2")
        End Function
    End Class

    Public Class DocX
        Implements IDisposable

        Private ReadOnly path As String
        Private ReadOnly body As New W.Body()
        Private ReadOnly images As New List(Of Image)

        Private Sub New(path As String)
            Me.path = path
        End Sub

        ' Nothing is written until Save.
        Public Shared Function Create(path As String) As DocX
            Return New DocX(path)
        End Function

        ' Appends a paragraph at the end of the document.
        Public Function InsertParagraph(Optional text As String = "", Optional trackChanges As Boolean = False, Optional formatting As Formatting = Nothing) As Paragraph
            Dim p As New Paragraph(body.AppendChild(New W.Paragraph()))
            If Not String.IsNullOrEmpty(text) Then p.InsertText(text, trackChanges, formatting)
            Return p
        End Function

        ' The image (PNG or JPEG data) is stored with the document; CreatePicture places it.
        Public Function AddImage(stream As IO.Stream) As Image
            Dim ms As New IO.MemoryStream()
            stream.CopyTo(ms)
            Dim img As New Image(ms.ToArray(), "rIdImg" & (images.Count + 1))
            images.Add(img)
            Return img
        End Function

        Public Sub Save()
            Dim b = CType(body.CloneNode(True), W.Body)
            If TypeOf b.LastChild Is W.Table Then b.AppendChild(New W.Paragraph())
            Using pkg = WordprocessingDocument.Create(path, WordprocessingDocumentType.Document)
                Dim main = pkg.AddMainDocumentPart()
                main.Document = New W.Document(b)
                For Each img In images
                    Dim png = img.Bytes.Length > 1 AndAlso img.Bytes(0) = &H89
                    main.AddImagePart(If(png, ImagePartType.Png, ImagePartType.Jpeg), img.Id).FeedData(New IO.MemoryStream(img.Bytes))
                Next
            End Using
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class Paragraph
        Friend ReadOnly Xml As W.Paragraph

        Friend Sub New(xml As W.Paragraph)
            Me.Xml = xml
        End Sub

        Public WriteOnly Property Alignment As Alignment
            Set(value As Alignment)
                If Xml.ParagraphProperties Is Nothing Then Xml.PrependChild(New W.ParagraphProperties())
                Xml.ParagraphProperties.Justification = New W.Justification() With {.Val = If(value = Novacode.Alignment.center, W.JustificationValues.Center, If(value = Novacode.Alignment.right, W.JustificationValues.Right, W.JustificationValues.Left))}
            End Set
        End Property

        ' Appends the text as one run; a tab becomes a tab stop, a line end a line break. NUL
        ' characters, which the file format cannot hold, are dropped.
        Public Sub InsertText(text As String, Optional trackChanges As Boolean = False, Optional formatting As Formatting = Nothing)
            ' The trackChanges flag is ignored here and the text goes in as plain content, whereas
            ' DocX records it as a tracked insertion when the flag is true.
            Dim r As New W.Run()
            If formatting IsNot Nothing Then r.Append(formatting.ToRunProperties())
            Dim lines = text.Replace(ChrW(0), "").Replace(vbCrLf, vbLf).Replace(vbCr, vbLf).Split(CChar(vbLf))
            For i = 0 To lines.Length - 1
                If i > 0 Then r.Append(New W.Break())
                Dim parts = lines(i).Split(CChar(vbTab))
                For j = 0 To parts.Length - 1
                    If j > 0 Then r.Append(New W.TabChar())
                    If parts(j) <> "" Then r.Append(New W.Text(parts(j)) With {.Space = SpaceProcessingModeValues.Preserve})
                Next
            Next
            Xml.Append(r)
        End Sub

        Public Sub Remove(trackChanges As Boolean)
            ' The trackChanges flag is ignored here and the paragraph is removed outright, whereas
            ' DocX marks it as a tracked deletion when the flag is true.
            Xml.Remove()
        End Sub

        Public Sub InsertPageBreakAfterSelf()
            Xml.InsertAfterSelf(New W.Paragraph(New W.Run(New W.Break() With {.Type = W.BreakValues.Page})))
        End Sub

        ' Appends the picture inline, at its size.
        Public Function AppendPicture(picture As Picture) As Paragraph
            Dim cx = picture.Width * 9525L, cy = picture.Height * 9525L ' pixels at 96 dpi in EMU
            Dim pic As New PIC.Picture(
                New PIC.NonVisualPictureProperties(New PIC.NonVisualDrawingProperties() With {.Id = 0UI, .Name = picture.Image.Id}, New PIC.NonVisualPictureDrawingProperties()),
                New PIC.BlipFill(New A.Blip() With {.Embed = picture.Image.Id}, New A.Stretch(New A.FillRectangle())),
                New PIC.ShapeProperties(New A.Transform2D(New A.Offset() With {.X = 0, .Y = 0}, New A.Extents() With {.Cx = cx, .Cy = cy}), New A.PresetGeometry(New A.AdjustValueList()) With {.Preset = A.ShapeTypeValues.Rectangle}))
            Dim inl As New DW.Inline(New DW.Extent() With {.Cx = cx, .Cy = cy}, New DW.DocProperties() With {.Id = CUInt(picture.Image.Id.Substring(6)), .Name = picture.Image.Id},
                New A.Graphic(New A.GraphicData(pic) With {.Uri = "http://schemas.openxmlformats.org/drawingml/2006/picture"}))
            Xml.Append(New W.Run(New W.Drawing(inl)))
            Return Me
        End Function

        Public Function InsertTableAfterSelf(rowCount As Integer, columnCount As Integer) As Table
            Dim grid As New W.TableGrid()
            Dim t As New W.Table(New W.TableProperties(New W.TableWidth() With {.Type = W.TableWidthUnitValues.Auto, .Width = "0"}), grid)
            For c = 1 To columnCount
                grid.Append(New W.GridColumn() With {.Width = (Table.TextWidth \ columnCount).ToString()})
            Next
            For r = 1 To rowCount
                Dim tr = t.AppendChild(New W.TableRow())
                For c = 1 To columnCount
                    tr.Append(New W.TableCell(New W.TableCellProperties(New W.TableCellWidth() With {.Type = W.TableWidthUnitValues.Pct, .Width = (5000 \ columnCount).ToString()}), New W.Paragraph()))
                Next
            Next
            Xml.InsertAfterSelf(t)
            Return New Table(t) With {.Design = TableDesign.TableGrid}
        End Function
    End Class

    Public Class Table
        Friend Const TextWidth As Integer = 9360 ' twips between default margins
        Private ReadOnly xml As W.Table

        Friend Sub New(xml As W.Table)
            Me.xml = xml
        End Sub

        Public ReadOnly Property Rows As List(Of Row)
            Get
                Return xml.Elements(Of W.TableRow)().Select(Function(r) New Row(r)).ToList()
            End Get
        End Property

        ' The widths are relative: each column gets its share of the sum, e.g. {25, 55, 20}.
        Public Sub SetWidths(widths As Single())
            Dim sum = widths.Sum()
            Dim cols = xml.GetFirstChild(Of W.TableGrid)().Elements(Of W.GridColumn)().ToList()
            For i = 0 To System.Math.Min(widths.Length, cols.Count) - 1
                cols(i).Width = CInt(widths(i) / sum * TextWidth).ToString()
            Next
            For Each tr In xml.Elements(Of W.TableRow)()
                Dim i = 0
                For Each tc In tr.Elements(Of W.TableCell)()
                    Dim span = If(tc.TableCellProperties.GridSpan Is Nothing, 1, tc.TableCellProperties.GridSpan.Val.Value)
                    Dim share = 0.0F
                    For k = i To System.Math.Min(i + span, widths.Length) - 1
                        share += widths(k)
                    Next
                    tc.TableCellProperties.TableCellWidth = New W.TableCellWidth() With {.Type = W.TableWidthUnitValues.Pct, .Width = CInt(share / sum * 5000).ToString()}
                    i += span
                Next
            Next
        End Sub

        ' None: no borders; TableGrid: single lines around and between all cells.
        Public WriteOnly Property Design As TableDesign
            Set(value As TableDesign)
                ' The borders are written into the table's own properties here, whereas DocX
                ' applies the design by naming a table style.
                Dim v = If(value = TableDesign.None, W.BorderValues.None, W.BorderValues.Single)
                Dim sz As UInteger = If(value = TableDesign.None, 0UI, 4UI)
                xml.GetFirstChild(Of W.TableProperties)().TableBorders = New W.TableBorders(
                    New W.TopBorder() With {.Val = v, .Size = sz}, New W.LeftBorder() With {.Val = v, .Size = sz},
                    New W.BottomBorder() With {.Val = v, .Size = sz}, New W.RightBorder() With {.Val = v, .Size = sz},
                    New W.InsideHorizontalBorder() With {.Val = v, .Size = sz}, New W.InsideVerticalBorder() With {.Val = v, .Size = sz})
            End Set
        End Property

        ' Window: the table spans the full width between the margins.
        Public WriteOnly Property AutoFit As AutoFit
            Set(value As AutoFit)
                xml.GetFirstChild(Of W.TableProperties)().TableWidth = New W.TableWidth() With {.Type = W.TableWidthUnitValues.Pct, .Width = "5000"}
            End Set
        End Property

        ' A row after the last one, with a cell for each column of the table.
        Public Function InsertRow() As Row
            Dim tr = xml.AppendChild(New W.TableRow())
            For Each gc In xml.GetFirstChild(Of W.TableGrid)().Elements(Of W.GridColumn)()
                tr.Append(New W.TableCell(New W.TableCellProperties(New W.TableCellWidth() With {.Type = W.TableWidthUnitValues.Pct, .Width = (CInt(gc.Width.Value) * 5000 \ TextWidth).ToString()}), New W.Paragraph()))
            Next
            Return New Row(tr)
        End Function

        Public Function InsertParagraphAfterSelf(text As String) As Paragraph
            Dim p As New Paragraph(xml.InsertAfterSelf(New W.Paragraph()))
            If Not String.IsNullOrEmpty(text) Then p.InsertText(text)
            Return p
        End Function
    End Class

    Public Class Row
        Private ReadOnly xml As W.TableRow

        Friend Sub New(xml As W.TableRow)
            Me.xml = xml
        End Sub

        Public ReadOnly Property Cells As List(Of Cell)
            Get
                Return xml.Elements(Of W.TableCell)().Select(Function(c) New Cell(c)).ToList()
            End Get
        End Property

        ' All paragraphs of all cells of the row, in order.
        Public ReadOnly Property Paragraphs As List(Of Paragraph)
            Get
                Return xml.Descendants(Of W.Paragraph)().Select(Function(p) New Paragraph(p)).ToList()
            End Get
        End Property

        ' Joins cells startIndex..endIndex into the first one, which keeps all their paragraphs.
        Public Sub MergeCells(startIndex As Integer, endIndex As Integer)
            Dim cs = xml.Elements(Of W.TableCell)().ToList()
            Dim first = cs(startIndex)
            Dim span = 0, pct = 0
            For i = startIndex To endIndex
                Dim pr = cs(i).TableCellProperties
                span += If(pr.GridSpan Is Nothing, 1, pr.GridSpan.Val.Value)
                pct += CInt(pr.TableCellWidth.Width.Value)
                If i > startIndex Then
                    For Each p In cs(i).Elements(Of W.Paragraph)().ToList()
                        p.Remove()
                        first.Append(p)
                    Next
                    cs(i).Remove()
                End If
            Next
            first.TableCellProperties.GridSpan = New W.GridSpan() With {.Val = span}
            first.TableCellProperties.TableCellWidth.Width = pct.ToString()
        End Sub
    End Class

    Public Class Cell
        Private ReadOnly xml As W.TableCell

        Friend Sub New(xml As W.TableCell)
            Me.xml = xml
        End Sub

        Public ReadOnly Property Paragraphs As List(Of Paragraph)
            Get
                Return xml.Elements(Of W.Paragraph)().Select(Function(p) New Paragraph(p)).ToList()
            End Get
        End Property

        Public WriteOnly Property FillColor As Color
            Set(value As Color)
                xml.TableCellProperties.Shading = New W.Shading() With {.Val = W.ShadingPatternValues.Clear, .Color = "auto", .Fill = Formatting.Hex(value)}
            End Set
        End Property
    End Class

    Public Class Image
        Friend ReadOnly Bytes As Byte(), Id As String

        Friend Sub New(bytes As Byte(), id As String)
            Me.Bytes = bytes : Me.Id = id
        End Sub

        ' Height and width in pixels (96 per inch).
        Public Function CreatePicture(height As Integer, width As Integer) As Picture
            Return New Picture With {.Image = Me, .Height = height, .Width = width}
        End Function
    End Class

    Public Class Picture
        Friend Image As Image, Height, Width As Integer
    End Class

End Namespace
