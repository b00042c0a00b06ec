' Stand-in for the PdfFileWriter library (tables and text boxes), written from its callers in src;
' drawn through the PdfContents of PdfDocument.vb. Units as there: inches, y upwards.
Imports System.Text.RegularExpressions

Namespace PdfFileWriter

    ' A block of text runs, wrapped to the box width; CR or LF starts a new paragraph.
    Public Class TextBox
        Private Class Run
            Public Font As PdfFont, Size As Double, Style As DrawStyle, Color As Color, Text As String, Link As String, W As Double
        End Class

        Private Class Line
            Public Runs As New List(Of Run), Width, Height, Descent As Double, ParEnd As Boolean
        End Class

        Private ReadOnly Runs As New List(Of Run)
        Private ReadOnly Indent As Double
        Friend Wrap As Boolean = True
        Public ReadOnly Property BoxWidth As Double

        ' The third value is accepted as the callers give it; lines break at spaces only.
        Public Sub New(boxWidth As Double, firstLineIndent As Double, lineBreakFactor As Double)
            Me.BoxWidth = boxWidth
            Indent = firstLineIndent
        End Sub

        Public Sub AddText(font As PdfFont, fontSize As Double, text As String)
            AddText(font, fontSize, DrawStyle.Normal, Color.Black, text, Nothing)
        End Sub

        Public Sub AddText(font As PdfFont, fontSize As Double, style As DrawStyle, text As String)
            AddText(font, fontSize, style, Color.Black, text, Nothing)
        End Sub

        Public Sub AddText(font As PdfFont, fontSize As Double, style As DrawStyle, color As Color, text As String)
            AddText(font, fontSize, style, color, text, Nothing)
        End Sub

        Public Sub AddText(font As PdfFont, fontSize As Double, style As DrawStyle, color As Color, text As String, webLink As String)
            Runs.Add(New Run With {.Font = font, .Size = fontSize, .Style = style, .Color = color, .Text = text, .Link = webLink})
        End Sub

        Private Shared Sub Grow(l As Line, r As Run)
            l.Height = Math.Max(l.Height, r.Font.LineSpacing(r.Size))
            l.Descent = Math.Max(l.Descent, r.Font.Descent(r.Size))
        End Sub

        Private Function Layout() As List(Of Line)
            Dim lines As New List(Of Line), cur As New Line With {.Width = Indent}
            For Each r In Runs
                Dim parts = r.Text.Replace(vbCrLf, vbLf).Replace(vbCr, vbLf).Split(ChrW(10))
                For k = 0 To parts.Length - 1
                    If k > 0 Then
                        If cur.Height = 0 Then Grow(cur, r)
                        cur.ParEnd = True
                        lines.Add(cur)
                        cur = New Line
                    End If
                    For Each tok In Regex.Split(parts(k), "(\s+)")
                        If tok = "" Then Continue For
                        Dim blank = tok.Trim() = ""
                        Dim w = r.Font.TextWidth(r.Size, tok)
                        If Wrap AndAlso Not blank AndAlso cur.Runs.Count > 0 AndAlso cur.Width + w > BoxWidth Then
                            lines.Add(cur)
                            cur = New Line
                        End If
                        ' A wrapped line does not start with the blanks it broke at.
                        If blank AndAlso cur.Runs.Count = 0 AndAlso lines.Count > 0 AndAlso Not lines(lines.Count - 1).ParEnd Then Continue For
                        Dim last = If(cur.Runs.Count > 0, cur.Runs(cur.Runs.Count - 1), Nothing)
                        If last IsNot Nothing AndAlso last.Font Is r.Font AndAlso last.Size = r.Size AndAlso last.Style = r.Style AndAlso last.Color = r.Color AndAlso last.Link = r.Link Then
                            last.Text &= tok
                            last.W += w
                        Else
                            cur.Runs.Add(New Run With {.Font = r.Font, .Size = r.Size, .Style = r.Style, .Color = r.Color, .Text = tok, .Link = r.Link, .W = w})
                        End If
                        cur.Width += w
                        Grow(cur, r)
                    Next
                Next
            Next
            If cur.Runs.Count > 0 Then lines.Add(cur)
            Return lines
        End Function

        ' Lines of the text laid out in the box width.
        Public ReadOnly Property LineCount As Integer
            Get
                Return Layout().Count
            End Get
        End Property

        Friend ReadOnly Property Height As Double
            Get
                Return Layout().Sum(Function(l) l.Height)
            End Get
        End Property

        ' hf: 0 left, 0.5 centred, 1 right in the box width.
        Friend Function Draw(c As PdfContents, x As Double, ByRef y As Double, yBottom As Double, lineNo As Integer, lineExtra As Double, parExtra As Double, hf As Double, page As PdfPage) As Integer
            Dim lines = Layout()
            For i = lineNo To lines.Count - 1
                Dim l = lines(i)
                If y - l.Height < yBottom Then Return i
                Dim px = x + (BoxWidth - l.Width) * hf + If(i = 0, Indent, 0)
                For Each r In l.Runs
                    c.DrawText(r.Font, r.Size, px, y - l.Height + l.Descent, TextJustify.Left, r.Style, r.Color, r.Text)
                    If r.Link IsNot Nothing AndAlso page IsNot Nothing Then page.WebLink(px, y - l.Height, px + r.W, y, r.Link)
                    px += r.W
                Next
                y -= l.Height + lineExtra + If(l.ParEnd, parExtra, 0)
            Next
            Return lines.Count
        End Function
    End Class

    Public Class PdfTableStyle
        Public Property Alignment As ContentAlignment = ContentAlignment.MiddleLeft
        Public Property BackgroundColor As Color = Color.Empty
        Public Property ForegroundColor As Color = Color.Black
        Public Property Font As PdfFont
        Public Property FontSize As Double
        Public Property Margin As New PdfRectangle(0.02, 0.02)
        Public Property MultiLineText As Boolean = True
        Public Property TextBoxTextJustify As TextBoxJustify = TextBoxJustify.Left
        Public Property TextDrawStyle As DrawStyle = DrawStyle.Normal

        Friend Function Copy() As PdfTableStyle
            Return CType(MemberwiseClone(), PdfTableStyle)
        End Function
    End Class

    ' A header or row cell: Value as text in the cell's style, or a text box of its own.
    Public Class PdfTableCell
        Private ReadOnly Table As PdfTable, Index As Integer, IsHeader As Boolean
        Private Own As PdfTableStyle
        Private Box As TextBox
        Public Property Value As Object

        Friend Sub New(table As PdfTable, index As Integer, isHeader As Boolean)
            Me.Table = table : Me.Index = index : Me.IsHeader = isHeader
        End Sub

        ' Reading Style gives the cell its own copy of the table's default style.
        Public ReadOnly Property Style As PdfTableStyle
            Get
                If Own Is Nothing Then Own = Used.Copy()
                Return Own
            End Get
        End Property

        Friend ReadOnly Property Used As PdfTableStyle
            Get
                Return If(Own, If(IsHeader, Table.DefaultHeaderStyle, Table.DefaultCellStyle))
            End Get
        End Property

        Friend ReadOnly Property InnerWidth As Double
            Get
                Return Table.ColumnWidth(Index) - Used.Margin.Left - Used.Margin.Right
            End Get
        End Property

        Public Function CreateTextBox() As TextBox
            Box = New TextBox(InnerWidth, 0, 0)
            Return Box
        End Function

        ' The box to draw and its horizontal placement (0 left, 0.5 centre, 1 right).
        Friend Function Content(ByRef hf As Double) As TextBox
            Dim st = Used
            If Box IsNot Nothing Then
                hf = If(st.TextBoxTextJustify = TextBoxJustify.Center, 0.5, 0)
                Return Box
            End If
            Dim a As Integer = st.Alignment
            hf = If((a And &H222) <> 0, 0.5, If((a And &H444) <> 0, 1, 0))
            If Value Is Nothing Then Return Nothing
            Dim b As New TextBox(InnerWidth, 0, 0) With {.Wrap = st.MultiLineText}
            b.AddText(st.Font, st.FontSize, st.TextDrawStyle, st.ForegroundColor, Value.ToString())
            Return b
        End Function

        Friend Sub Clear()
            Value = Nothing : Box = Nothing : Own = Nothing
        End Sub
    End Class

    ' Rows go down from RowTopPosition inside TableArea; a row that does not fit starts a new page
    ' (TableEndEvent for the old page, then TableStartEvent, then the header again if asked).
    Public Class PdfTable
        Public Event TableStartEvent(table As PdfTable, tableStartPos As Double)
        Public Event TableEndEvent(table As PdfTable, tableEndPos As Double)

        Public ReadOnly Property Page As PdfPage
        Public ReadOnly Property Contents As PdfContents
        Public Property TableArea As PdfRectangle
        Public Property RowTopPosition As Double
        ' Accepted; the whole file is written by PdfDocument.CreateFile.
        Public Property CommitToPdfFile As Boolean
        ''' <summary>
        ''' Stored and never read in this stub; in PdfFileWriter it sets how often garbage
        ''' collection runs while rows are committed to the file.
        ''' </summary>
        Public Property CommitGCCollectFreq As Integer
        Public Property HeaderOnEachPage As Boolean
        Public ReadOnly Property DefaultHeaderStyle As PdfTableStyle
        Public ReadOnly Property DefaultCellStyle As PdfTableStyle
        Public ReadOnly Property RowNumber As Integer

        Private Widths As Double() = {}
        Private Heads, Cells As PdfTableCell()
        Private Started As Boolean
        Private RowTop As Double
        Private PageRows As Integer

        Public Sub New(page As PdfPage, contents As PdfContents, font As PdfFont, fontSize As Double)
            _Page = page : _Contents = contents
            _DefaultCellStyle = New PdfTableStyle With {.Font = font, .FontSize = fontSize}
            _DefaultHeaderStyle = New PdfTableStyle With {.Font = font, .FontSize = fontSize, .Alignment = ContentAlignment.MiddleCenter, .TextBoxTextJustify = TextBoxJustify.Center}
            TableArea = New PdfRectangle(0.5, 0.5, page.PageSize.Width - 0.5, page.PageSize.Height - 0.5)
        End Sub

        ' Widths are relative: they are scaled to fill the width of TableArea.
        Public Sub SetColumnWidth(columnWidth As Double())
            Widths = columnWidth
            ReDim Heads(Widths.Length - 1), Cells(Widths.Length - 1)
            For i = 0 To Widths.Length - 1
                Heads(i) = New PdfTableCell(Me, i, True)
                Cells(i) = New PdfTableCell(Me, i, False)
            Next
        End Sub

        Friend Function ColumnWidth(i As Integer) As Double
            Return Widths(i) * (TableArea.Right - TableArea.Left) / Widths.Sum()
        End Function

        Public ReadOnly Property Header(index As Integer) As PdfTableCell
            Get
                Return Heads(index)
            End Get
        End Property

        Public ReadOnly Property Cell(index As Integer) As PdfTableCell
            Get
                Return Cells(index)
            End Get
        End Property

        Public Sub DrawRow()
            If Not Started Then Start()
            DrawCells(Cells, True)
            For Each c In Cells
                c.Clear()
            Next
            _RowNumber += 1
        End Sub

        Public Sub Close()
            If Not Started Then Start()
            RaiseEvent TableEndEvent(Me, RowTop)
        End Sub

        Private Sub Start()
            Started = True
            RowTop = If(RowTopPosition <> 0, RowTopPosition, TableArea.Top)
            RaiseEvent TableStartEvent(Me, RowTop)
            DrawHeader()
        End Sub

        Private Sub DrawHeader()
            If Heads.Any(Function(h) h.Content(0) IsNot Nothing) Then DrawCells(Heads, False)
        End Sub

        Private Sub NewPage()
            RaiseEvent TableEndEvent(Me, RowTop)
            _Page = New PdfPage(Page.Doc)
            _Contents = New PdfContents(Page)
            RowTop = TableArea.Top
            PageRows = 0
            RaiseEvent TableStartEvent(Me, RowTop)
            If HeaderOnEachPage Then DrawHeader()
        End Sub

        Private Sub DrawCells(row As PdfTableCell(), isData As Boolean)
            Dim n = row.Length, boxes(n - 1) As TextBox, hfs(n - 1) As Double, h As Double
            For i = 0 To n - 1
                Dim st = row(i).Used
                boxes(i) = row(i).Content(hfs(i))
                Dim bh = If(boxes(i) Is Nothing, st.Font.LineSpacing(st.FontSize), boxes(i).Height)
                h = Math.Max(h, bh + st.Margin.Top + st.Margin.Bottom)
            Next
            If isData AndAlso PageRows > 0 AndAlso RowTop - h < TableArea.Bottom Then NewPage()
            Dim x = TableArea.Left
            For i = 0 To n - 1
                Dim st = row(i).Used, w = ColumnWidth(i)
                ' Every cell gets the same thin black frame here; PdfFileWriter instead draws
                ' table borders as they are set through the table's Borders property.
                Contents.Cell(st.BackgroundColor, x, RowTop - h, w, h)
                If boxes(i) IsNot Nothing Then
                    Dim a As Integer = st.Alignment
                    Dim vf = If(a >= &H100, 1, If(a >= &H10, 0.5, 0))
                    Dim y = RowTop - st.Margin.Top - (h - st.Margin.Top - st.Margin.Bottom - boxes(i).Height) * vf
                    boxes(i).Draw(Contents, x + st.Margin.Left, y, Double.MinValue, 0, 0, 0, hfs(i), Page)
                End If
                x += w
            Next
            RowTop -= h
            If isData Then PageRows += 1
        End Sub
    End Class

End Namespace
