' Loads one sheet of a workbook embedded as a resource into a jagged string array, and works out
' which columns of that sheet hold the code, sigla, price, description and other fields.
' NEW_ACC_XLSX_ACC_SHEET_PARMS picks the sheet name and column letters for the current product
' line and user, then turns each letter into a zero-based offset from the start column.
' NEW_ACC_CreateTable reads the start and end columns chosen there, and the row range stored in
' cells B1 and A1 of the sheet, so the parameter routine must run first. Both subtract the same
' start column, so the _Col_ offsets index directly into each row that NEW_ACC_CreateTable
' returns.
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Spreadsheet
Module A_NEW_ACC

    ''' <summary>
    ''' Column letters set by NEW_ACC_XLSX_ACC_SHEET_PARMS. The sheet name keeps its previous value
    ''' when no product check in that routine assigns it.
    ''' </summary>
    Public NEW_ACC_XLS_SHEET_NAME As String
    Public NEW_ACC_Col_MAG_CODE_SAB As String
    Public NEW_ACC_Col_ALFA_SIGLA_SAB As String
    Public NEW_ACC_Col_Price As String
    Public NEW_ACC_Col_VERSION As String
    Public NEW_ACC_Col_MOTOR As String
    Public NEW_ACC_Col_SIZE1 As String
    Public NEW_ACC_Col_SIZE2 As String
    Public NEW_ACC_Col_PIPE As String
    Public NEW_ACC_Col_ACC_NUM As String
    Public NEW_ACC_Col_FIRST_LANG As String
    Public NEW_ACC_START_COL As String,
                NEW_ACC_END_COL As String
    ''' <summary>
    ''' Written by NEW_ACC_CreateTable from cells B1 and A1 of the loaded sheet. Both bounds are
    ''' inclusive.
    ''' </summary>
    Public NEW_ACC_START_ROW As Integer,
                NEW_ACC_END_ROW As Integer
    ''' <summary>
    ''' Zero-based offsets from NEW_ACC_START_COL, used as indexes into a row from
    ''' NEW_ACC_CreateTable. Offsets that the chosen branch does not assign keep their earlier
    ''' values.
    ''' </summary>
    Public _Col_MAG_CODE_SAB As Integer
    Public _Col_ALFA_SIGLA_SAB As Integer
    Public _Col_DESCR As Integer
    Public _Col_Price As Integer
    Public _Col_VERSION As Integer
    Public _Col_MOTOR As Integer
    Public _Col_SIZE1 As Integer
    Public _Col_SIZE2 As Integer
    Public _Col_PIPE As Integer
    Public _Col_CONNECTION_SIDE As Integer
    Public _Col_ACC_NUM As Integer
    Private XLS_SHEET_NAME As String
    Public XLSX_NEW_ACC_File_Stream As IO.FileStream

    ''' <summary>
    ''' Opened on the first NEW_ACC_CreateTable call and reused by later calls, whatever sheet they
    ''' ask for.
    ''' </summary>
    Public NEW_ACC_XLSX_document As SpreadsheetDocument
    Public NEW_ACC_Workbook_Part As WorkbookPart
    Public NEW_ACC_MODEL As String
    Public NEW_ACC_MODELDESCR As String
    Private theSheet As Sheet
    Private Worksheet_Part As WorksheetPart

    Public Sub NEW_ACC_XLSX_ACC_SHEET_PARMS()
        Dim Start_Col_Idx As Short,
            Langs() As String
        ' In this layout only the code, sigla, price, number and description offsets are set. The
        ' version, motor, size and pipe offsets are left as they were.
        If (IS_SK() Or IS_SKECM()) And IsUser("FAIR") Then                '07/05/21
            NEW_ACC_XLS_SHEET_NAME = "FAIR_SK_ACC"
            NEW_ACC_Col_ALFA_SIGLA_SAB = "I"
            NEW_ACC_Col_MAG_CODE_SAB = "B"
            NEW_ACC_Col_Price = "G"
            NEW_ACC_Col_ACC_NUM = "C"
            NEW_ACC_Col_FIRST_LANG = "D"
            NEW_ACC_END_COL = "I"
            NEW_ACC_START_COL = "A"

            Start_Col_Idx = Col_Idx_Base1(NEW_ACC_START_COL)
            _Col_MAG_CODE_SAB = Col_Idx_Base1(NEW_ACC_Col_MAG_CODE_SAB) - Start_Col_Idx
            _Col_ALFA_SIGLA_SAB = Col_Idx_Base1(NEW_ACC_Col_ALFA_SIGLA_SAB) - Start_Col_Idx
            Langs = {"EN", "FR", "PO"}
            ' Descriptions sit one per language from column D onward. For French: D minus A = 3,
            ' plus index 1 = 4, so column E. A code outside the list gives index -1, which lands
            ' one column left of D.
            _Col_DESCR = Col_Idx_Base1(NEW_ACC_Col_FIRST_LANG) - Start_Col_Idx + Array.IndexOf(Langs, Lang_Name_Code)
            _Col_Price = Col_Idx_Base1(NEW_ACC_Col_Price) - Start_Col_Idx
            _Col_ACC_NUM = Col_Idx_Base1(NEW_ACC_Col_ACC_NUM) - Start_Col_Idx

        Else
            ' Default layout, which the checks below override piece by piece. The checks run in
            ' order, so when more than one product test is true, the last sheet name assigned
            ' wins.
            NEW_ACC_Col_ALFA_SIGLA_SAB = "A"
            NEW_ACC_Col_MAG_CODE_SAB = "B"
            NEW_ACC_Col_Price = "C"
            NEW_ACC_Col_MOTOR = "D"
            NEW_ACC_Col_VERSION = "H"
            NEW_ACC_Col_SIZE1 = "E"
            NEW_ACC_Col_SIZE2 = "F"
            NEW_ACC_Col_ACC_NUM = "G"
            NEW_ACC_Col_PIPE = "J"
            NEW_ACC_Col_FIRST_LANG = "K"
            NEW_ACC_END_COL = "T"
            NEW_ACC_START_COL = "A"
            ' Offset added to the first language column for SYROTOR users. The CRSL and SKJ
            ' branches below replace it.
            Dim CrslAccFirstDesriptionColumn_0 As Integer = 2
            If IS_MTL_ECM() Then
                NEW_ACC_XLS_SHEET_NAME = "ACC MTL-ECM"
            End If
            If IS_CRSL() Or IS_CRSL_ECM() Then
                '20/08/21 NELL'ECM 
                If IsUser("SYROTOR") Then
                    NEW_ACC_XLS_SHEET_NAME = "ACC CRSL CRSL-ECM-ARB"
                    NEW_ACC_Col_ALFA_SIGLA_SAB = "D"
                    NEW_ACC_Col_MAG_CODE_SAB = "B"
                    NEW_ACC_Col_MOTOR = "I"
                    NEW_ACC_Col_SIZE1 = "J"
                    NEW_ACC_Col_SIZE2 = "K"
                    NEW_ACC_Col_ACC_NUM = "M"
                    NEW_ACC_Col_PIPE = "L"
                    NEW_ACC_Col_FIRST_LANG = "C"
                    ' With C as the first language column, this holds C's own index rather than an
                    ' offset. The CRSL line after the column sum relies on that.
                    CrslAccFirstDesriptionColumn_0 = Col_Idx_Base1(NEW_ACC_Col_FIRST_LANG)
                    NEW_ACC_END_COL = "M"
                    NEW_ACC_START_COL = "A"
                Else
                    NEW_ACC_XLS_SHEET_NAME = "ACC CRSL CRSL-ECM"
                End If
            End If
            If IS_CFF_ECM() Then
                NEW_ACC_XLS_SHEET_NAME = "ACC CFF"
            End If
            If IS_SKJECM() Then
                If IsUser("SYROTOR") Then '24/08/21
                    NEW_ACC_XLS_SHEET_NAME = "ACC_SKJ_ARB"
                    CrslAccFirstDesriptionColumn_0 = 0
                Else
                    NEW_ACC_XLS_SHEET_NAME = "ACC SKJ"
                End If
            End If
            Start_Col_Idx = Col_Idx_Base1(NEW_ACC_START_COL)
            _Col_MAG_CODE_SAB = Col_Idx_Base1(NEW_ACC_Col_MAG_CODE_SAB) - Start_Col_Idx
            _Col_ALFA_SIGLA_SAB = Col_Idx_Base1(NEW_ACC_Col_ALFA_SIGLA_SAB) - Start_Col_Idx
            Langs = {"EN", "IT", "GE", "FR", "ES", "PO", "PL", "SE", "CZ", "RU"}
            ' For GARRINIX only EN and RU give a valid offset. Every other code gives -1.
            If IsUser("GARRINIX") Then Langs = {"EN", "xx", "xx", "xx", "xx", "xx", "xx", "xx", "xx", "RU"}
            ' Position of the current language among the description columns. For a non-SYROTOR
            ' user with RU: index 9, plus K minus A = 10, gives 19, so column T, the end column.
            ' The last language therefore still falls inside the table.
            _Col_DESCR = Array.IndexOf(Langs, Lang_Name_Code)
            ' SYROTOR users get a fixed offset instead of one chosen by language: 2 by default, 3
            ' from the CRSL sheet, 0 on ACC_SKJ_ARB.
            If IsUser("SYROTOR") Then _Col_DESCR = CrslAccFirstDesriptionColumn_0
            ' Must follow the offset choice above. Default SYROTOR case: K minus A = 10, plus 2 =
            ' 12, so column M.
            _Col_DESCR = Col_Idx_Base1(NEW_ACC_Col_FIRST_LANG) - Start_Col_Idx + _Col_DESCR
            ' For CRSL with SYROTOR this replaces the language offset: the description becomes
            ' column C itself, C minus A = 2, whatever the language.
            If (IS_CRSL() Or IS_CRSL_ECM()) AndAlso IsUser("SYROTOR") Then _Col_DESCR = CrslAccFirstDesriptionColumn_0 - Start_Col_Idx
            ' These use letters that any branch above may have changed, so they must come after
            ' all of those branches.
            _Col_Price = Col_Idx_Base1(NEW_ACC_Col_Price) - Start_Col_Idx
            _Col_VERSION = Col_Idx_Base1(NEW_ACC_Col_VERSION) - Start_Col_Idx
            _Col_MOTOR = Col_Idx_Base1(NEW_ACC_Col_MOTOR) - Start_Col_Idx
            _Col_SIZE1 = Col_Idx_Base1(NEW_ACC_Col_SIZE1) - Start_Col_Idx
            _Col_SIZE2 = Col_Idx_Base1(NEW_ACC_Col_SIZE2) - Start_Col_Idx
            _Col_PIPE = Col_Idx_Base1(NEW_ACC_Col_PIPE) - Start_Col_Idx
            _Col_ACC_NUM = Col_Idx_Base1(NEW_ACC_Col_ACC_NUM) - Start_Col_Idx
        End If
    End Sub
    ''' <summary>
    ''' Row index 0 is NEW_ACC_START_ROW and the last index is NEW_ACC_END_ROW. Each row holds the
    ''' columns from NEW_ACC_START_COL to NEW_ACC_END_COL inclusive. A row with no kept cell stays
    ''' Nothing, so callers must check a row before indexing into it.
    ''' </summary>
    Public Function NEW_ACC_CreateTable(ByVal sheetName As String) As String()()

        Dim XLSX_RESOURCE_NAME As String
        Dim startColumnIndex_0, startRowIndex_0, columnsCount, oldValuesCount, startColIdx As Integer
        Dim eof_name_col As Short
        Dim descendsWhere As IEnumerable(Of Cell)
        Dim cell As Cell
        Dim GetCellValue_0_long As Int32
        Dim START_ROW As Integer
        If NEW_ACC_XLSX_document Is Nothing Then
            XLSX_RESOURCE_NAME = "PELNEDOR.sab.xlsx"
            NEW_ACC_XLSX_document =
        SpreadsheetDocument.Open(Reflection.Assembly.GetExecutingAssembly() _
       .GetManifestResourceStream(XLSX_RESOURCE_NAME), isEditable:=False)
        End If
        NEW_ACC_Workbook_Part = NEW_ACC_XLSX_document.WorkbookPart
        startColIdx = Col_Idx_Base1(NEW_ACC_START_COL)
        ' sheetName must match an existing sheet. With no match, theSheet is Nothing and reading
        ' its Id fails.
        theSheet = (From sheet In NEW_ACC_Workbook_Part.Workbook.Descendants(Of Sheet)() Where sheet.Name = sheetName).FirstOrDefault
        Worksheet_Part = DirectCast(NEW_ACC_Workbook_Part.GetPartById(theSheet.Id), WorksheetPart)
        ' Cells A1 and B1 must exist, because the value of the first match is read without a
        ' check.
        descendsWhere = Worksheet_Part.Worksheet.Descendants(Of Cell)().Where(Function(cell_) cell_.CellReference = "A1")
        cell = descendsWhere.FirstOrDefault
        ' A1 holds the last data row. When A1 is stored as a shared string, its number is an index
        ' into Shared_String_Array, and the looked-up text becomes the row number.
        GetCellValue_0_long = Val(cell.InnerText)
        If Not cell.DataType Is Nothing AndAlso cell.DataType.Value = CellValues.SharedString Then
            GetCellValue_0_long = Shared_String_Array(Int32.Parse(GetCellValue_0_long))
        End If

        NEW_ACC_END_ROW = GetCellValue_0_long
        ' Nothing compares as 0 for an Integer, so the message appears when A1 yields 0.
        If NEW_ACC_END_ROW = Nothing Then MsgBox("NEW_ACC_END_ROW ")
        descendsWhere = Worksheet_Part.Worksheet.Descendants(Of Cell)().Where(Function(cell_) cell_.CellReference = "B1")
        cell = descendsWhere.FirstOrDefault
        ' B1 holds the first data row and is read as raw text, with no shared-string lookup.
        START_ROW = cell.InnerText
        NEW_ACC_START_ROW = START_ROW
        If NEW_ACC_START_ROW = Nothing Then MsgBox("NEW_ACC_START_ROW")
        eof_name_col = Col_Idx_Base1(NEW_ACC_END_COL)
        Dim cellColIdx_as_0BASE1 As Integer
        Dim cellsList = Worksheet_Part.Worksheet.Descendants(Of Cell)
        ' These are upper bounds, not counts. With columns A to T, this gives 19, so each row
        ' array gets 20 slots. Start row 3 and end row 10 give 7, so the table has 8 rows.
        columnsCount = eof_name_col - startColIdx
        oldValuesCount = GetCellValue_0_long - START_ROW
        Dim values_array = New String(oldValuesCount)() {}
        Dim digits As Char() = "0123456789".ToCharArray()   ' Array With characters 0 To 9
        ' Every cell in the sheet is visited, A1 and B1 included, and placed by its reference. The
        ' checks below drop any cell outside the rectangle.
        For Each cell_ In cellsList
            Dim cellReference As String = cell_.CellReference
            Dim ColumnNameEndIndex = cellReference.IndexOfAny(digits)  ' Find the first digit (0 - 9) In the cell reference
            ' For the reference K12, the first digit is at index 1, giving column K and row 12.
            cellColIdx_as_0BASE1 = Col_Idx_Base1(cellReference.Substring(0, ColumnNameEndIndex))
            Dim cellRowIdx_as_0BASE1 As Integer = Int32.Parse(cellReference.Substring(ColumnNameEndIndex))
            'IN 0 BASE:
            startColumnIndex_0 = cellColIdx_as_0BASE1 - startColIdx
            startRowIndex_0 = cellRowIdx_as_0BASE1 - START_ROW
            If startColumnIndex_0 < 0 Or startColumnIndex_0 > columnsCount Then Continue For
            If startRowIndex_0 < 0 Or startRowIndex_0 > oldValuesCount Then Continue For
            ' This tests for a count of 0. A cell with no child elements holds no value, so it is
            ' skipped and no row is created for it.
            If cell_.ChildElements.Count = Nothing Then Continue For
            ' Row arrays are created lazily, on the first kept cell in that row.
            If values_array(startRowIndex_0) Is Nothing Then values_array(startRowIndex_0) = New String(columnsCount) {}

            ' A shared-string cell stores an index, and its text comes from Shared_String_Array.
            ' Other cells use CellValue, or their whole inner text when there is no CellValue, as
            ' with an inline string.
            If Not (cell_.DataType Is Nothing) _
            AndAlso cell_.DataType.Value = CellValues.SharedString Then
                values_array(startRowIndex_0)(startColumnIndex_0) = Shared_String_Array(Int32.Parse(cell_.InnerText))
            Else
                If cell_.CellValue Is Nothing = True Then
                    values_array(startRowIndex_0)(startColumnIndex_0) = cell_.InnerText
                Else
                    values_array(startRowIndex_0)(startColumnIndex_0) = cell_.CellValue.InnerText
                End If
            End If

        Next
        NEW_ACC_CreateTable = values_array
    End Function
End Module
