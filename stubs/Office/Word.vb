' Stand-in for Microsoft Word, the Office host program (not rebuilt) that the program drives by late
' binding: CreateObject("Word.Application") finds the class Word.Application here by its full name.
' It has the members the program calls and keeps what the program writes. Its selection is always an
' insertion point at the end of the document, and it lays out no pages. Where Word would print a
' document (PrintOut) or show it (Visible = True), it writes the body to <temp folder>/DocumentN.docx
' through the DocX stand-in: typed text with font, bold, italic and size, page breaks, pictures, and
' tables with cell texts, bold cells, cell alignment, merges, row shading and column widths. Headers,
' footers, tab stops, indents and the other settings stay in memory.
Imports Novacode

Namespace Word

    Public Class Application
        Public ScreenUpdating As Boolean = True, DisplayAlerts As Integer = -1, PrintPreview As Boolean
        Public ReadOnly Version As String = "16.0"
        Public ReadOnly Documents As New Documents
        Public ReadOnly Options As New Options

        Public WriteOnly Property Visible As Boolean
            Set(value As Boolean)
                If value Then Documents.Items.ForEach(Sub(d) d.Write())
            End Set
        End Property

        ' The selection of the document added last.
        Public ReadOnly Property Selection As Selection
            Get
                Return Documents.Items.Last().Selection
            End Get
        End Property

        Public ReadOnly Property Application As Application
            Get
                Return Me
            End Get
        End Property

        Public Sub Quit(Optional SaveChanges As Object = Nothing)
        End Sub
    End Class

    Public Class Options
        Public Overtype As Boolean
    End Class

    Public Class Documents
        Friend ReadOnly Items As New List(Of Document)

        Public Function Add() As Document
            Items.Add(New Document With {.Name = "Document" & (Items.Count + 1), .Owner = Me})
            Return Items.Last()
        End Function
    End Class

    Public Class Document
        Friend Name As String, Owner As Documents
        ' Paragraphs, tables, page breaks and pictures, in order.
        Friend ReadOnly Body As New List(Of Object) From {New Para}
        Friend ReadOnly Selection As Selection
        Public ReadOnly Shapes As Shapes, PageSetup As New PageSetup, Styles As New Styles
        Private ReadOnly Section As New Section

        Public Sub New()
            Selection = New Selection With {.Doc = Me}
            Shapes = New Shapes With {.Body = Body}
        End Sub

        Public ReadOnly Property Sections(index As Integer) As Section
            Get
                Return Section
            End Get
        End Property
        Public Function Range(Start As Integer, [End] As Integer) As Range
            Return New Range
        End Function
        Public ReadOnly Property Content As Range
            Get
                Return New Range
            End Get
        End Property

        Public Sub PrintOut(Optional Background As Object = Nothing, Optional Append As Object = Nothing, Optional Range As Object = Nothing, Optional Item As Object = Nothing, Optional Copies As Object = Nothing, Optional PageType As Object = Nothing, Optional PrintToFile As Object = Nothing, Optional ManualDuplexPrint As Object = Nothing)
            Write()
        End Sub
        Public Sub Close(Optional SaveChanges As Object = Nothing)
            Owner.Items.Remove(Me)
        End Sub

        Friend Sub Write()
            Using d = DocX.Create(IO.Path.Combine(IO.Path.GetTempPath(), Name & ".docx"))
                ' The body starts with a paragraph and one follows each table, so last is the end of the document.
                Dim last As Paragraph = Nothing
                For Each b In Body
                    If TypeOf b Is Para Then
                        last = d.InsertParagraph()
                        For Each r In CType(b, Para)
                            last.InsertText(r.Item1, False, r.Item2)
                        Next
                    ElseIf TypeOf b Is Table Then
                        CType(b, Table).Write(last)
                    ElseIf TypeOf b Is Shape Then
                        Dim sh = CType(b, Shape)
                        last.AppendPicture(d.AddImage(New IO.MemoryStream(sh.Data)).CreatePicture(CInt(sh.Height * 96 / 72), CInt(sh.Width * 96 / 72)))
                    Else
                        last.InsertPageBreakAfterSelf()
                    End If
                Next
                d.Save()
            End Using
        End Sub
    End Class

    Public Class PageSetup
        ' A4 with margins of one inch, in points.
        Public PageWidth As Single = 595.3, PageHeight As Single = 841.9
        Public LeftMargin As Single = 72, RightMargin As Single = 72, TopMargin As Single = 72, BottomMargin As Single = 72
        Public HeaderDistance As Single = 35.4, FooterDistance As Single = 35.4, DifferentFirstPageHeaderFooter As Boolean
    End Class

    Public Class Section
        Public ReadOnly Borders As New Borders
        Private ReadOnly HeaderList() As HeaderFooter = {Nothing, New HeaderFooter, New HeaderFooter, New HeaderFooter}
        Private ReadOnly FooterList() As HeaderFooter = {Nothing, New HeaderFooter, New HeaderFooter, New HeaderFooter}

        ' Index 1 primary, 2 first page, 3 even pages.
        Public ReadOnly Property Headers(index As Integer) As HeaderFooter
            Get
                Return HeaderList(index)
            End Get
        End Property
        Public ReadOnly Property Footers(index As Integer) As HeaderFooter
            Get
                Return FooterList(index)
            End Get
        End Property
    End Class

    Public Class Borders
        Public Enable As Object, DistanceFrom, DistanceFromTop, DistanceFromBottom, DistanceFromLeft, DistanceFromRight As Integer
        Public InsideLineStyle, OutsideLineStyle As Integer
        Private ReadOnly Items As New Dictionary(Of Integer, Border)

        Default Public ReadOnly Property Item(index As Integer) As Border
            Get
                If Not Items.ContainsKey(index) Then Items(index) = New Border
                Return Items(index)
            End Get
        End Property
    End Class

    Public Class Border
        Public LineStyle, LineWidth As Integer
    End Class

    Public Class HeaderFooter
        Public ReadOnly Range As New Range, PageNumbers As New PageNumbers, Shapes As New Shapes
    End Class

    Public Class PageNumbers
        Friend Alignment As Integer

        Public Sub Add(Optional PageNumberAlignment As Integer = 2)
            Alignment = PageNumberAlignment
        End Sub
    End Class

    ' A paragraph: runs of text with their format.
    Friend Class Para
        Inherits List(Of Tuple(Of String, Formatting))
    End Class

    Friend Class PageBreak
    End Class

    ' A picture (its file's data, kept as Word embeds it) at Width x Height points.
    Friend Class Shape
        Friend Data As Byte(), Width, Height As Single
    End Class

    Public Class Shapes
        Friend ReadOnly Items As New List(Of Shape)
        Friend Body As List(Of Object) ' the document body, where the picture follows the text so far

        Public Sub AddPicture(FileName As String, LinkToFile As Object, SaveWithDocument As Object, Left As Single, Top As Single, Width As Single, Height As Single)
            Items.Add(New Shape With {.Data = IO.File.ReadAllBytes(FileName), .Width = Width, .Height = Height})
            If Body IsNot Nothing Then Body.Add(Items.Last())
        End Sub
    End Class

    Public Class Styles
        Private ReadOnly Items As New Dictionary(Of String, Style)

        Public Function Add(Name As String, Optional [Type] As Integer = 1) As Style
            Items.Add(Name, New Style)
            Return Items(Name)
        End Function
    End Class

    Public Class Style
        Public ReadOnly Table As New TableStyle
    End Class

    Public Class TableStyle
        Private ReadOnly Items As New Dictionary(Of Integer, ConditionalStyle)

        Public ReadOnly Property Condition(ConditionCode As Integer) As ConditionalStyle
            Get
                If Not Items.ContainsKey(ConditionCode) Then Items(ConditionCode) = New ConditionalStyle
                Return Items(ConditionCode)
            End Get
        End Property
    End Class

    Public Class ConditionalStyle
        Public ReadOnly ParagraphFormat As New ParagraphFormat
    End Class

    Public Class Font
        Public Name As String = "Calibri", Bold, Italic As Boolean, Size As Single = 11
    End Class

    Public Class ParagraphFormat
        Public Alignment, LineSpacingRule As Integer, SpaceBefore, SpaceAfter, LeftIndent As Single
        Public SpaceBeforeAuto, SpaceAfterAuto, KeepWithNext As Boolean
        Public ReadOnly TabStops As New TabStops

        ' Single line spacing.
        Public Sub Space1()
            LineSpacingRule = 0
        End Sub
        ' No space before the paragraph.
        Public Sub CloseUp()
            SpaceBefore = 0
        End Sub
    End Class

    Public Class TabStops
        Friend ReadOnly Items As New List(Of TabStop)

        Public Sub ClearAll()
            Items.Clear()
        End Sub
        Public Function Add(Position As Single) As TabStop
            Items.Add(New TabStop With {.Position = Position})
            Return Items.Last()
        End Function
    End Class

    Public Class TabStop
        Friend Position As Single
        Public Alignment As Integer
    End Class

    ' A header or footer text, a table cell's content, or a place in the document.
    Public Class Range
        Public Text As String = ""
        Public ReadOnly Font As New Font, ParagraphFormat As New ParagraphFormat, Fields As New Fields

        Public Sub InsertAfter(Text As String)
            Me.Text &= Text
        End Sub
        Public Sub Collapse(Optional Direction As Object = Nothing)
        End Sub
        Public Function Move(Optional Unit As Object = Nothing) As Integer
            Return 0
        End Function
        Public Sub [Select]()
        End Sub
    End Class

    Public Class Fields
        Friend ReadOnly Types As New List(Of Integer)

        Public Sub Add(Range As Range, Optional [Type] As Integer = -1)
            Types.Add([Type])
        End Sub
    End Class

    Public Class Selection
        Friend Doc As Document, SelectedTable As Table
        Public ReadOnly Font As New Font, ParagraphFormat As New ParagraphFormat

        Public Sub TypeText(Text As String)
            Doc.Body.OfType(Of Para)().Last().Add(Tuple.Create(Text, New Formatting With {.FontFamily = Font.Name, .Bold = Font.Bold, .Italic = Font.Italic, .Size = Font.Size}))
        End Sub
        Public Sub TypeParagraph()
            Doc.Body.Add(New Para)
        End Sub
        ' The program inserts page breaks (7) only; the text goes on in a new paragraph.
        Public Sub InsertBreak(Optional [Type] As Integer = 7)
            Doc.Body.Add(New PageBreak)
            TypeParagraph()
        End Sub
        Public Sub EndOf(Optional Unit As Object = Nothing, Optional Extend As Object = Nothing)
        End Sub
        Public Sub Collapse(Optional Direction As Object = Nothing)
        End Sub
        Public Sub [GoTo](Optional What As Object = Nothing, Optional Which As Object = Nothing)
        End Sub
        ' Without a page layout, the vertical position on the page (6) is the top margin.
        Public ReadOnly Property Information([Type] As Integer) As Single
            Get
                Return Doc.PageSetup.TopMargin
            End Get
        End Property

        Public ReadOnly Property Tables As Tables
            Get
                Return New Tables With {.Doc = Doc}
            End Get
        End Property
        ' The rows of the table whose cell was selected last.
        Public ReadOnly Property Rows As Rows
            Get
                Return SelectedTable.Rows
            End Get
        End Property
    End Class

    Public Class Tables
        Friend Doc As Document

        ' The table goes to the end of the document, followed by an empty paragraph as in Word.
        Public Function Add(Range As Range, NumRows As Integer, NumColumns As Integer) As Table
            Dim t As New Table(Doc, NumColumns)
            For i = 1 To NumRows
                t.Rows.Add()
            Next
            Doc.Body.Add(t)
            Doc.Body.Add(New Para)
            Return t
        End Function
    End Class

    Public Class Table
        Friend ReadOnly Doc As Document, ColumnCount As Integer
        Friend ReadOnly RowList As New List(Of Row), ColumnList As New Dictionary(Of Integer, Column)
        Public ReadOnly Rows As Rows, Borders As New Borders
        Public Style As Object, LeftPadding, RightPadding, TopPadding, BottomPadding, Spacing, PreferredWidth As Single
        Public PreferredWidthType As Integer

        Friend Sub New(doc As Document, columns As Integer)
            Me.Doc = doc : ColumnCount = columns : Rows = New Rows With {.Table = Me}
        End Sub

        Public ReadOnly Property Columns(index As Integer) As Column
            Get
                If Not ColumnList.ContainsKey(index) Then ColumnList(index) = New Column
                Return ColumnList(index)
            End Get
        End Property
        ' Column counts the cells left in the row after merges, as in Word.
        Public Function Cell(Row As Integer, Column As Integer) As Cell
            Return RowList(Row - 1).Cells(Column - 1)
        End Function

        ' Inserts the table after the paragraph anchor.
        Friend Sub Write(anchor As Paragraph)
            Dim t = anchor.InsertTableAfterSelf(RowList.Count, ColumnCount)
            If ColumnList.Count = ColumnCount Then t.SetWidths(ColumnList.OrderBy(Function(c) c.Key).Select(Function(c) c.Value.Width).ToArray())
            For i = 0 To RowList.Count - 1
                Dim row = RowList(i), xr = t.Rows(i)
                For k = 0 To row.Cells.Count - 1
                    Dim c = row.Cells(k), p = xr.Cells(k).Paragraphs(0)
                    p.InsertText(c.Range.Text, False, New Formatting With {.Bold = c.Range.Font.Bold})
                    Dim a = c.Range.ParagraphFormat.Alignment ' 0 left, 1 centre, 2 right as in DocX; 3 justified
                    p.Alignment = CType(If(a = 1 OrElse a = 2, a, 0), Alignment)
                    If row.Shading.BackgroundPatternColor <> 0 Then xr.Cells(k).FillColor = System.Drawing.ColorTranslator.FromOle(row.Shading.BackgroundPatternColor)
                    If c.Span > 1 Then xr.MergeCells(k, k + c.Span - 1)
                Next
            Next
        End Sub
    End Class

    Public Class Rows
        Friend Table As Table
        Public AllowBreakAcrossPages, HeadingFormat As Boolean, Alignment As Integer

        Default Public ReadOnly Property Item(index As Integer) As Row
            Get
                Return Table.RowList(index - 1)
            End Get
        End Property
        Public Sub Add()
            Dim r As New Row
            For i = 1 To Table.ColumnCount
                r.Cells.Add(New Cell With {.Row = r, .Table = Table})
            Next
            Table.RowList.Add(r)
        End Sub
    End Class

    Public Class Row
        Friend ReadOnly Cells As New List(Of Cell)
        Public HeadingFormat As Boolean, Alignment As Integer
        Public ReadOnly Shading As New Shading
    End Class

    Public Class Shading
        ' An OLE colour (&HBBGGRR).
        Public BackgroundPatternColor As Integer
    End Class

    Public Class Column
        Public Width As Single
    End Class

    Public Class Cell
        Friend Row As Row, Table As Table, Span As Integer = 1
        Public ReadOnly Range As New Range
        Public BottomPadding As Single

        ' Joins the cells up to MergeTo, in the same row, into this one; their texts follow its text.
        Public Sub Merge(MergeTo As Cell)
            Dim a = Row.Cells.IndexOf(Me), n = Row.Cells.IndexOf(MergeTo) - a
            For Each c In Row.Cells.GetRange(a + 1, n)
                Span += c.Span
                If c.Range.Text <> "" Then Range.Text &= vbCr & c.Range.Text
            Next
            Row.Cells.RemoveRange(a + 1, n)
        End Sub
        Public Sub [Select]()
            Table.Doc.Selection.SelectedTable = Table
        End Sub
    End Class

End Namespace
