' Stand-in for the SpreadsheetLight library: the members the program calls, writing a real .xlsx
' (sheets, text, numbers, formulas, styles, widths, heights, merges, pictures) through DocumentFormat.OpenXml.
Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Spreadsheet
Imports SD = System.Drawing
Imports A = DocumentFormat.OpenXml.Drawing
Imports Xdr = DocumentFormat.OpenXml.Drawing.Spreadsheet

Namespace SpreadsheetLight

    Public Enum SLThemeColorIndexValues
        Accent5Color
    End Enum

    Public Class SLFont
        Friend FontName As String = "Calibri"
        Public FontSize As Double = 11
        Public Bold As Boolean
        Public FontColor As SD.Color
        Friend Function Copy() As SLFont
            Return DirectCast(MemberwiseClone(), SLFont)
        End Function
    End Class

    Public Class SLAlignment
        Public Horizontal As HorizontalAlignmentValues?
        Public Vertical As VerticalAlignmentValues?
        Public WrapText As Boolean
        Friend Function Copy() As SLAlignment
            Return DirectCast(MemberwiseClone(), SLAlignment)
        End Function
    End Class

    Public Class SLBorder
        ' Sides in the order of the file: left, right, top, bottom. Colours are ARGB hex.
        Friend Styles(3) As BorderStyleValues, Colors(3) As String
        Public Sub SetLeftBorder(style As BorderStyleValues, color As SD.Color)
            SetSide(0, style, color)
        End Sub
        Public Sub SetRightBorder(style As BorderStyleValues, color As SD.Color)
            SetSide(1, style, color)
        End Sub
        Public Sub SetTopBorder(style As BorderStyleValues, color As SD.Color)
            SetSide(2, style, color)
        End Sub
        Public Sub SetBottomBorder(style As BorderStyleValues, color As SD.Color)
            SetSide(3, style, color)
        End Sub
        ''' <summary>
        ''' The theme colour argument is ignored, so every side set this way gets the fixed RGB
        ''' colour that Theme returns, whereas SpreadsheetLight writes the given theme colour and
        ''' its tint into the border.
        ''' </summary>
        Public Sub SetLeftBorder(style As BorderStyleValues, color As SLThemeColorIndexValues, tint As Double)
            SetSide(0, style, Theme(tint))
        End Sub
        Public Sub SetRightBorder(style As BorderStyleValues, color As SLThemeColorIndexValues, tint As Double)
            SetSide(1, style, Theme(tint))
        End Sub
        Public Sub SetTopBorder(style As BorderStyleValues, color As SLThemeColorIndexValues, tint As Double)
            SetSide(2, style, Theme(tint))
        End Sub
        Public Sub SetBottomBorder(style As BorderStyleValues, color As SLThemeColorIndexValues, tint As Double)
            SetSide(3, style, Theme(tint))
        End Sub
        Private Sub SetSide(i As Integer, style As BorderStyleValues, color As SD.Color)
            Styles(i) = style
            Colors(i) = color.ToArgb().ToString("X8")
        End Sub
        ' Accent 5 of the default theme (#4472C4), darkened (tint < 0) or lightened (tint > 0).
        Private Shared Function Theme(tint As Double) As SD.Color
            ' The tint is applied to each RGB channel in a straight line: tint -0.25 turns &H44
            ' (68) into 51. Excel applies a theme tint to the colour's luminance instead, so
            ' shades can differ slightly from a real theme border.
            Dim t = Function(v As Integer) CInt(If(tint < 0, v * (1 + tint), v + (255 - v) * tint))
            Return SD.Color.FromArgb(t(&H44), t(&H72), t(&HC4))
        End Function
        Friend Function Copy() As SLBorder
            Dim b = DirectCast(MemberwiseClone(), SLBorder)
            b.Styles = DirectCast(Styles.Clone(), BorderStyleValues())
            b.Colors = DirectCast(Colors.Clone(), String())
            Return b
        End Function
    End Class

    Public Class SLFill
        Friend Pattern As PatternValues, Fg, Bg As String
        Public Sub SetPattern(pattern As PatternValues, foreground As SD.Color, background As SD.Color)
            Me.Pattern = pattern
            Fg = foreground.ToArgb().ToString("X8")
            Bg = background.ToArgb().ToString("X8")
        End Sub
        Friend Function Copy() As SLFill
            Return DirectCast(MemberwiseClone(), SLFill)
        End Function
    End Class

    Public Class SLStyle
        Public Font As New SLFont, Alignment As New SLAlignment, Border As New SLBorder, Fill As New SLFill
        Public FormatCode As String = ""
        Friend Sub New()
        End Sub
        Public Sub SetFont(fontName As String, fontSize As Double)
            Font.FontName = fontName
            Font.FontSize = fontSize
        End Sub
        Public Sub SetHorizontalAlignment(value As HorizontalAlignmentValues)
            Alignment.Horizontal = value
        End Sub
        Public Sub SetVerticalAlignment(value As VerticalAlignmentValues)
            Alignment.Vertical = value
        End Sub
        Public Sub SetWrapText(value As Boolean)
            Alignment.WrapText = value
        End Sub
        Public Function Clone() As SLStyle
            Return New SLStyle With {.Font = Font.Copy(), .Alignment = Alignment.Copy(), .Border = Border.Copy(), .Fill = Fill.Copy(), .FormatCode = FormatCode}
        End Function
        ' Equal keys give the same cell format in the file.
        Friend Function Key() As String
            Return String.Join("|", Font.FontName, Font.FontSize, Font.Bold, Font.FontColor.ToArgb(), Alignment.Horizontal, Alignment.Vertical,
                               Alignment.WrapText, String.Join(",", Border.Styles), String.Join(",", Border.Colors), Fill.Pattern, Fill.Fg, Fill.Bg, FormatCode)
        End Function
    End Class

    Friend Class SLCell
        Friend Value As String, Kind As Char, Style As Integer ' Kind: "s" text, "n" number, "f" formula, Nothing = style only
    End Class

    Friend Class SLSheet
        Friend Name As String
        Friend Cells As New SortedDictionary(Of Long, SLCell) ' key row * Stride + column keeps file order
        Friend Widths As New SortedDictionary(Of Integer, Double), Heights As New Dictionary(Of Integer, Double)
        Friend Merges As New List(Of Integer()), Pictures As New List(Of Drawing.SLPicture)
    End Class

    Public Class SLDocument
        Public Const DefaultFirstSheetName As String = "Sheet1"
        Private Const Stride As Long = 100000
        Private ReadOnly Book As New List(Of SLSheet) From {New SLSheet With {.Name = DefaultFirstSheetName}}
        Private Current As SLSheet = Book(0)
        Private ReadOnly Styles As New List(Of SLStyle) From {Nothing}
        Private ReadOnly StyleIds As New Dictionary(Of String, Integer)
        Private Shared ReadOnly Inv As System.Globalization.CultureInfo = System.Globalization.CultureInfo.InvariantCulture

        Public Function CreateStyle() As SLStyle
            Return New SLStyle
        End Function

        Private Function At(row As Integer, col As Integer) As SLCell
            Dim c As SLCell = Nothing
            If Not Current.Cells.TryGetValue(row * Stride + col, c) Then c = New SLCell : Current.Cells(row * Stride + col) = c
            Return c
        End Function

        Private Sub Put(row As Integer, col As Integer, kind As Char, value As String)
            Dim c = At(row, col)
            c.Kind = kind : c.Value = value
        End Sub

        ' Text; a text starting with "=" is a formula. NUL characters, which the file format cannot
        ' hold, are dropped.
        Public Sub SetCellValue(row As Integer, col As Integer, value As String)
            If value Is Nothing Then value = ""
            value = value.Replace(ChrW(0), "")
            If value.StartsWith("=") Then Put(row, col, "f"c, value.Substring(1)) Else Put(row, col, "s"c, value)
        End Sub
        Public Sub SetCellValue(row As Integer, col As Integer, value As Integer)
            Put(row, col, "n"c, value.ToString(Inv))
        End Sub
        Public Sub SetCellValue(row As Integer, col As Integer, value As Single)
            Put(row, col, "n"c, value.ToString("R", Inv))
        End Sub
        Public Sub SetCellValue(row As Integer, col As Integer, value As Double)
            Put(row, col, "n"c, value.ToString("R", Inv))
        End Sub
        ' A number given as invariant text ("12.5"); text that is no number stays text.
        Public Sub SetCellValueNumeric(row As Integer, col As Integer, value As String)
            Dim d As Double
            If Double.TryParse(value, System.Globalization.NumberStyles.Float, Inv, d) Then SetCellValue(row, col, d) Else SetCellValue(row, col, value)
        End Sub

        Private Function StyleId(style As SLStyle) As Integer
            If style Is Nothing Then Return 0
            Dim k = style.Key(), id As Integer
            If Not StyleIds.TryGetValue(k, id) Then id = Styles.Count : Styles.Add(style.Clone()) : StyleIds(k) = id
            Return id
        End Function
        Public Sub SetCellStyle(row As Integer, col As Integer, style As SLStyle)
            At(row, col).Style = StyleId(style)
        End Sub
        Public Sub SetCellStyle(startRow As Integer, startCol As Integer, endRow As Integer, endCol As Integer, style As SLStyle)
            Dim id = StyleId(style)
            For r = startRow To endRow
                For c = startCol To endCol
                    At(r, c).Style = id
                Next
            Next
        End Sub
        Public Sub RemoveCellStyle(row As Integer, col As Integer)
            Dim c As SLCell = Nothing
            If Current.Cells.TryGetValue(row * Stride + col, c) Then c.Style = 0
        End Sub

        ' A range of one cell, or one that overlaps an earlier merge, is not merged.
        Public Sub MergeWorksheetCells(startRow As Integer, startCol As Integer, endRow As Integer, endCol As Integer)
            If startRow = endRow AndAlso startCol = endCol Then Return
            If Current.Merges.Any(Function(m) m(0) <= endRow AndAlso startRow <= m(2) AndAlso m(1) <= endCol AndAlso startCol <= m(3)) Then Return
            Current.Merges.Add({startRow, startCol, endRow, endCol})
        End Sub

        Private Function FontOf(c As SLCell) As SLFont
            Return If(Styles(c.Style) Is Nothing, New SLFont, Styles(c.Style).Font)
        End Function

        ' Width estimated from the longest line of each cell; cells starting a merge over several columns and formulas are left out.
        Public Sub AutoFitColumn(startCol As Integer, endCol As Integer, Optional maximumWidth As Double = 255)
            Dim fit As New Dictionary(Of Integer, Double)
            For Each kv In Current.Cells
                Dim col = CInt(kv.Key Mod Stride), c = kv.Value, row = CInt(kv.Key \ Stride)
                If col < startCol OrElse col > endCol OrElse c.Kind = "f"c OrElse c.Value Is Nothing Then Continue For
                If Current.Merges.Any(Function(m) m(0) = row AndAlso m(1) = col AndAlso m(3) > col) Then Continue For
                ' SpreadsheetLight measures the text as rendered in its font, but this stub counts
                ' characters. For example, "Total" in bold 11 pt gives 5 * 11 / 11 * 1.1 + 2 =
                ' 7.5.
                Dim f = FontOf(c), w = c.Value.Split(ChrW(10)).Max(Function(t) t.Length) * f.FontSize / 11 * If(f.Bold, 1.1, 1) + 2
                fit(col) = System.Math.Min(maximumWidth, System.Math.Max(w, If(fit.ContainsKey(col), fit(col), 0)))
            Next
            For Each kv In fit
                Current.Widths(kv.Key) = System.Math.Round(kv.Value, 2)
            Next
        End Sub

        ' Height from the number of lines and the font size of each cell.
        Public Sub AutoFitRow(startRow As Integer, endRow As Integer)
            Dim fit As New Dictionary(Of Integer, Double)
            For Each kv In Current.Cells
                Dim row = CInt(kv.Key \ Stride), c = kv.Value
                If row < startRow OrElse row > endRow OrElse c.Value Is Nothing Then Continue For
                ' This is also an estimate from line count and font size, not a measurement. Two
                ' lines at 11 pt give 2 * 11 * 1.3 = 28.6, and no row gets less than 15.
                Dim h = (c.Value.Count(Function(ch) ch = ChrW(10)) + 1) * FontOf(c).FontSize * 1.3
                fit(row) = System.Math.Max(h, If(fit.ContainsKey(row), fit(row), 15))
            Next
            For Each kv In fit
                Current.Heights(kv.Key) = System.Math.Round(kv.Value, 2)
            Next
        End Sub

        Public Sub SetColumnWidth(col As Integer, width As Double)
            Current.Widths(col) = width
        End Sub
        Public Sub SetColumnWidth(startCol As Integer, endCol As Integer, width As Double)
            For c = startCol To endCol
                Current.Widths(c) = width
            Next
        End Sub
        Public Function GetColumnWidth(col As Integer) As Double
            Return If(Current.Widths.ContainsKey(col), Current.Widths(col), 9.140625)
        End Function
        Public Function GetRowHeight(row As Integer) As Double
            Return If(Current.Heights.ContainsKey(row), Current.Heights(row), 15)
        End Function
        Public Sub SetRowHeight(row As Integer, height As Double)
            Current.Heights(row) = height
        End Sub

        Public Sub InsertPicture(picture As Drawing.SLPicture)
            Current.Pictures.Add(picture)
        End Sub

        Public Sub RenameWorksheet(oldName As String, newName As String)
            Dim s = Book.Find(Function(x) x.Name = oldName)
            If s IsNot Nothing Then s.Name = newName
        End Sub
        ' The new sheet becomes the selected one.
        Public Sub AddWorksheet(name As String)
            Current = New SLSheet With {.Name = name}
            Book.Add(Current)
        End Sub
        Public Sub SelectWorksheet(name As String)
            Current = If(Book.Find(Function(x) x.Name = name), Current)
        End Sub

        Private Shared Function Ref(row As Integer, col As Integer) As String
            Dim s = ""
            Do
                col -= 1 : s = ChrW(65 + col Mod 26) & s : col \= 26
            Loop While col > 0
            Return s & row
        End Function

        Public Sub SaveAs(fileName As String)
            Using doc = SpreadsheetDocument.Create(fileName, SpreadsheetDocumentType.Workbook)
                Dim wb = doc.AddWorkbookPart()
                wb.AddNewPart(Of WorkbookStylesPart)().Stylesheet = BuildStyles()
                Dim list As New Sheets()
                For i = 0 To Book.Count - 1
                    Dim wp = wb.AddNewPart(Of WorksheetPart)()
                    wp.Worksheet = BuildSheet(Book(i), wp)
                    list.Append(New Sheet With {.Name = Book(i).Name, .SheetId = CUInt(i + 1), .Id = wb.GetIdOfPart(wp)})
                Next
                wb.Workbook = New Workbook(New BookViews(New WorkbookView With {.ActiveTab = CUInt(Book.IndexOf(Current))}), list,
                                          New CalculationProperties With {.FullCalculationOnLoad = True})
            End Using
        End Sub

        Private Function BuildSheet(s As SLSheet, wp As WorksheetPart) As Worksheet
            Dim ws As New Worksheet(New SheetViews(New SheetView With {.WorkbookViewId = 0UI, .TabSelected = s Is Current}))
            If s.Widths.Count > 0 Then ws.Append(New Columns(s.Widths.Select(Function(w) New Column With {.Min = CUInt(w.Key), .Max = CUInt(w.Key), .Width = w.Value, .CustomWidth = True})))
            Dim data As New SheetData(), byRow = s.Cells.GroupBy(Function(kv) CInt(kv.Key \ Stride)).ToDictionary(Function(g) g.Key)
            For Each r In byRow.Keys.Union(s.Heights.Keys).OrderBy(Function(x) x)
                Dim row As New Row With {.RowIndex = CUInt(r)}
                If s.Heights.ContainsKey(r) Then row.Height = s.Heights(r) : row.CustomHeight = True
                If byRow.ContainsKey(r) Then
                    For Each kv In byRow(r)
                        Dim c = kv.Value, cell As New Cell With {.CellReference = Ref(r, CInt(kv.Key Mod Stride))}
                        If c.Style > 0 Then cell.StyleIndex = CUInt(c.Style)
                        If c.Kind = "s"c Then
                            ' Text is written as an inline string in the cell itself, whereas
                            ' SpreadsheetLight puts it in the workbook's shared string table.
                            cell.DataType = CellValues.InlineString
                            cell.InlineString = New InlineString(New Text(c.Value) With {.Space = SpaceProcessingModeValues.Preserve})
                        ElseIf c.Kind = "n"c Then
                            cell.CellValue = New CellValue(c.Value)
                        ElseIf c.Kind = "f"c Then
                            cell.CellFormula = New CellFormula(c.Value)
                        End If
                        row.Append(cell)
                    Next
                End If
                data.Append(row)
            Next
            ws.Append(data)
            If s.Merges.Count > 0 Then ws.Append(New MergeCells(s.Merges.Select(Function(m) New MergeCell With {.Reference = Ref(m(0), m(1)) & ":" & Ref(m(2), m(3))})))
            If s.Pictures.Count > 0 Then
                Dim dp = wp.AddNewPart(Of DrawingsPart)(), wd As New Xdr.WorksheetDrawing()
                For i = 0 To s.Pictures.Count - 1
                    Dim p = s.Pictures(i), ip = dp.AddImagePart(ImagePartType.Png), cx = p.Width * 9525L, cy = p.Height * 9525L
                    Using ms As New System.IO.MemoryStream(p.Png)
                        ip.FeedData(ms)
                    End Using
                    wd.Append(New Xdr.OneCellAnchor(
                        New Xdr.FromMarker(New Xdr.ColumnId(CStr(p.Left - 1)), New Xdr.ColumnOffset("0"), New Xdr.RowId(CStr(p.Top - 1)), New Xdr.RowOffset("0")),
                        New Xdr.Extent With {.Cx = cx, .Cy = cy},
                        New Xdr.Picture(
                            New Xdr.NonVisualPictureProperties(New Xdr.NonVisualDrawingProperties With {.Id = CUInt(i + 2), .Name = "Picture " & (i + 1)},
                                                               New Xdr.NonVisualPictureDrawingProperties(New A.PictureLocks With {.NoChangeAspect = True})),
                            New Xdr.BlipFill(New A.Blip With {.Embed = dp.GetIdOfPart(ip)}, New A.Stretch(New A.FillRectangle())),
                            New Xdr.ShapeProperties(New A.Transform2D(New A.Offset With {.X = 0, .Y = 0}, New A.Extents With {.Cx = cx, .Cy = cy}),
                                                    New A.PresetGeometry(New A.AdjustValueList()) With {.Preset = A.ShapeTypeValues.Rectangle})),
                        New Xdr.ClientData()))
                Next
                dp.WorksheetDrawing = wd
                ws.Append(New DocumentFormat.OpenXml.Spreadsheet.Drawing With {.Id = wp.GetIdOfPart(dp)})
            End If
            Return ws
        End Function

        ' Entry 0 is the default (Calibri 11); style i uses font i, fill i + 1, border i and, with a format code, number format 163 + i.
        Private Function BuildStyles() As Stylesheet
            Dim fmts As New NumberingFormats(), fonts As New Fonts(New Font(New FontSize With {.Val = 11}, New FontName With {.Val = "Calibri"}))
            Dim fills As New Fills(New Fill(New PatternFill With {.PatternType = PatternValues.None}), New Fill(New PatternFill With {.PatternType = PatternValues.Gray125}))
            Dim borders As New Borders(NewBorder()), xfs As New CellFormats(New CellFormat())
            For i = 1 To Styles.Count - 1
                Dim st = Styles(i), fo As New Font()
                If st.Font.Bold Then fo.Append(New Bold())
                fo.Append(New FontSize With {.Val = st.Font.FontSize})
                If Not st.Font.FontColor.IsEmpty Then fo.Append(New Color With {.Rgb = st.Font.FontColor.ToArgb().ToString("X8")})
                fo.Append(New FontName With {.Val = st.Font.FontName})
                fonts.Append(fo)
                Dim pf As New PatternFill With {.PatternType = st.Fill.Pattern}
                If st.Fill.Fg IsNot Nothing Then pf.Append(New ForegroundColor With {.Rgb = st.Fill.Fg}, New BackgroundColor With {.Rgb = st.Fill.Bg})
                fills.Append(New Fill(pf))
                Dim bo = NewBorder()
                For j = 0 To 3
                    If st.Border.Styles(j) <> BorderStyleValues.None Then
                        Dim side = DirectCast(bo.ChildElements(j), BorderPropertiesType)
                        side.Style = st.Border.Styles(j)
                        side.Append(New Color With {.Rgb = st.Border.Colors(j)})
                    End If
                Next
                borders.Append(bo)
                Dim xf As New CellFormat With {.FontId = CUInt(i), .FillId = CUInt(i + 1), .BorderId = CUInt(i), .ApplyFont = True, .ApplyFill = True, .ApplyBorder = True}
                If st.FormatCode <> "" Then
                    fmts.Append(New NumberingFormat With {.NumberFormatId = CUInt(163 + i), .FormatCode = st.FormatCode})
                    xf.NumberFormatId = CUInt(163 + i) : xf.ApplyNumberFormat = True
                End If
                Dim al = st.Alignment, ax As New Alignment()
                If al.Horizontal.HasValue Then ax.Horizontal = al.Horizontal.Value
                If al.Vertical.HasValue Then ax.Vertical = al.Vertical.Value
                If al.WrapText Then ax.WrapText = True
                If ax.HasAttributes Then xf.Append(ax) : xf.ApplyAlignment = True
                xfs.Append(xf)
            Next
            Dim sheet As New Stylesheet()
            If fmts.HasChildren Then sheet.Append(fmts)
            sheet.Append(fonts, fills, borders, xfs)
            Return sheet
        End Function

        Private Shared Function NewBorder() As Border
            Return New Border(New LeftBorder(), New RightBorder(), New TopBorder(), New BottomBorder(), New DiagonalBorder())
        End Function
    End Class
End Namespace

Namespace SpreadsheetLight.Drawing
    ' The picture is kept as PNG whatever the bytes hold (the program passes bitmap bytes marked Png).
    Public Class SLPicture
        Friend Png As Byte(), Width, Height As Integer, Top As Integer = 1, Left As Integer = 1
        Public Sub New(data As Byte(), imageType As ImagePartType)
            Using src As New System.IO.MemoryStream(data), img = SD.Image.FromStream(src), dst As New System.IO.MemoryStream()
                Width = img.Width : Height = img.Height
                img.Save(dst, SD.Imaging.ImageFormat.Png)
                Png = dst.ToArray()
            End Using
        End Sub
        ' Anchors the top-left corner at the given row and column (1 = first row or column).
        Public Sub SetPosition(topPosition As Double, leftPosition As Double)
            ' The fractional part is dropped, so a picture always starts at a cell corner, whereas
            ' SpreadsheetLight turns a fraction into an offset inside the row or column.
            Top = CInt(System.Math.Floor(topPosition)) : Left = CInt(System.Math.Floor(leftPosition))
        End Sub
    End Class
End Namespace
