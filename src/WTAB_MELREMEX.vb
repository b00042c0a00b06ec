' Reads a price list and several product sheets from an Excel workbook embedded as an assembly
' resource, and fills this module's fixed-size lookup arrays, which are indexed by option flags
' and sizes. READ_MELREMEX_PRICES opens the document once and caches its shared strings. It then
' runs the price-list reader before the product readers, because every product reader looks up
' each row's price by part code. Each product reader sets the shared column-range variables and
' calls MELREMEX_CreateTable to get a zero-based jagged table bounded by the row numbers stored in
' A1 and B1. It then maps cell codes such as "S", "L" or 1-based numbers onto array indices. Rows
' flagged "COMMENT LINE" are skipped, and a later row overwrites an earlier one that maps to the
' same slot.
Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Spreadsheet
Imports System.Reflection
Imports System.IO

''' <summary>
''' Loads the embedded price workbook into the public lookup arrays below. READ_MELREMEX_PRICES is
''' the entry point. Each READ_* routine reads one sheet and writes one product family.
''' </summary>
Module WTAB_MELREMEX

    Public MELREMEX_CRS_PRICES(1, 3, 4, 1) As Single
    Public MELREMEX_CRS_MODELS(1, 3, 4, 1, 1) As String
    Public MELREMEX_CRS_MODELDESCR(4, 1, 3, 4, 1, 1) As String
    Public MELREMEX_CRS_PART_CODES(1, 3, 4, 1, 1) As String

    ''' <summary>
    ''' Filled by READ_MELREMEX_CRSL_MODELS with indices (attack, power-1, valve-1, G3 flag), plus a
    ''' final L/R index for models, descriptions and part codes. Prices carry no L/R index, so left
    ''' and right rows share one price slot.
    ''' </summary>
    Public MELREMEX_CRSL_PRICES(1, 6, 4, 1) As Single
    Public MELREMEX_CRSL_MODELS(1, 6, 4, 1, 1) As String
    ''' <summary>
    ''' The leading index is a description slot 0..4; the CRSL reader fills only slot 0.
    ''' </summary>
    Public MELREMEX_CRSL_MODELDESCR(4, 1, 6, 4, 1, 1) As String
    Public MELREMEX_CRSL_PART_CODES(1, 6, 4, 1, 1) As String

    ''' <summary>
    ''' Filled by READ_MELREMEX_CRC_MODELS as (series, power-1, pipes-1, AR, LR, attack). The price
    ''' array leaves out LR, so both hands write the same price slot.
    ''' </summary>
    Public MELREMEX_CRC_PRICES(2, 8, 4, 1, 1) As Single
    Public MELREMEX_CRC_MODELS(2, 8, 4, 1, 1, 1) As String
    Public MELREMEX_CRC_MODELDESCR(4, 2, 8, 4, 1, 1, 1) As String
    Public MELREMEX_CRC_PART_CODES(2, 8, 4, 1, 1, 1) As String
    ''' <summary>
    ''' Holds the last non-empty column O text for each series and power; a blank cell leaves an
    ''' earlier value in place.
    ''' </summary>
    Public MELREMEX_CRC_DIMENSIONS(2, 8) As String


    ''' <summary>
    ''' ECM variant of the CRC layout without the attack index: prices use (series, power-1,
    ''' pipes-1, AR), and the other arrays add LR.
    ''' </summary>
    Public MELREMEX_CRC_ECM_PRICES(2, 8, 4, 1) As Single
    Public MELREMEX_CRC_ECM_MODELS(2, 8, 4, 1, 1) As String
    Public MELREMEX_CRC_ECM_MODELDESCR(4, 2, 8, 4, 1, 1) As String
    Public MELREMEX_CRC_ECM_PART_CODES(2, 8, 4, 1, 1) As String



    ''' <summary>
    ''' MT prices use (power-1, sequence-1). Models, descriptions and part codes add a motor index,
    ''' 0 for "L" and 1 otherwise.
    ''' </summary>
    Public MELREMEX_MT_PRICES(7, 5) As Single
    Public MELREMEX_MT_MODELS(7, 5, 1) As String
    Public MELREMEX_MT_MODELDESCR(4, 7, 5, 1) As String
    Public MELREMEX_MT_PART_CODES(7, 5, 1) As String

    ''' <summary>
    ''' Same layout as MT but with a smaller power range, so power codes must be 1..5.
    ''' </summary>
    Public MELREMEX_MTLECM_PRICES(4, 5) As Single
    Public MELREMEX_MTLECM_MODELS(4, 5, 1) As String
    Public MELREMEX_MTLECM_MODELDESCR(4, 4, 5, 1) As String
    Public MELREMEX_MTLECM_PART_CODES(4, 5, 1) As String


    ''' <summary>
    ''' Indexed (power, series-1, attack, G3, LR), where power is the raw leading digit of column F,
    ''' not shifted by one.
    ''' </summary>
    Public MELREMEX_SK_PRICES(6, 3, 1, 1, 1) As Single
    Public MELREMEX_SK_MODELS(6, 3, 1, 1, 1) As String
    ''' <summary>
    ''' All five description slots are used here: slot 0 from column C and slots 1..4 from the
    ''' language columns.
    ''' </summary>
    Public MELREMEX_SK_MODELDESCR(4, 6, 3, 1, 1, 1) As String
    Public MELREMEX_SK_PART_CODES(6, 3, 1, 1, 1) As String
    ''' <summary>
    ''' Dimension text for each power index, taken from column K; the last non-empty value wins.
    ''' </summary>
    Public MELREMEX_SK_DIMENSIONS(6) As String


    ''' <summary>
    ''' SKJ uses (size-1, series-1, attack, LR) for every array, prices included.
    ''' </summary>
    Public MELREMEX_SKJ_PRICES(1, 3, 1, 1) As Single
    Public MELREMEX_SKJ_MODELS(1, 3, 1, 1) As String
    Public MELREMEX_SKJ_MODELDESCR(4, 1, 3, 1, 1) As String
    Public MELREMEX_SKJ_PART_CODES(1, 3, 1, 1) As String

    ''' <summary>
    ''' CCN prices use (attack, power-1, valve-1, rotation, inside, series); the other arrays add an
    ''' L/R index last.
    ''' </summary>
    Public MELREMEX_CCN_PRICES(1, 2, 4, 1, 1, 1) As Single
    Public MELREMEX_CCN_MODELS(1, 2, 4, 1, 1, 1, 1) As String
    Public MELREMEX_CCN_MODELDESCR(4, 1, 2, 4, 1, 1, 1, 1) As String
    Public MELREMEX_CCN_PART_CODES(1, 2, 4, 1, 1, 1, 1) As String
    ''' <summary>
    ''' Dimension text for each (inside flag, power-1) pair, taken from column L.
    ''' </summary>
    Public MELREMEX_CCN_DIMENSIONS(1, 2) As String

    ''' <summary>
    ''' CVP puts the L/R flag first: (lr, power-1, valve-1, air inlet 0..2, AR). Prices share the
    ''' full layout.
    ''' </summary>
    Public MELREMEX_CVP_PRICES(1, 3, 2, 2, 1) As Single
    Public MELREMEX_CVP_MODELS(1, 3, 2, 2, 1) As String
    Public MELREMEX_CVP_MODELDESCR(4, 1, 3, 2, 2, 1) As String
    Public MELREMEX_CVP_PART_CODES(1, 3, 2, 2, 1) As String

    ''' <summary>
    ''' CFF indices are (AR, power-1, pipes 0..2, valve 0..2, lr), and descriptions fill slots 0..3
    ''' only.
    ''' </summary>
    Public MELREMEX_CFF_PRICES(1, 4, 2, 2, 1) As Single
    Public MELREMEX_CFF_MODELS(1, 4, 2, 2, 1) As String
    Public MELREMEX_CFF_MODELDESCR(4, 1, 4, 2, 2, 1) As String
    Public MELREMEX_CFF_PART_CODES(1, 4, 2, 2, 1) As String


    ''' <summary>
    ''' Text of each shared-string item by position, so a SharedString cell whose value is n reads
    ''' entry n. It is filled once, when the document is first opened.
    ''' </summary>
    Public MELREMEX_Shared_String_Array() As String

    ''' <summary>
    ''' Overwritten by every MELREMEX_CreateTable call, so only one table can be built at a time.
    ''' </summary>
    Private theSheet As DocumentFormat.OpenXml.Spreadsheet.Sheet
    ''' <summary>
    ''' Part for the sheet most recently found by MELREMEX_CreateTable; the table is built from its
    ''' cells.
    ''' </summary>
    Private Worksheet_Part As DocumentFormat.OpenXml.Packaging.WorksheetPart



    ''' <summary>
    ''' Copies each child of the shared string table into MELREMEX_Shared_String_Array in document
    ''' order, so index n matches the shared-string number that cells store. ReDim with the item
    ''' count gives bounds 0..count, which is one slot more than the items.
    ''' </summary>
    Private Sub MELREMEX_READ_THE_WHOLE_SHARED_STRING_TABLE(ByVal Spreadsheet_document As DocumentFormat.OpenXml.Packaging.SpreadsheetDocument)
        Dim workbookPart As DocumentFormat.OpenXml.Packaging.WorkbookPart = Spreadsheet_document.WorkbookPart
        Dim sharedStringTablePart As DocumentFormat.OpenXml.Packaging.SharedStringTablePart = Spreadsheet_document.WorkbookPart.SharedStringTablePart
        ReDim MELREMEX_Shared_String_Array(sharedStringTablePart.SharedStringTable.Elements(Of DocumentFormat.OpenXml.Spreadsheet.SharedStringItem)().Count)
        Dim element As DocumentFormat.OpenXml.OpenXmlElement
        Dim idx As Integer = 0
        ' InnerText joins the text of all descendants of an item, so run formatting is dropped and
        ' only the text is kept.
        For Each element In sharedStringTablePart.SharedStringTable.ChildElements
            MELREMEX_Shared_String_Array(idx) = element.InnerText
            idx += 1
        Next
    End Sub


    ''' <summary>
    ''' Loads all price and product arrays. On the first call the workbook is opened read-only from
    ''' the manifest resource and kept in MELREMEX_XLSX_document, so later calls reuse it and do not
    ''' re-read the shared strings.
    ''' </summary>
    Public Sub READ_MELREMEX_PRICES()
        Dim resource_name As String = "SAB_TRN.xlsx"
        If MELREMEX_XLSX_document Is Nothing Then
            Dim resource_path As String = "PELNEDOR." & resource_name
            ' GetManifestResourceStream returns Nothing when no resource has exactly this name,
            ' and the Open call then fails.
            Dim myStream As Stream = System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream(resource_path)
            MELREMEX_XLSX_document = DocumentFormat.OpenXml.Packaging.SpreadsheetDocument.Open(myStream, False)
            MELREMEX_READ_THE_WHOLE_SHARED_STRING_TABLE(MELREMEX_XLSX_document)

        End If
        ' Set on every call, because MELREMEX_CreateTable finds its sheets through this part.
        MELREMEX_Workbook_Part = MELREMEX_XLSX_document.WorkbookPart

        ' Must run first: each product reader prices its rows through price_from_Sorted_List,
        ' which returns 0 for any part code not yet in SorteList_PRICES.
        READ_MELREMEX_LISTINO_PREZZI()

        ' The product readers may run in any order among themselves. Each one sets all three
        ' column-range variables before building its table and writes only its own arrays.
        READ_MELREMEX_CRSL_MODELS()

        READ_MELREMEX_CRC_MODELS()
        READ_MELREMEX_CRC_ECM_MODELS()

        READ_MELREMEX_MT_MODELS()
        READ_MELREMEX_MTLECM_MODELS()

        READ_MELREMEX_SK_MODELS()
        READ_MELREMEX_SKJ_MODELS()

        READ_MELREMEX_CCN_MODELS()

        READ_MELREMEX_CVP_MODELS()

        ' Runs last and leaves MELREMEX_Col_ITALIAN empty. READ_MELREMEX_LISTINO_PREZZI does not
        ' set that column itself, so on a repeat call it inherits this value.
        READ_MELREMEX_CFF_MODELS()

    End Sub

    ''' <summary>
    ''' Builds a zero-based jagged table from the named sheet. It takes its column range from
    ''' MELREMEX_START_COL, MELREMEX_END_COL and MELREMEX_Col_ITALIAN, which callers set beforehand.
    ''' It also sets MELREMEX_START_ROW and MELREMEX_END_ROW, which callers then use for their loop
    ''' bounds.
    ''' </summary>
    Public Function MELREMEX_CreateTable(ByVal sheetName As String) As String()()

        ' FirstOrDefault yields Nothing for a sheet name that does not match, and reading
        ' theSheet.Id then throws. The caller's sheet name must therefore match a sheet in the
        ' workbook.
        theSheet = MELREMEX_Workbook_Part.Workbook.Descendants(Of Sheet).Where(Function(sheet) sheet.Name = sheetName).FirstOrDefault()
        Worksheet_Part = MELREMEX_Workbook_Part.GetPartById(theSheet.Id)
        Dim cell As Cell

        ' Column letters become numbers through Col_Idx_Base1, and table column 0 is the start
        ' column.
        Dim start_col As Integer = Col_Idx_Base1(MELREMEX_START_COL)
        Dim end_col As Integer = Col_Idx_Base1(MELREMEX_END_COL)
        ' A1 holds the last sheet row to read. A cell without CellValue, such as an inline string,
        ' is read through InnerText, and a shared-string value is an index into
        ' MELREMEX_Shared_String_Array. If there is no A1 cell at all, cell is Nothing and the
        ' next line throws.
        cell = Worksheet_Part.Worksheet.Descendants(Of Cell).Where(Function(e) e.CellReference = "A1").FirstOrDefault()
        If cell.CellValue Is Nothing Then
            MELREMEX_END_ROW = cell.InnerText
        Else
            MELREMEX_END_ROW = cell.CellValue.InnerText
            If cell.DataType IsNot Nothing AndAlso cell.DataType.Value = CellValues.SharedString Then
                MELREMEX_END_ROW = MELREMEX_Shared_String_Array(MELREMEX_END_ROW)
            End If
        End If
        ' A zero end row only raises a message box naming the variable; building carries on.
        If MELREMEX_END_ROW = 0 Then
            MsgBox("MELREMEX_END_ROW ")
        End If

        ' B1 holds the first sheet row to read. It is taken from InnerText without the
        ' shared-string lookup, so it has to be a numeric cell.
        cell = Worksheet_Part.Worksheet.Descendants(Of Cell).Where(Function(e) e.CellReference = "B1").FirstOrDefault()
        MELREMEX_START_ROW = cell.InnerText
        If MELREMEX_START_ROW = 0 Then
            MsgBox("MELREMEX_START_ROW")
        End If

        ' Language descriptions sit in four adjacent columns starting at MELREMEX_Col_ITALIAN. The
        ' range is stretched to cover all four whatever MELREMEX_END_COL says.
        If MELREMEX_Col_ITALIAN <> "" Then
            end_col = Col_Idx_Base1(MELREMEX_Col_ITALIAN) + 3

        End If


        ' Every cell of the sheet is scanned once, and cells outside the row and column window are
        ' ignored.
        Dim collCells As IEnumerable(Of Cell) =
            Worksheet_Part.Worksheet.Descendants(Of Cell)
        Dim arr() As Char = "0123456789".ToCharArray()
        Dim j As Integer
        Dim i As Integer
        Dim MAX_COL As Integer = end_col - start_col
        ' Example: A1 = 120 and B1 = 5 give MAX_ROW 115, so table rows 0..115 map to sheet rows
        ' 5..120.
        Dim MAX_ROW As Integer = MELREMEX_END_ROW - MELREMEX_START_ROW
        ' Only the outer array is sized here. A row array is created when the first non-empty cell
        ' in range arrives for it, so rows with no such cell stay Nothing.
        Dim MELREMEX_Table(MAX_ROW)() As String
        Dim r As Integer
        For Each c As Cell In collCells
            Dim rCell As String = c.CellReference
            ' A reference such as "AB12" is split at its first digit into the column "AB" and the
            ' row "12".
            Dim colLetter As String = rCell.Substring(0, rCell.IndexOfAny(arr))
            Dim rowNumber As String = rCell.Substring(rCell.IndexOfAny(arr))
            i = Col_Idx_Base1(colLetter)
            j = Integer.Parse(rowNumber)
            i = i - start_col
            j = j - MELREMEX_START_ROW
            ' i and j are now zero-based offsets from the start column and the start row.
            If (i >= 0) And (i <= MAX_COL) And (j >= 0) And (j <= MAX_ROW) Then
                r = c.ChildElements.Count
                ' Cells with no child elements, such as style-only cells, are skipped and leave
                ' their slot Nothing.
                If r = 0 Then
                    GoTo LOOP_NEXT
                End If
                If MELREMEX_Table(j) Is Nothing Then ReDim MELREMEX_Table(j)(MAX_COL)
                ' Shared-string cells store the item index as text, so "17" reads entry 17. Other
                ' cells give their value as the file stores it.
                If (c.DataType IsNot Nothing) AndAlso (c.DataType.Value = CellValues.SharedString) Then
                    MELREMEX_Table(j)(i) = MELREMEX_Shared_String_Array(Int32.Parse(c.InnerText))
                Else
                    ' Cells without a CellValue, such as inline strings, fall back to InnerText.
                    If c.CellValue Is Nothing Then
                        MELREMEX_Table(j)(i) = c.InnerText
                    Else
                        MELREMEX_Table(j)(i) = c.CellValue.InnerText

                    End If
                End If
LOOP_NEXT:
            End If
        Next
        ' Cells the sheet does not hold stay Nothing. The readers pass them through Trim, which
        ' turns Nothing into an empty string.
        Return MELREMEX_Table
    End Function

    ''' <summary>
    ''' Reads sheet DFxL, columns A..K, into the CRSL arrays, one row per model. Every row from B1
    ''' to A1 needs at least one non-empty cell in A..K, because a row left Nothing throws when it
    ''' is indexed.
    ''' </summary>
    Private Sub READ_MELREMEX_CRSL_MODELS()
        Dim sheetName As String = "DFxL"

        MELREMEX_START_COL = "A"
        MELREMEX_END_COL = "K"
        MELREMEX_Col_ITALIAN = ""
        Dim table()() = MELREMEX_CreateTable(sheetName)
        Dim COMMENT_LINE_str = "COMMENT LINE"
        Dim Col_Comments As Integer
        ' Rows marked in column F are skipped; for the other rows, that same column carries the
        ' attack code.
        Col_Comments = Col_Idx_Base1("F") - 1

        Dim Col_MODELS As Integer
        ' With MELREMEX_START_COL at "A", a table column equals Col_Idx_Base1(letter) minus
        ' Col_Idx_Base1("A"). These - 1 offsets therefore hold when "A" maps to 1.
        Col_MODELS = Col_Idx_Base1("A") - 1
        Dim Col_DESCR As Integer
        Col_DESCR = Col_Idx_Base1("C") - 1

        Dim Col_PART_CODE As Integer
        Col_PART_CODE = Col_Idx_Base1("B") - 1
        Dim Col_LISTINO As Integer
        Col_LISTINO = Col_Idx_Base1("D") - 1
        Dim Col_ATTACK As Integer
        Col_ATTACK = Col_Idx_Base1("F") - 1
        Dim Col_G3 As Integer
        Col_G3 = Col_Idx_Base1("G") - 1
        Dim Col_LR As Integer
        Col_LR = Col_Idx_Base1("H") - 1
        Dim Col_POWER As Integer
        Col_POWER = Col_Idx_Base1("J") - 1
        Dim Col_VALVE As Integer
        Col_VALVE = Col_Idx_Base1("K") - 1
        Dim model As String = ""
        Dim model_descr As String = ""
        Dim part_code As String = ""
        Dim numero_pompe As Integer
        Dim ATTACK As Integer
        Dim POWER As Integer
        Dim attack_g3 As Integer
        Dim lr As Integer
        Dim power_rif As Integer
        Dim valve_rif As Integer

        Dim start_row As Integer = 0
        ' Same count as MAX_ROW in MELREMEX_CreateTable, so the loop visits every table row.
        Dim last_row As Integer = MELREMEX_END_ROW - MELREMEX_START_ROW

        For row As Integer = start_row To last_row
            If Trim(table(row)(Col_Comments)) = COMMENT_LINE_str Then
                GoTo LOOP_NEXT
            End If
            model = Trim(table(row)(Col_MODELS))
            model_descr = Trim(table(row)(Col_DESCR))
            part_code = Trim(table(row)(Col_PART_CODE))
            ' Any text other than "S", blank included, maps to 1.
            ATTACK = IIf(Trim(table(row)(Col_ATTACK)) = "S", 0, 1)
            attack_g3 = IIf(Trim(table(row)(Col_G3)) = "G3", 1, 0)
            lr = IIf(Trim(table(row)(Col_LR)) = "L", 0, 1)
            ' Val of a 1-based number minus one gives the index, so "3" becomes 2. A blank cell
            ' gives Val 0 and so -1, which is out of range and throws. Power must be 1..7 and
            ' valve 1..5.
            power_rif = Val(Trim(table(row)(Col_POWER))) - 1
            valve_rif = Val(Trim(table(row)(Col_VALVE))) - 1
            ' Prices have no L/R index, so when both hands exist, the row read later sets the
            ' shared price.
            MELREMEX_CRSL_PRICES(ATTACK, power_rif, valve_rif, attack_g3) = price_from_Sorted_List(part_code)
            MELREMEX_CRSL_MODELS(ATTACK, power_rif, valve_rif, attack_g3, lr) = model
            MELREMEX_CRSL_MODELDESCR(0, ATTACK, power_rif, valve_rif, attack_g3, lr) = model_descr
            MELREMEX_CRSL_PART_CODES(ATTACK, power_rif, valve_rif, attack_g3, lr) = part_code
LOOP_NEXT:
        Next row
    End Sub


    ''' <summary>
    ''' Reads sheet FxAS_fcu, columns A..O, into the CRC arrays, with the same row rules as the CRSL
    ''' reader.
    ''' </summary>
    Private Sub READ_MELREMEX_CRC_MODELS()
        Dim sheetName As String = "FxAS_fcu"

        MELREMEX_START_COL = "A"
        MELREMEX_END_COL = "O"
        MELREMEX_Col_ITALIAN = ""
        Dim table()() = MELREMEX_CreateTable(sheetName)

        Dim COMMENT_LINE_str = "COMMENT LINE"
        Dim Col_Comments As Integer
        ' Column M marks comment rows and also holds the power number of the other rows.
        Col_Comments = Col_Idx_Base1("M") - 1

        Dim Col_MODELS As Integer
        Col_MODELS = Col_Idx_Base1("C") - 1
        Dim Col_DESCR As Integer
        Col_DESCR = Col_Idx_Base1("D") - 1

        Dim Col_PART_CODE As Integer
        Col_PART_CODE = Col_Idx_Base1("A") - 1
        Dim Col_LISTINO As Integer
        Col_LISTINO = Col_Idx_Base1("E") - 1
        Dim Col_SERIES As Integer
        Col_SERIES = Col_Idx_Base1("F") - 1
        Dim Col_ATTACK As Integer
        Col_ATTACK = Col_Idx_Base1("I") - 1
        Dim Col_AR As Integer
        Col_AR = Col_Idx_Base1("K") - 1
        Dim Col_LR As Integer
        Col_LR = Col_Idx_Base1("L") - 1
        Dim Col_POWER As Integer
        Col_POWER = Col_Idx_Base1("M") - 1
        Dim Col_PIPES As Integer
        Col_PIPES = Col_Idx_Base1("N") - 1
        Dim Col_DIMENSIONS As Integer
        Col_DIMENSIONS = Col_Idx_Base1("O") - 1

        Dim CRC_model As String = ""
        Dim model_descr As String = ""
        Dim part_code As String = ""
        Dim item As String
        Dim series As Integer
        Dim numero_pompe As Integer
        Dim ATTACK As Integer
        Dim AR As Integer
        Dim POWER As Integer
        Dim LR As Integer
        Dim PIPES As Integer
        Dim power_rif As Integer
        Dim PIPES_rif As Integer
        Dim DIMENSIONS As String
        Dim start_row As Integer = 0
        Dim last_row As Integer = MELREMEX_END_ROW - MELREMEX_START_ROW
        For row As Integer = start_row To last_row
            If Trim(table(row)(Col_Comments)) = COMMENT_LINE_str Then
                GoTo LOOP_NEXT
            End If
            CRC_model = Trim(table(row)(Col_MODELS))
            model_descr = Trim(table(row)(Col_DESCR))
            part_code = Trim(table(row)(Col_PART_CODE))
            item = Trim(table(row)(Col_SERIES))
            ' series keeps its value across rows. A code other than these three reuses the
            ' previous row's series, or 0 on the first row.
            If item = "FVAS" Then series = 0
            If item = "FCAS" Then series = 1
            If item = "FKAS" Then series = 2

            ATTACK = IIf(Trim(table(row)(Col_ATTACK)) = "S", 0, 1)
            ' "A" maps to 1; any other text, blank included, maps to 0.
            AR = IIf(Trim(table(row)(Col_AR)) = "A", 1, 0)
            LR = IIf(Trim(table(row)(Col_LR)) = "L", 0, 1)
            ' Power must be 1..9 and pipes 1..5 to fit the CRC arrays.
            power_rif = Val(Trim(table(row)(Col_POWER))) - 1
            PIPES_rif = Val(Trim(table(row)(Col_PIPES))) - 1
            DIMENSIONS = Trim(table(row)(Col_DIMENSIONS))
            MELREMEX_CRC_MODELS(series, power_rif, PIPES_rif, AR, LR, ATTACK) = CRC_model
            MELREMEX_CRC_MODELDESCR(0, series, power_rif, PIPES_rif, AR, LR, ATTACK) = model_descr
            MELREMEX_CRC_PART_CODES(series, power_rif, PIPES_rif, AR, LR, ATTACK) = part_code
            ' Prices leave out LR, so left and right rows of one combination share a price.
            MELREMEX_CRC_PRICES(series, power_rif, PIPES_rif, AR, ATTACK) = price_from_Sorted_List(part_code)
            ' Only a non-empty column O sets the dimension for this series and power, so one row
            ' per size is enough.
            If DIMENSIONS <> "" Then
                MELREMEX_CRC_DIMENSIONS(series, power_rif) = DIMENSIONS
            End If


LOOP_NEXT:
        Next row
    End Sub


    ''' <summary>
    ''' Reads sheet FxAE_fcU, columns A..N, into the CRC ECM arrays, with the same row rules as the
    ''' CRC reader.
    ''' </summary>
    Private Sub READ_MELREMEX_CRC_ECM_MODELS()
        Dim sheetName As String = "FxAE_fcU"

        MELREMEX_START_COL = "A"
        MELREMEX_END_COL = "N"
        MELREMEX_Col_ITALIAN = ""
        Dim table()() = MELREMEX_CreateTable(sheetName)

        Dim COMMENT_LINE_str = "COMMENT LINE"
        Dim Col_Comments As Integer
        Col_Comments = Col_Idx_Base1("M") - 1

        Dim Col_MODELS As Integer
        Col_MODELS = Col_Idx_Base1("C") - 1
        Dim Col_DESCR As Integer
        Col_DESCR = Col_Idx_Base1("D") - 1

        Dim Col_PART_CODE As Integer
        Col_PART_CODE = Col_Idx_Base1("A") - 1
        Dim Col_LISTINO As Integer
        Col_LISTINO = Col_Idx_Base1("E") - 1
        Dim Col_SERIES As Integer
        Col_SERIES = Col_Idx_Base1("F") - 1
        Dim Col_AR As Integer
        Col_AR = Col_Idx_Base1("K") - 1
        Dim Col_LR As Integer
        Col_LR = Col_Idx_Base1("L") - 1
        Dim Col_POWER As Integer
        Col_POWER = Col_Idx_Base1("M") - 1
        Dim Col_PIPES As Integer
        Col_PIPES = Col_Idx_Base1("N") - 1

        Dim CRC_model As String = ""
        Dim model_descr As String = ""
        Dim part_code As String = ""
        Dim series As Integer
        Dim pipes As Integer
        Dim AR As Integer
        Dim POWER As Integer
        Dim LR As Integer
        Dim pipes_rif As Integer
        Dim power_rif As Integer
        Dim item As String
        Dim i0 As Integer
        Dim i1 As Integer
        Dim i2 As Integer
        Dim i3 As Integer
        Dim i4 As Integer

        Dim start_row As Integer = 0
        Dim last_row As Integer = MELREMEX_END_ROW - MELREMEX_START_ROW
        '=== for ecm need of initialize to "-" the matrix
        For i0 = 0 To UBound(MELREMEX_CRC_ECM_MODELS, 1)
            For i1 = 0 To UBound(MELREMEX_CRC_ECM_MODELS, 2)
                For i2 = 0 To UBound(MELREMEX_CRC_ECM_MODELS, 3)
                    For i3 = 0 To UBound(MELREMEX_CRC_ECM_MODELS, 4)
                        For i4 = 0 To UBound(MELREMEX_CRC_ECM_MODELS, 5)
                            MELREMEX_CRC_ECM_MODELS(i0, i1, i2, i3, i4) = "-"
                        Next i4
                    Next i3
                Next i2
            Next i1
        Next i0

        For row As Integer = start_row To last_row
            If Trim(table(row)(Col_Comments)) = COMMENT_LINE_str Then
                GoTo LOOP_NEXT
            End If

            CRC_model = Trim(table(row)(Col_MODELS))
            model_descr = Trim(table(row)(Col_DESCR))
            part_code = Trim(table(row)(Col_PART_CODE))
            item = Trim(table(row)(Col_SERIES))
            ' As in the CRC reader, an unknown series code keeps the previous row's value.
            If item = "FVAE" Then series = 0
            If item = "FCAE" Then series = 1
            If item = "FKAE" Then series = 2
            AR = IIf(Trim(table(row)(Col_AR)) = "A", 1, 0)
            LR = IIf(Trim(table(row)(Col_LR)) = "L", 0, 1)
            power_rif = Val(Trim(table(row)(Col_POWER))) - 1
            pipes_rif = Val(Trim(table(row)(Col_PIPES))) - 1
            ' There is no attack index here, and prices still leave out LR.
            MELREMEX_CRC_ECM_PRICES(series, power_rif, pipes_rif, AR) = price_from_Sorted_List(part_code)
            MELREMEX_CRC_ECM_MODELS(series, power_rif, pipes_rif, AR, LR) = CRC_model
            MELREMEX_CRC_ECM_MODELDESCR(0, series, power_rif, pipes_rif, AR, LR) = model_descr
            MELREMEX_CRC_ECM_PART_CODES(series, power_rif, pipes_rif, AR, LR) = part_code

LOOP_NEXT:
        Next row
    End Sub

    ''' <summary>
    ''' Reads sheet BFEL, columns A..J, into the MTLECM arrays.
    ''' </summary>
    Private Sub READ_MELREMEX_MTLECM_MODELS()
        Dim sheetName As String = "BFEL"

        MELREMEX_START_COL = "A"
        MELREMEX_END_COL = "J"
        MELREMEX_Col_ITALIAN = ""
        Dim table()() = MELREMEX_CreateTable(sheetName)

        Dim COMMENT_LINE_str = "COMMENT LINE"
        Dim Col_Comments As Integer
        ' Column J marks comment rows and also holds the sequence number.
        Col_Comments = Col_Idx_Base1("J") - 1

        Dim Col_MODELS As Integer
        Col_MODELS = Col_Idx_Base1("B") - 1
        Dim Col_DESCR As Integer
        Col_DESCR = Col_Idx_Base1("E") - 1

        Dim Col_PART_CODE As Integer
        Col_PART_CODE = Col_Idx_Base1("C") - 1
        Dim Col_LISTINO As Integer
        Col_LISTINO = Col_Idx_Base1("D") - 1
        Dim Col_POWER As Integer
        Col_POWER = Col_Idx_Base1("G") - 1
        Dim Col_MOTOR As Integer
        Col_MOTOR = Col_Idx_Base1("I") - 1
        Dim Col_SEQ As Integer
        Col_SEQ = Col_Idx_Base1("J") - 1

        Dim model As String = ""
        Dim model_descr As String = ""
        Dim part_code As String = ""


        Dim seq As Integer
        Dim power_rif As Integer
        Dim motor As Integer
        Dim start_row As Integer = 0
        Dim last_row As Integer = MELREMEX_END_ROW - MELREMEX_START_ROW
        For row As Integer = start_row To last_row
            If Trim(table(row)(Col_Comments)) = COMMENT_LINE_str Then
                GoTo LOOP_NEXT
            End If
            model = Trim(table(row)(Col_MODELS))
            model_descr = Trim(table(row)(Col_DESCR))
            part_code = Trim(table(row)(Col_PART_CODE))

            ' Only the first character counts, so a power text "3xx" gives index 2. The result
            ' must be 0..4 for this array.
            power_rif = Val(Microsoft.VisualBasic.Left(Trim(table(row)(Col_POWER)), 1)) - 1
            ' "L" maps to motor 0; any other text, blank included, maps to 1.
            motor = IIf(Trim(table(row)(Col_MOTOR)) = "L", 0, 1)
            seq = Val(Trim(table(row)(Col_SEQ))) - 1
            ' Prices have no motor index, so both motor rows of one power and sequence share a
            ' price.
            MELREMEX_MTLECM_PRICES(power_rif, seq) = price_from_Sorted_List(part_code)
            MELREMEX_MTLECM_MODELS(power_rif, seq, motor) = model
            MELREMEX_MTLECM_MODELDESCR(0, power_rif, seq, motor) = model_descr
            MELREMEX_MTLECM_PART_CODES(power_rif, seq, motor) = part_code

LOOP_NEXT:
        Next row

    End Sub


    ''' <summary>
    ''' Reads sheet BFS_ducted. The layout is that of the MTLECM reader, except that the part code
    ''' comes from column A and the description from column C.
    ''' </summary>
    Private Sub READ_MELREMEX_MT_MODELS()
        Dim sheetName As String = "BFS_ducted"

        MELREMEX_START_COL = "A"
        MELREMEX_END_COL = "J"
        MELREMEX_Col_ITALIAN = ""
        Dim table()() = MELREMEX_CreateTable(sheetName)

        Dim COMMENT_LINE_str = "COMMENT LINE"
        Dim Col_Comments As Integer
        Col_Comments = Col_Idx_Base1("J") - 1

        Dim Col_MODELS As Integer
        Col_MODELS = Col_Idx_Base1("B") - 1
        Dim Col_DESCR As Integer
        Col_DESCR = Col_Idx_Base1("C") - 1

        Dim Col_PART_CODE As Integer
        Col_PART_CODE = Col_Idx_Base1("A") - 1
        Dim Col_LISTINO As Integer
        Col_LISTINO = Col_Idx_Base1("D") - 1
        Dim Col_POWER As Integer
        Col_POWER = Col_Idx_Base1("G") - 1
        Dim Col_MOTOR As Integer
        Col_MOTOR = Col_Idx_Base1("I") - 1
        Dim Col_SEQ As Integer
        Col_SEQ = Col_Idx_Base1("J") - 1

        Dim model As String = ""
        Dim model_descr As String = ""
        Dim part_code As String = ""


        Dim seq As Integer
        Dim power_rif As Integer
        Dim motor As Integer
        Dim start_row As Integer = 0
        Dim last_row As Integer = MELREMEX_END_ROW - MELREMEX_START_ROW
        For row As Integer = start_row To last_row
            If Trim(table(row)(Col_Comments)) = COMMENT_LINE_str Then
                GoTo LOOP_NEXT
            End If
            model = Trim(table(row)(Col_MODELS))
            model_descr = Trim(table(row)(Col_DESCR))
            part_code = Trim(table(row)(Col_PART_CODE))

            ' The leading power digit must be 1..8 and the sequence 1..6 to fit the MT arrays.
            power_rif = Val(Microsoft.VisualBasic.Left(Trim(table(row)(Col_POWER)), 1)) - 1
            motor = IIf(Trim(table(row)(Col_MOTOR)) = "L", 0, 1)
            seq = Val(Trim(table(row)(Col_SEQ))) - 1
            MELREMEX_MT_PRICES(power_rif, seq) = price_from_Sorted_List(part_code)
            MELREMEX_MT_MODELS(power_rif, seq, motor) = model
            MELREMEX_MT_MODELDESCR(0, power_rif, seq, motor) = model_descr
            MELREMEX_MT_PART_CODES(power_rif, seq, motor) = part_code

LOOP_NEXT:
        Next row
    End Sub

    ''' <summary>
    ''' Reads sheet CWx_cassettes. MELREMEX_Col_ITALIAN "L" makes the table reach column O for the
    ''' four language columns.
    ''' </summary>
    Private Sub READ_MELREMEX_SK_MODELS()
        Dim sheetName As String = "CWx_cassettes"

        MELREMEX_START_COL = "A"
        MELREMEX_Col_ITALIAN = "L"
        MELREMEX_END_COL = "O"
        Dim table()() = MELREMEX_CreateTable(sheetName)

        Dim COMMENT_LINE_str = "COMMENT LINE"
        Dim Col_Comments As Integer
        ' Column F marks comment rows and also holds the power digit.
        Col_Comments = Col_Idx_Base1("F") - 1

        Dim Col_MODELS As Integer
        Col_MODELS = Col_Idx_Base1("B") - 1
        Dim Col_DESCR As Integer
        Col_DESCR = Col_Idx_Base1("C") - 1

        Dim Col_PART_CODE As Integer
        Col_PART_CODE = Col_Idx_Base1("A") - 1
        Dim Col_LISTINO As Integer
        Col_LISTINO = Col_Idx_Base1("D") - 1
        Dim Col_POWER As Integer
        Col_POWER = Col_Idx_Base1("F") - 1
        Dim Col_SERIES As Integer
        Col_SERIES = Col_Idx_Base1("G") - 1
        Dim Col_ATTACK As Integer
        Col_ATTACK = Col_Idx_Base1("H") - 1
        Dim Col_G3 As Integer
        Col_G3 = Col_Idx_Base1("I") - 1
        Dim Col_LR As Integer
        Col_LR = Col_Idx_Base1("J") - 1
        Dim Col_QUOTE As Integer
        Col_QUOTE = Col_Idx_Base1("K") - 1

        Dim model As String = ""
        Dim model_descr As String = ""
        Dim part_code As String = ""


        Dim seq As Integer
        Dim power_rif As Integer
        Dim series As Integer
        Dim attack As Integer
        Dim attack_g3 As Integer
        Dim lr As Integer
        Dim QUOTE As String
        Dim start_row As Integer = 0
        Dim last_row As Integer = MELREMEX_END_ROW - MELREMEX_START_ROW
        For row As Integer = start_row To last_row
            If Trim(table(row)(Col_Comments)) = COMMENT_LINE_str Then
                GoTo LOOP_NEXT
            End If
            model = Trim(table(row)(Col_MODELS))
            model_descr = Trim(table(row)(Col_DESCR))
            part_code = Trim(table(row)(Col_PART_CODE))

            ' Unlike the other readers this is not shifted by one, so the digit is used as the
            ' index directly. It must be 0..6 to fit MELREMEX_SK_PRICES.
            power_rif = Val(Microsoft.VisualBasic.Left(Trim(table(row)(Col_POWER)), 1))
            ' Series in column G must be 1..4.
            series = Val(Trim(table(row)(Col_SERIES))) - 1
            attack = IIf(Trim(table(row)(Col_ATTACK)) = "S", 0, 1)
            ' Here "N" means 0, and any other text, blank included, means 1.
            attack_g3 = IIf(Trim(table(row)(Col_G3)) = "N", 0, 1)
            lr = IIf(Trim(table(row)(Col_LR)) = "N", 0, 1)
            QUOTE = Trim(table(row)(Col_QUOTE))
            ' Dimension text is stored only when column K is non-empty, so it is kept per power
            ' index.
            If QUOTE <> "" Then
                MELREMEX_SK_DIMENSIONS(power_rif) = QUOTE
            End If
            MELREMEX_SK_PRICES(power_rif, series, attack, attack_g3, lr) = price_from_Sorted_List(part_code)
            MELREMEX_SK_MODELS(power_rif, series, attack, attack_g3, lr) = model
            MELREMEX_SK_MODELDESCR(0, power_rif, series, attack, attack_g3, lr) = model_descr

            Dim Col_I As Integer
            ' Zero-based table index of the first language column; this holds because the table
            ' starts at column A.
            Col_I = Col_Idx_Base1(MELREMEX_Col_ITALIAN) - 1

            ' Slots 1..4 come from the four columns starting at MELREMEX_Col_ITALIAN: L, M, N and
            ' O for this sheet. Slot 0 keeps the column C text.
            For I = 1 To 4
                If Lang_Name_Code = "IT" Then table_Col_DESCR = Col_I
                If Lang_Name_Code = "FR" Then table_Col_DESCR = Col_I + 1
                If Lang_Name_Code = "GE" Then table_Col_DESCR = Col_I + 2
                If Lang_Name_Code = "RU" Then table_Col_DESCR = Col_I + 3

                MELREMEX_SK_MODELDESCR(I, power_rif, series, attack, attack_g3, lr) = Trim(table(row)(Col_I + I - 1))
            Next
            MELREMEX_SK_PART_CODES(power_rif, series, attack, attack_g3, lr) = part_code
LOOP_NEXT:
        Next row
    End Sub
    Private Sub READ_MELREMEX_SKJ_MODELS()
        Dim sheetName As String = "CWJ"

        MELREMEX_START_COL = "A"
        MELREMEX_Col_ITALIAN = "J"
        MELREMEX_END_COL = "M"
        Dim table()() = MELREMEX_CreateTable(sheetName)

        Dim COMMENT_LINE_str = "COMMENT LINE"
        Dim Col_Comments As Integer
        ' Column E marks comment rows and also holds the size code.
        Col_Comments = Col_Idx_Base1("E") - 1

        Dim Col_MODELS As Integer
        Col_MODELS = Col_Idx_Base1("B") - 1
        Dim Col_DESCR As Integer
        Col_DESCR = Col_Idx_Base1("I") - 1

        Dim Col_PART_CODE As Integer
        Col_PART_CODE = Col_Idx_Base1("C") - 1
        Dim Col_LISTINO As Integer
        Col_LISTINO = Col_Idx_Base1("D") - 1
        Dim Col_SIZE As Integer
        Col_SIZE = Col_Idx_Base1("E") - 1
        Dim Col_SERIES As Integer
        Col_SERIES = Col_Idx_Base1("F") - 1
        Dim Col_ATTACK As Integer
        Col_ATTACK = Col_Idx_Base1("G") - 1
        Dim Col_LR As Integer
        Col_LR = Col_Idx_Base1("H") - 1

        Dim model As String = ""
        Dim model_descr As String = ""
        Dim part_code As String = ""


        Dim seq As Integer
        Dim power_rif As Integer
        Dim series As Integer
        Dim attack As Integer
        Dim lr As Integer
        Dim start_row As Integer = 0
        Dim last_row As Integer = MELREMEX_END_ROW - MELREMEX_START_ROW
        For row As Integer = start_row To last_row
            If Trim(table(row)(Col_Comments)) = COMMENT_LINE_str Then
                GoTo LOOP_NEXT
            End If
            model = Trim(table(row)(Col_MODELS))
            model_descr = Trim(table(row)(Col_DESCR))
            part_code = Trim(table(row)(Col_PART_CODE))

            ' The first character of the size must be 1 or 2, which gives index 0 or 1.
            power_rif = Val(Microsoft.VisualBasic.Left(Trim(table(row)(Col_SIZE)), 1)) - 1
            series = Val(Trim(table(row)(Col_SERIES))) - 1
            attack = IIf(Trim(table(row)(Col_ATTACK)) = "N", 0, 1)
            lr = IIf(Trim(table(row)(Col_LR)) = "N", 0, 1)
            MELREMEX_SKJ_PRICES(power_rif, series, attack, lr) = price_from_Sorted_List(part_code)
            MELREMEX_SKJ_MODELS(power_rif, series, attack, lr) = model
            MELREMEX_SKJ_MODELDESCR(0, power_rif, series, attack, lr) = model_descr

            Dim Col_I As Integer
            Col_I = Col_Idx_Base1(MELREMEX_Col_ITALIAN) - 1
            For I = 1 To 4
                If Lang_Name_Code = "IT" Then table_Col_DESCR = Col_I
                If Lang_Name_Code = "FR" Then table_Col_DESCR = Col_I + 1
                If Lang_Name_Code = "GE" Then table_Col_DESCR = Col_I + 2
                If Lang_Name_Code = "RU" Then table_Col_DESCR = Col_I + 3

                MELREMEX_SKJ_MODELDESCR(I, power_rif, series, attack, lr) = Trim(table(row)(Col_I + I - 1))
            Next
            MELREMEX_SKJ_PART_CODES(power_rif, series, attack, lr) = part_code

LOOP_NEXT:
        Next row
    End Sub

    ''' <summary>
    ''' Reads sheet CFAx_cassettes, columns A..L, into the CCN arrays.
    ''' </summary>
    Private Sub READ_MELREMEX_CCN_MODELS()
        Dim sheetName As String = "CFAx_cassettes"

        MELREMEX_START_COL = "A"
        MELREMEX_END_COL = "L"
        MELREMEX_Col_ITALIAN = ""
        Dim table()() = MELREMEX_CreateTable(sheetName)

        Dim COMMENT_LINE_str = "COMMENT LINE"
        Dim Col_Comments As Integer
        ' Column E marks comment rows and also holds the attack code.
        Col_Comments = Col_Idx_Base1("E") - 1

        Dim Col_MODELS As Integer
        Col_MODELS = Col_Idx_Base1("B") - 1
        Dim Col_DESCR As Integer
        Col_DESCR = Col_Idx_Base1("C") - 1

        Dim Col_PART_CODE As Integer
        Col_PART_CODE = Col_Idx_Base1("A") - 1
        Dim Col_LISTINO As Integer
        Col_LISTINO = Col_Idx_Base1("D") - 1
        Dim Col_SERIES As Integer
        Col_SERIES = Col_Idx_Base1("K") - 1
        Dim Col_ATTACK As Integer
        Col_ATTACK = Col_Idx_Base1("E") - 1
        Dim Col_Rotation As Integer
        Col_Rotation = Col_Idx_Base1("F") - 1
        Dim Col_POWER As Integer
        Col_POWER = Col_Idx_Base1("I") - 1
        Dim Col_VALVE As Integer
        Col_VALVE = Col_Idx_Base1("J") - 1
        Dim Col_INSIDE As Integer
        Col_INSIDE = Col_Idx_Base1("G") - 1
        Dim Col_LR As Integer
        Col_LR = Col_Idx_Base1("H") - 1
        Dim Col_QUOTE As Integer
        Col_QUOTE = Col_Idx_Base1("L") - 1

        Dim CCN_model As String = ""
        Dim model_descr As String = ""
        Dim part_code As String = ""
        Dim numero_pompe As Integer
        Dim ATTACK As Integer
        Dim ROTATION As Integer
        Dim POWER As Integer
        Dim INSIDE As Integer
        Dim VALVE As Integer
        Dim lr As Integer
        Dim series As Integer
        Dim QUOTE As String

        Dim power_rif As Integer
        Dim VALVE_rif As Integer

        Dim start_row As Integer = 0
        Dim last_row As Integer = MELREMEX_END_ROW - MELREMEX_START_ROW
        For row As Integer = start_row To last_row
            If Trim(table(row)(Col_Comments)) = COMMENT_LINE_str Then
                GoTo LOOP_NEXT
            End If
            CCN_model = Trim(table(row)(Col_MODELS))
            model_descr = Trim(table(row)(Col_DESCR))
            part_code = Trim(table(row)(Col_PART_CODE))

            ATTACK = IIf(Trim(table(row)(Col_ATTACK)) = "S", 0, 1)
            ' "G3" maps to rotation 1; any other text maps to 0.
            ROTATION = IIf(Trim(table(row)(Col_Rotation)) = "G3", 1, 0)
            ' "R" maps to inside 1; any other text maps to 0.
            INSIDE = IIf(Trim(table(row)(Col_INSIDE)) = "R", 1, 0)
            lr = IIf(Trim(table(row)(Col_LR)) = "L", 0, 1)
            ' Power must be 1..3 and valve 1..5 to fit the CCN arrays.
            power_rif = Val(Trim(table(row)(Col_POWER))) - 1
            VALVE_rif = Val(Trim(table(row)(Col_VALVE))) - 1
            ' "S" in column K maps to series 0; anything else maps to 1.
            series = IIf(Trim(table(row)(Col_SERIES)) = "S", 0, 1)
            QUOTE = Trim(table(row)(Col_QUOTE))

            ' Prices leave out the L/R index, so both hands share one price.
            MELREMEX_CCN_PRICES(ATTACK, power_rif, VALVE_rif, ROTATION, INSIDE, series) = price_from_Sorted_List(part_code)

            MELREMEX_CCN_MODELS(ATTACK, power_rif, VALVE_rif, ROTATION, INSIDE, series, lr) = CCN_model
            MELREMEX_CCN_MODELDESCR(0, ATTACK, power_rif, VALVE_rif, ROTATION, INSIDE, series, lr) = model_descr
            MELREMEX_CCN_PART_CODES(ATTACK, power_rif, VALVE_rif, ROTATION, INSIDE, series, lr) = part_code
            If QUOTE <> "" Then
                ' The dimension is kept per inside flag and power, and only a non-empty column L
                ' sets it.
                MELREMEX_CCN_DIMENSIONS(INSIDE, power_rif) = QUOTE
            End If
LOOP_NEXT:
        Next row

    End Sub

    ''' <summary>
    ''' Reads sheet WFx_hiwall. The table spans A..K, but the columns used end at I.
    ''' </summary>
    Private Sub READ_MELREMEX_CVP_MODELS()
        Dim sheetName As String = "WFx_hiwall"

        MELREMEX_START_COL = "A"
        MELREMEX_END_COL = "K"
        MELREMEX_Col_ITALIAN = ""
        Dim table()() = MELREMEX_CreateTable(sheetName)
        Dim COMMENT_LINE_str = "COMMENT LINE"
        Dim Col_Comments As Integer
        ' Column E marks comment rows and also holds the power number.
        Col_Comments = Col_Idx_Base1("E") - 1

        Dim Col_MODELS As Integer
        Col_MODELS = Col_Idx_Base1("B") - 1
        Dim Col_DESCR As Integer
        Col_DESCR = Col_Idx_Base1("C") - 1

        Dim Col_PART_CODE As Integer
        Col_PART_CODE = Col_Idx_Base1("A") - 1
        Dim Col_LISTINO As Integer
        Col_LISTINO = Col_Idx_Base1("D") - 1
        Dim Col_POWER As Integer
        Col_POWER = Col_Idx_Base1("E") - 1
        Dim Col_VALVE As Integer
        Col_VALVE = Col_Idx_Base1("F") - 1
        Dim Col_AIR_INLET As Integer
        Col_AIR_INLET = Col_Idx_Base1("G") - 1
        Dim Col_AR As Integer
        Col_AR = Col_Idx_Base1("H") - 1
        Dim Col_LR As Integer
        Col_LR = Col_Idx_Base1("I") - 1


        Dim model As String = ""
        Dim model_descr As String = ""
        Dim part_code As String = ""

        Dim power_rif As Integer
        Dim AIR_INLET As Integer
        Dim VALVE_rif As Integer

        Dim AR As Integer
        Dim lr As Integer
        Dim air_inlet_str As String
        Dim start_row As Integer = 0
        Dim last_row As Integer = MELREMEX_END_ROW - MELREMEX_START_ROW
        For row As Integer = start_row To last_row
            If Trim(table(row)(Col_Comments)) = COMMENT_LINE_str Then
                GoTo LOOP_NEXT
            End If
            model = Trim(table(row)(Col_MODELS))
            model_descr = Trim(table(row)(Col_DESCR))
            part_code = Trim(table(row)(Col_PART_CODE))
            power_rif = Val(Trim(table(row)(Col_POWER))) - 1
            VALVE_rif = Val(Trim(table(row)(Col_VALVE))) - 1
            air_inlet_str = Trim(table(row)(Col_AIR_INLET))
            ' The nested IIf gives "N" → 0, "IR" → 1, and any other text, blank included, → 2.
            AIR_INLET = IIf(air_inlet_str = "N", 0, IIf(air_inlet_str = "IR", 1, 2))
            AR = IIf(Trim(table(row)(Col_AR)) = "N", 0, 1)
            ' "S" maps to lr 0; any other text maps to 1. This flag is the first index of every
            ' CVP array.
            lr = IIf(Trim(table(row)(Col_LR)) = "S", 0, 1)
            ' Unlike most readers, CVP prices include the L/R index.
            MELREMEX_CVP_PRICES(lr, power_rif, VALVE_rif, AIR_INLET, AR) = price_from_Sorted_List(part_code)
            MELREMEX_CVP_MODELS(lr, power_rif, VALVE_rif, AIR_INLET, AR) = model
            MELREMEX_CVP_MODELDESCR(0, lr, power_rif, VALVE_rif, AIR_INLET, AR) = model_descr
            MELREMEX_CVP_PART_CODES(lr, power_rif, VALVE_rif, AIR_INLET, AR) = part_code

LOOP_NEXT:
        Next row

    End Sub
    ''' <summary>
    ''' Reads sheet FRAE. Columns J..M hold the four description texts.
    ''' </summary>
    Private Sub READ_MELREMEX_CFF_MODELS()
        Dim sheetName As String = "FRAE"

        MELREMEX_START_COL = "A"
        MELREMEX_END_COL = "M"
        MELREMEX_Col_ITALIAN = ""
        Dim table()() = MELREMEX_CreateTable(sheetName)
        Dim COMMENT_LINE_str = "COMMENT LINE"
        Dim Col_Comments As Integer
        ' Column E marks comment rows and also holds the L/R code.
        Col_Comments = Col_Idx_Base1("E") - 1


        Dim Col_PART_CODE As Integer
        Col_PART_CODE = Col_Idx_Base1("A") - 1
        Dim Col_MODELS As Integer
        Col_MODELS = Col_Idx_Base1("B") - 1
        Dim Col_LR As Integer
        Col_LR = Col_Idx_Base1("E") - 1
        Dim Col_PIPES As Integer
        Col_PIPES = Col_Idx_Base1("F") - 1
        Dim Col_AR As Integer
        Col_AR = Col_Idx_Base1("G") - 1
        Dim Col_VALVE As Integer
        Col_VALVE = Col_Idx_Base1("H") - 1
        Dim Col_POWER As Integer
        Col_POWER = Col_Idx_Base1("I") - 1
        Dim Col_DESCR As Integer
        Col_DESCR = Col_Idx_Base1("J") - 1


        Dim model As String = ""
        Dim model_descr As String = ""
        Dim part_code As String = ""

        Dim power_rif As Integer
        Dim PIPES As Integer
        Dim VALVE As Integer
        Dim pipes_str As String
        Dim AIR_INLET As Integer
        Dim VALVE_rif As Integer

        Dim AR As Integer
        Dim lr As Integer
        Dim item As String
        Dim start_row As Integer = 0
        Dim last_row As Integer = MELREMEX_END_ROW - MELREMEX_START_ROW
        For row As Integer = start_row To last_row
            If Trim(table(row)(Col_Comments)) = COMMENT_LINE_str Then
                GoTo LOOP_NEXT
            End If
            part_code = Trim(table(row)(Col_PART_CODE))
            model = Trim(table(row)(Col_MODELS))
            model_descr = Trim(table(row)(Col_DESCR))
            power_rif = Val(Trim(table(row)(Col_POWER))) - 1
            item = Trim(table(row)(Col_VALVE))
            ' Array.IndexOf gives the code's position in the list, so "CB-T" gives 2. An unknown
            ' or blank code gives -1, which is folded into 0 and so shares the "NC" slot.
            VALVE = Array.IndexOf({"NC", "CB-E", "CB-T"}, item)
            If VALVE < 0 Then VALVE = 0
            item = Trim(table(row)(Col_PIPES))
            ' Same mapping for pipes: "NV" → 0, "2V" → 1, "3V" → 2, and anything else → 0.
            PIPES = Array.IndexOf({"NV", "2V", "3V"}, item)
            If PIPES < 0 Then PIPES = 0

            ' "MV" maps to AR 0; any other text maps to 1.
            AR = IIf(Trim(table(row)(Col_AR)) = "MV", 0, 1)
            lr = IIf(Trim(table(row)(Col_LR)) = "L", 0, 1)

            ' CFF prices include the L/R index.
            MELREMEX_CFF_PRICES(AR, power_rif, PIPES, VALVE, lr) = price_from_Sorted_List(part_code)
            MELREMEX_CFF_MODELS(AR, power_rif, PIPES, VALVE, lr) = model
            MELREMEX_CFF_PART_CODES(AR, power_rif, PIPES, VALVE, lr) = part_code
            ' Slots 0..3 come from columns J..M, so slot 0 is column J itself. MELREMEX_END_COL
            ' "M" covers exactly these four.
            For I = 0 To 3
                If Lang_Name_Code = "EN" Then table_Col_DESCR = Col_DESCR
                If Lang_Name_Code = "IT" Then table_Col_DESCR = Col_DESCR + 1
                If Lang_Name_Code = "FR" Then table_Col_DESCR = Col_DESCR + 2
                If Lang_Name_Code = "GE" Then table_Col_DESCR = Col_DESCR + 3
                MELREMEX_CFF_MODELDESCR(I, AR, power_rif, PIPES, VALVE, lr) = Trim(table(row)(Col_DESCR + I))
            Next

LOOP_NEXT:
        Next row

    End Sub
    ''' <summary>
    ''' Builds SorteList_PRICES from sheet LISTINO MELREMEX 2021, columns B and C. Table column 0 is
    ''' the part code and column 1 is the price text.
    ''' </summary>
    Private Sub READ_MELREMEX_LISTINO_PREZZI()
        Dim sheetName As String = "LISTINO MELREMEX 2021"


        MELREMEX_START_COL = "B"
        MELREMEX_END_COL = "C"
        Dim table()() = MELREMEX_CreateTable(sheetName)


        Dim Col_Comments As Integer
        Dim Col_PART_CODE As Integer
        Dim Col_Price As Integer
        Dim i As Integer
        Dim duplicati As Integer = 0
        Try

            ' A row with no cells in B..C stays Nothing and throws here. Any exception ends the
            ' loop, so rows after it are not loaded.
            For i = 0 To table.GetUpperBound(0)
                Dim part_code As String = table(i)(0)
                ' The first price listed for a part code wins, and later duplicates are only
                ' counted. On a repeat call the list still holds its earlier entries, so every
                ' code counts as a duplicate and the old prices stay.
                If SorteList_PRICES.ContainsKey(part_code) = False Then
                    ' Kept as text; price_from_Sorted_List converts it with Val when it is read.
                    Dim price As String = table(i)(1)
                    SorteList_PRICES.Add(part_code, price)
                Else
                    duplicati += 1
                End If
            Next
        Catch ex As Exception
            ' The error is reported through DoMsgBox rather than rethrown, so READ_MELREMEX_PRICES
            ' goes on to the product readers.
            FANCOIL_SELECTION_ERROR_CODE = 51
            Dim MSSG_str As String = ex.ToString()
            DoMsgBox(MSSG_str, 30000)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the list price for a part code, or 0 when the code is absent. Val reads the leading
    ''' number with "." as the decimal separator: "1250.50" gives 1250.5, "1.250,50" gives 1.25, and
    ''' "" gives 0.
    ''' </summary>
    Private Function price_from_Sorted_List(ByVal part_code As String) As Single
        Dim listino As String = ""
        If SorteList_PRICES.ContainsKey(part_code) Then
            listino = SorteList_PRICES(part_code)
        End If
        Return Val(listino)

    End Function

End Module
