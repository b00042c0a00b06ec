' Stand-in for Microsoft Excel, the Office host program (not rebuilt) that the program drives by late
' binding: CreateObject("Excel.Application") finds the class Excel.Application here by its full name.
' It has the members the program calls and keeps what the program writes. Where Excel would show its
' workbooks to the user (Visible = True), it writes each to <temp folder>/BookN.xlsx through the
' SpreadsheetLight stand-in: values, formulas, number formats, bold, wrap, fill, merges, column widths,
' row heights and pictures (alignments and border weights stay in memory).
Imports SpreadsheetLight
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Spreadsheet

Namespace Excel

    Public Class Application
        Public DisplayAlerts As Boolean = True, ScreenUpdating As Boolean = True
        Public ReadOnly Version As String = "16.0"
        Public ReadOnly Workbooks As New Workbooks
        Public ReadOnly LanguageSettings As New LanguageSettings

        Public WriteOnly Property Visible As Boolean
            Set(value As Boolean)
                If value Then Workbooks.Items.ForEach(Sub(b) b.Sheet.Write(Path.Combine(Path.GetTempPath(), b.Name & ".xlsx")))
            End Set
        End Property

        Public ReadOnly Property Application As Application
            Get
                Return Me
            End Get
        End Property

        ''' <summary>
        ''' Does nothing here, whereas Excel's Quit closes the application.
        ''' </summary>
        Public Sub Quit()
        End Sub
    End Class

    Public Class LanguageSettings
        ' The stand-in's user interface language is English (United States).
        Public ReadOnly Property LanguageID(id As Integer) As Integer
            Get
                ' The id argument is ignored, so every language type asked for gives 1033, whereas
                ' Excel answers separately for each type.
                Return 1033
            End Get
        End Property
    End Class

    Public Class Workbooks
        Friend ReadOnly Items As New List(Of Workbook)

        Public Function Add() As Workbook
            Items.Add(New Workbook With {.Name = "Book" & (Items.Count + 1)})
            Return Items.Last()
        End Function
    End Class

    Public Class Workbook
        Friend Name As String
        Friend ReadOnly Sheet As New Worksheet

        ' A new workbook has one sheet.
        Public ReadOnly Property Sheets(index As Integer) As Worksheet
            Get
                ' The index is ignored, so any index gives the one sheet, whereas Excel raises an
                ' error for a sheet that does not exist.
                Return Sheet
            End Get
        End Property
    End Class

    Friend Class CellData
        Friend Value As Object, NumberFormat As String = "", Bold, WrapText As Boolean, Color As Integer?
        Friend HorizontalAlignment, VerticalAlignment, BorderWeight As Integer
    End Class

    Public Class Worksheet
        Friend Const Stride As Long = 100000
        Friend ReadOnly Data As New SortedDictionary(Of Long, CellData)
        Friend ReadOnly Merges As New List(Of Range)
        Friend ReadOnly Widths As New Dictionary(Of Integer, Double), Heights As New Dictionary(Of Integer, Double)
        Public ReadOnly Shapes As New Shapes

        Public ReadOnly Property Cells(row As Integer, column As Integer) As Range
            Get
                Return New Range(Me, row, column, row, column)
            End Get
        End Property
        Public ReadOnly Property Range(cell1 As Range, cell2 As Range) As Range
            Get
                Return New Range(Me, cell1.Row1, cell1.Col1, cell2.Row2, cell2.Col2)
            End Get
        End Property
        Public ReadOnly Property Columns(column As Integer) As Range
            Get
                ' Gives only the cell in row 1 of the column, unlike Excel, where Columns gives
                ' the whole column, so formats set through it reach just that one cell.
                Return New Range(Me, 1, column, 1, column)
            End Get
        End Property
        Public ReadOnly Property Rows(row As Integer) As Range
            Get
                ' Gives only the cell in column 1 of the row, unlike Excel, where Rows gives the
                ' whole row.
                Return New Range(Me, row, 1, row, 1)
            End Get
        End Property

        Friend Function At(row As Integer, col As Integer) As CellData
            Dim c As CellData = Nothing
            If Not Data.TryGetValue(row * Stride + col, c) Then c = New CellData : Data(row * Stride + col) = c
            Return c
        End Function

        Friend Sub Write(file As String)
            Dim sl As New SLDocument()
            For Each kv In Data
                Dim r = CInt(kv.Key \ Stride), col = CInt(kv.Key Mod Stride), c = kv.Value
                If TypeOf c.Value Is String Then
                    ' Text; "=..." is a formula and a leading apostrophe only marks text.
                    Dim s As String = c.Value
                    sl.SetCellValue(r, col, If(s.StartsWith("'"), s.Substring(1), s))
                ElseIf c.Value IsNot Nothing Then
                    sl.SetCellValue(r, col, CDbl(c.Value))
                End If
                Dim st = sl.CreateStyle()
                st.Font.Bold = c.Bold : st.Alignment.WrapText = c.WrapText : st.FormatCode = c.NumberFormat
                If c.Color.HasValue Then
                    Dim k = System.Drawing.ColorTranslator.FromOle(c.Color.Value)
                    st.Fill.SetPattern(PatternValues.Solid, k, k)
                End If
                sl.SetCellStyle(r, col, st)
            Next
            Merges.ForEach(Sub(m) sl.MergeWorksheetCells(m.Row1, m.Col1, m.Row2, m.Col2))
            For Each kv In Widths : sl.SetColumnWidth(kv.Key, kv.Value) : Next
            For Each kv In Heights : sl.SetRowHeight(kv.Key, kv.Value) : Next
            For Each pic In Shapes.Items
                sl.InsertPicture(New SpreadsheetLight.Drawing.SLPicture(pic, ImagePartType.Png))
            Next
            sl.SaveAs(file)
        End Sub
    End Class

    ' Pictures, kept as their files' data as Excel embeds them; the file shows each at its own size.
    Public Class Shapes
        Friend ReadOnly Items As New List(Of Byte())

        Public Sub AddPicture(Filename As String, LinkToFile As Object, SaveWithDocument As Object, Left As Single, Top As Single, Width As Single, Height As Single)
            ' Left and Top are ignored, so the picture gets no position, whereas Excel places it
            ' at those points.
            Items.Add(File.ReadAllBytes(Filename))
        End Sub
    End Class

    ' Cells from Row1, Col1 to Row2, Col2; formats go to each cell, a value or formula to the first
    ' (the program writes values to single cells and merged areas only).
    Public Class Range
        Friend ReadOnly Sheet As Worksheet, Row1, Col1, Row2, Col2 As Integer

        Friend Sub New(sheet As Worksheet, row1 As Integer, col1 As Integer, row2 As Integer, col2 As Integer)
            Me.Sheet = sheet : Me.Row1 = row1 : Me.Col1 = col1 : Me.Row2 = row2 : Me.Col2 = col2
        End Sub

        Friend Sub ForCells(act As Action(Of CellData))
            For r = Row1 To Row2
                For c = Col1 To Col2
                    act(Sheet.At(r, c))
                Next
            Next
        End Sub

        Public WriteOnly Property Value As Object
            Set(v As Object)
                Sheet.At(Row1, Col1).Value = v
            End Set
        End Property
        ' The stand-in's local list separator is ";", as in the formulas the program builds.
        Public WriteOnly Property FormulaLocal As String
            Set(v As String)
                Sheet.At(Row1, Col1).Value = v.Replace(";", ",")
            End Set
        End Property
        Public WriteOnly Property NumberFormat As String
            Set(v As String)
                ForCells(Sub(c) c.NumberFormat = v)
            End Set
        End Property
        Public WriteOnly Property HorizontalAlignment As Integer
            Set(v As Integer)
                ForCells(Sub(c) c.HorizontalAlignment = v)
            End Set
        End Property
        Public WriteOnly Property VerticalAlignment As Integer
            Set(v As Integer)
                ForCells(Sub(c) c.VerticalAlignment = v)
            End Set
        End Property
        Public WriteOnly Property WrapText As Boolean
            Set(v As Boolean)
                ForCells(Sub(c) c.WrapText = v)
            End Set
        End Property
        Public ReadOnly Property Font As Font
            Get
                Return New Font With {.Owner = Me}
            End Get
        End Property
        Public ReadOnly Property Interior As Interior
            Get
                Return New Interior With {.Owner = Me}
            End Get
        End Property
        Public ReadOnly Property Borders As Borders
            Get
                Return New Borders With {.Owner = Me}
            End Get
        End Property

        ' Clears values and formats.
        Public Sub Clear()
            For r = Row1 To Row2
                For c = Col1 To Col2
                    Sheet.Data.Remove(r * Worksheet.Stride + c)
                Next
            Next
        End Sub
        Public Sub Merge()
            Sheet.Merges.Add(Me)
        End Sub

        Public Property ColumnWidth As Double
            Get
                Return If(Sheet.Widths.ContainsKey(Col1), Sheet.Widths(Col1), 8.43)
            End Get
            Set(v As Double)
                Sheet.Widths(Col1) = v
            End Set
        End Property
        Public Property RowHeight As Double
            Get
                Return If(Sheet.Heights.ContainsKey(Row1), Sheet.Heights(Row1), 15)
            End Get
            Set(v As Double)
                Sheet.Heights(Row1) = v
            End Set
        End Property
    End Class

    Public Class Font
        Friend Owner As Range
        Public WriteOnly Property Bold As Boolean
            Set(v As Boolean)
                Owner.ForCells(Sub(c) c.Bold = v)
            End Set
        End Property
    End Class

    Public Class Interior
        Friend Owner As Range
        ' An OLE colour (&HBBGGRR).
        Public WriteOnly Property Color As Integer
            Set(v As Integer)
                Owner.ForCells(Sub(c) c.Color = v)
            End Set
        End Property
    End Class

    Public Class Borders
        Friend Owner As Range
        Public WriteOnly Property Weight As Integer
            Set(v As Integer)
                Owner.ForCells(Sub(c) c.BorderWeight = v)
            End Set
        End Property
    End Class

End Namespace
