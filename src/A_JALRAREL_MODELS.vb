Module A_JALRAREL_MODELS
    ''' <summary>
    ''' Both fields hold whichever sheet JALRAREL_CreateTable read last and are overwritten on every
    ''' call.
    ''' </summary>
    Private theSheet As DocumentFormat.OpenXml.Spreadsheet.Sheet
    Private Worksheet_Part As DocumentFormat.OpenXml.Packaging.WorksheetPart
    ''' <summary>
    ''' Filled once when the document is first opened. Lookups by shared-string index land on the
    ''' same position.
    ''' </summary>
    Public JALRAREL_Shared_String_Array() As String

    Private Sub JALRAREL_READ_THE_WHOLE_SHARED_STRING_TABLE( _
   ByVal Spreadsheet_document As  _
   DocumentFormat.OpenXml.Packaging.SpreadsheetDocument)

        Dim workbookPart As DocumentFormat.OpenXml.Packaging.WorkbookPart = Spreadsheet_document.WorkbookPart
        Dim Shared_String_Table As DocumentFormat.OpenXml.Packaging.SharedStringTablePart = Spreadsheet_document.WorkbookPart.SharedStringTablePart

        ' The array gets Count+1 slots. Positions follow the order of the table's children, which
        ' is the index a shared-string cell stores.
        ReDim JALRAREL_Shared_String_Array(Shared_String_Table.SharedStringTable.Elements(Of DocumentFormat.OpenXml.Spreadsheet.SharedStringItem).Count)
        Dim Array_Pos As Integer = 0
        For Each item As DocumentFormat.OpenXml.OpenXmlElement In Shared_String_Table.SharedStringTable.ChildElements
            JALRAREL_Shared_String_Array(Array_Pos) = item.InnerText
            Array_Pos = Array_Pos + 1
        Next item

    End Sub


    ' -------------  JALRAREL READING SHEETS AND DEFINITIONS START  --------------------
    Public JALRAREL_CRC_PRICES(3, 8, 4) As Single ' ultima: codice temperatura
    ''' <summary>
    ''' Indexes: D-1, E-1, G-1.
    ''' </summary>
    Public JALRAREL_CRC_MODELS(3, 8, 4) As String ' ultima: codice temperatura
    Public JALRAREL_CRC_MODELDESCR(3, 8, 4) As String
    Public JALRAREL_CRC_PART_CODES(3, 8, 4) As String

    Public JALRAREL_CRC_ECM_PRICES(3, 8, 4) As Single ' ultima: codice temperatura
    Public JALRAREL_CRC_ECM_MODELS(3, 8, 4) As String ' ultima: codice temperatura
    Public JALRAREL_CRC_ECM_MODELDESCR(3, 8, 4) As String
    Public JALRAREL_CRC_ECM_PART_CODES(3, 8, 4) As String

    ''' <summary>
    ''' Indexes: E-1, F-1.
    ''' </summary>
    Public JALRAREL_CCN_ECM_PRICES(2, 4) As Single
    Public JALRAREL_CCN_ECM_MODELS(2, 4) As String
    Public JALRAREL_CCN_ECM_MODELDESCR(2, 4) As String
    Public JALRAREL_CCN_ECM_PART_CODES(2, 4) As String

    Public JALRAREL_CCN_PRICES(2, 4) As Single
    Public JALRAREL_CCN_MODELS(2, 4) As String
    Public JALRAREL_CCN_MODELDESCR(2, 4) As String
    Public JALRAREL_CCN_PART_CODES(2, 4) As String

    ''' <summary>
    ''' Indexes: G as 0..1, E-1, F-1.
    ''' </summary>
    Public JALRAREL_CRSL_PRICES(1, 6, 4) As Single  ' tensione / versione / codice prezzo (=dotazione accessori)
    Public JALRAREL_CRSL_MODELS(1, 6, 4) As String
    Public JALRAREL_CRSL_MODELDESCR(1, 6, 4) As String
    Public JALRAREL_CRSL_PART_CODES(1, 6, 4) As String
    ''' <summary>
    ''' Indexes: G as 0..1, E-1, F-1, with one more slot in the last dimension than CRSL.
    ''' </summary>
    Public JALRAREL_MT_PRICES(1, 6, 5) As Single  ' tensione / versione / codice prezzo (=dotazione accessori)
    Public JALRAREL_MT_MODELS(1, 6, 5) As String  ' tensione / versione / codice prezzo (=dotazione accessori)
    Public JALRAREL_MT_MODELDESCR(1, 6, 5) As String
    Public JALRAREL_MT_PART_CODES(1, 6, 5) As String
    ''' <summary>
    ''' Index order: first digit of D, E-1, F-1, H. The first digit is 0..6 and H is 0..1.
    ''' </summary>
    Public JALRAREL_SK_PRICES(6, 4, 4, 1) As Single ' attacco aspirazione / sezione / tensione
    Public JALRAREL_SK_MODELS(6, 4, 4, 1) As String ' attacco aspirazione / sezione / tensione
    Public JALRAREL_SK_MODELDESCR(6, 4, 4, 1) As String
    Public JALRAREL_SK_PART_CODES(6, 4, 4, 1) As String

    ''' <summary>
    ''' Indexes: first digit of D minus 1, E-1, F-1.
    ''' </summary>
    Public JALRAREL_SKJ_PRICES(1, 3, 3) As Single ' versione / sezione / tensione
    Public JALRAREL_SKJ_MODELS(1, 3, 3) As String ' versione / sezione / tensione
    Public JALRAREL_SKJ_MODELDESCR(1, 3, 3) As String
    Public JALRAREL_SKJ_PART_CODES(1, 3, 3) As String


    ''' <summary>
    ''' Indexes in order: H ("S"=0), D-1, E-1, F mapped to 0..2, G ("N"=0).
    ''' </summary>
    Public JALRAREL_CVP_PRICES(1, 3, 2, 2, 1) As Single ' NA / pompa / fasi / tensione / serie
    Public JALRAREL_CVP_MODELS(1, 3, 2, 2, 1) As String ' NA / pompa / fasi / tensione / serie
    ''' <summary>
    ''' This table has an extra leading dimension that the other CVP tables lack.
    ''' </summary>
    Public JALRAREL_CVP_MODELDESCR(4, 1, 3, 2, 2, 1) As String
    Public JALRAREL_CVP_PART_CODES(1, 3, 2, 2, 1) As String


    ' -------------  JALRAREL READING SHEETS AND DEFINITIONS END   --------------------


    Public Sub READ_JALRAREL_PRICES()

        Dim model_file_name As String = "SAB_QUARELIN.xlsx"

        ' The document is opened once and kept for later calls. The shared string table is loaded
        ' only on that first open, so every later call reuses both. The resource name is the root
        ' namespace plus the file name, and False opens the package read-only.
        If JALRAREL_XLSX_document Is Nothing Then
            Dim file_name As String = "PELNEDOR." & model_file_name
            'read de spreadsheet from resource
            JALRAREL_XLSX_document = DocumentFormat.OpenXml.Packaging.SpreadsheetDocument.Open(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(file_name), False)
            ' read the whole shared string table in memory
            JALRAREL_READ_THE_WHOLE_SHARED_STRING_TABLE(JALRAREL_XLSX_document)
        End If
        ' JALRAREL_CreateTable reads the sheets through this global.
        JALRAREL_Workbook_Part = JALRAREL_XLSX_document.WorkbookPart

        ' Each reader sets the START/END column globals before calling JALRAREL_CreateTable. It
        ' then loops over the JALRAREL_START_ROW/JALRAREL_END_ROW values that call just set, so a
        ' reader's loop must follow its own table read directly.
        READ_JALRAREL_CRC_MODELS()
        READ_JALRAREL_CRC_ECM_MODELS()
        READ_JALRAREL_CCN_MODELS()
        READ_JALRAREL_CCN_ECM_MODELS()
        ' SK and SKJ do not reset JALRAREL_Col_ITALIAN themselves. They depend on the readers
        ' called before them having left it empty; otherwise their table is widened to three
        ' columns past that column.
        READ_JALRAREL_SK_MODELS()
        READ_JALRAREL_SKJ_MODELS()
        READ_JALRAREL_CRSL_MODELS()
        READ_JALRAREL_MT_MODELS()
        READ_JALRAREL_CVP_MODELS()
    End Sub
    ''' <summary>
    ''' Returns one string array per data row. A cell with no content stays Nothing in its row.
    ''' </summary>
    Public Function JALRAREL_CreateTable(ByVal sheetName As String) As String()()
        ' This function reads an actual sheet in the workbook and returns an array of rows filled with the strings found in each cell
        ' reads the first data row (stored in cell B1)
        ' reads the last data row (stored in cell A1)
        ' reads the last occupied colum ( is constant )
        '============================= A set of globals is used:
        '    JALRAREL_Workbook_Part              -> The workbook containing the table
        '    JALRAREL_START_COL                  -> The start column on the table on the workbook
        '    JALRAREL_END_COL                    -> The end column on the table on the workbook

        '    JALRAREL_START_ROW                  -> global out  Value of the first data row below the table header, read from cell B1
        '    JALRAREL_END_ROW                    -> global out  Value of the last data row of the table, read from cell A1

        Dim I As Integer
        Dim J As Integer
        Dim K As Integer
        Dim L As Integer
        Dim COL_OFFSET As Integer = Col_Idx_Base1(JALRAREL_START_COL)
        ' ================    Find out the sheet ============0
        theSheet = (From Sheet In JALRAREL_Workbook_Part.Workbook.Descendants(Of DocumentFormat.OpenXml.Spreadsheet.Sheet)() Where Sheet.Name = sheetName).FirstOrDefault()
        '================    Find out the relationship id of the sheet  ======================
        Worksheet_Part = JALRAREL_Workbook_Part.GetPartById(theSheet.Id)
        Dim Sheet_Data As IEnumerable(Of DocumentFormat.OpenXml.Spreadsheet.Cell) = Worksheet_Part.Worksheet.Descendants(Of DocumentFormat.OpenXml.Spreadsheet.Cell)()
        Dim theCell As DocumentFormat.OpenXml.Spreadsheet.Cell

        ' A1 and B1 must both exist on every sheet. FirstOrDefault returns Nothing for a missing
        ' cell, and the next line dereferences it.
        theCell = Sheet_Data.Where(Function(cell) cell.CellReference = "A1").FirstOrDefault
        If theCell.CellValue Is Nothing Then
            ' With no CellValue child, as with an inline string, the cell's whole inner text is
            ' used.
            JALRAREL_END_ROW = CInt(theCell.InnerText)
        Else
            JALRAREL_END_ROW = CInt(theCell.CellValue.InnerText)
            If theCell.DataType IsNot Nothing Then
                If theCell.DataType.Value = DocumentFormat.OpenXml.Spreadsheet.CellValues.SharedString Then
                    JALRAREL_END_ROW = CInt(JALRAREL_Shared_String_Array(JALRAREL_END_ROW))
                End If
            End If
        End If
        ' A zero only raises a message box. Reading carries on with that value.
        If JALRAREL_END_ROW = 0 Then
            MsgBox("JALRAREL_END_ROW ")
        End If

        ' find the first occupied row after header 
        Sheet_Data = Worksheet_Part.Worksheet.Descendants(Of DocumentFormat.OpenXml.Spreadsheet.Cell)()
        theCell = Sheet_Data.Where(Function(cell) cell.CellReference = "B1").FirstOrDefault
        ' B1 is taken as raw text with no shared-string lookup, so it must hold a plain number.
        JALRAREL_START_ROW = CInt(theCell.InnerText)
        If JALRAREL_START_ROW = 0 Then
            MsgBox("JALRAREL_START_ROW")
        End If

        ' --------  Now calculate the number of rows and columns in the table ---------------
        Dim Last_COLUMN As Integer = Col_Idx_Base1(JALRAREL_END_COL)
        ' When an Italian column is set, the table reaches three columns past it instead of
        ' stopping at JALRAREL_END_COL.
        If Not JALRAREL_Col_ITALIAN = "" Then
            Last_COLUMN = Col_Idx_Base1(JALRAREL_Col_ITALIAN) + 3
        End If
        Dim Cell_Data As IEnumerable(Of DocumentFormat.OpenXml.Spreadsheet.Cell) = _
                         Worksheet_Part.Worksheet.Descendants(Of DocumentFormat.OpenXml.Spreadsheet.Cell)()
        ' Columns are zero-based from JALRAREL_START_COL, and each row gets No_of_Cols+1 slots.
        ' Example: A..H gives 8 - 1 = 7, so slots 0..7. Readers use Col_Idx_Base1(x) - 1, which
        ' matches only while START_COL is "A".
        Dim No_of_Cols As Integer = Last_COLUMN - COL_OFFSET
        Dim No_of_Rows As Integer = JALRAREL_END_ROW - JALRAREL_START_ROW
        ' ReDim on the function name sizes the return value itself. Result_Table points at that
        ' same array, so filling it fills the result. Example: START 3, END 10 gives rows 0..7.
        ReDim JALRAREL_CreateTable(No_of_Rows)
        Dim Result_Table()() As String = JALRAREL_CreateTable

        Dim numbers As Char() = "0123456789".ToCharArray()

        For Each theCell In Cell_Data
            Dim refcel As String = CStr(theCell.CellReference)

            ' Splits a reference such as "AB12" into the letters "AB" and the row 12 at the first
            ' digit.
            Dim index As Integer = refcel.IndexOfAny(numbers)

            Dim CurrentCol As Integer = Col_Idx_Base1(refcel.Substring(0, index)) '  A1 -> 1
            Dim CurrentRow As Integer = Int32.Parse(refcel.Substring(index))
            J = CurrentCol - COL_OFFSET
            K = CurrentRow - JALRAREL_START_ROW
            ' Both bounds are inclusive, so cells outside START_COL..last column or START..END
            ' rows are dropped.
            If J >= 0 And J <= No_of_Cols Then
                If K >= 0 And K <= No_of_Rows Then
                    If theCell.ChildElements.Count <> 0 Then
                        ' A row array is created only when some non-empty cell falls inside it. A
                        ' row in the range with no such cell stays Nothing, and the readers' row
                        ' loops then throw. Every row from START to END must hold at least one
                        ' filled cell.
                        If Result_Table(K) Is Nothing Then
                            ReDim Result_Table(K)(No_of_Cols)
                        End If
                        If theCell.DataType IsNot Nothing AndAlso theCell.DataType.Value = DocumentFormat.OpenXml.Spreadsheet.CellValues.SharedString Then
                            ' A shared-string cell stores an index into the table loaded on first
                            ' open.
                            Result_Table(K)(J) = JALRAREL_Shared_String_Array(Int32.Parse(theCell.InnerText))
                        ElseIf theCell.CellValue Is Nothing Then
                            Result_Table(K)(J) = theCell.InnerText
                        Else
                            Result_Table(K)(J) = theCell.CellValue.InnerText
                        End If
                        ' Only for this PROG_USER2 value is every cell's text passed through SUBST
                        ' after it is read.
                        If PROG_USER2 = "DRAVIRIA" Then
                            Result_Table(K)(J) = SUBST(Result_Table(K)(J))
                        End If
                    End If
                End If
            End If
        Next

    End Function


    Private Sub READ_JALRAREL_CRSL_MODELS()
        Dim JALRAREL_Sheet_Name As String = "YHPL(CRS)"
        JALRAREL_START_COL = "A"
        JALRAREL_END_COL = "G"
        JALRAREL_Col_ITALIAN = ""
        Dim XLSX_JALRAREL_table()() As String
        XLSX_JALRAREL_table = JALRAREL_CreateTable(JALRAREL_Sheet_Name)

        ' ================= code price model descr tension code accessory
        ' JALRAREL_CRC_PRICES(pos, tension, sub code,pos )
        Dim TEST_STR As String = "COMMENT LINE"
        Dim col7_pos As Integer = Col_Idx_Base1("D") - 1
        Dim col0_pos As Integer = Col_Idx_Base1("A") - 1
        Dim col1_pos As Integer = Col_Idx_Base1("B") - 1
        Dim col8_pos As Integer = Col_Idx_Base1("D") - 1
        Dim col2_pos As Integer = Col_Idx_Base1("C") - 1
        Dim col3_pos As Integer = Col_Idx_Base1("E") - 1
        Dim col4_pos As Integer = Col_Idx_Base1("F") - 1
        Dim col5_pos As Integer = Col_Idx_Base1("G") - 1
        Dim modelcode As String = ""
        Dim modelname As String = ""
        Dim modelDesc As String = ""
        Dim price_str As Single

        Dim row_pos As Integer
        Dim I1 As Integer
        Dim I2 As Integer
        Dim I4 As Integer


        For row_pos = 0 To JALRAREL_END_ROW - JALRAREL_START_ROW
            ' Column D is both the comment test and the description, so a row whose description is
            ' "COMMENT LINE" is skipped.
            If Not Trim(XLSX_JALRAREL_table(row_pos)(col7_pos)) = TEST_STR Then
                modelcode = Trim(XLSX_JALRAREL_table(row_pos)(col0_pos))
                modelname = Trim(XLSX_JALRAREL_table(row_pos)(col1_pos))
                modelDesc = Trim(XLSX_JALRAREL_table(row_pos)(col8_pos))
                price_str = Val(Trim(XLSX_JALRAREL_table(row_pos)(col2_pos)))
                ' G is not decremented, so it must be 0 or 1. E must be 1..7 and F 1..5. Example:
                ' E=3, F=2, G=1 lands in (1,2,1).
                I4 = Val(Trim(XLSX_JALRAREL_table(row_pos)(col5_pos)))
                ' An empty index cell gives Val 0, so the index becomes -1 and the store below
                ' throws. Index cells are 1-based and required.
                I1 = Val(Trim(XLSX_JALRAREL_table(row_pos)(col3_pos))) - 1
                I2 = Val(Trim(XLSX_JALRAREL_table(row_pos)(col4_pos))) - 1
                JALRAREL_CRSL_PRICES(I4, I1, I2) = price_str
                JALRAREL_CRSL_MODELS(I4, I1, I2) = modelname
                JALRAREL_CRSL_MODELDESCR(I4, I1, I2) = modelDesc
                JALRAREL_CRSL_PART_CODES(I4, I1, I2) = modelcode

            End If
        Next

    End Sub
    Private Sub READ_JALRAREL_CRC_MODELS()
        Dim JALRAREL_Sheet_Name As String = "YFCN(CRC)"
        JALRAREL_START_COL = "A"
        JALRAREL_END_COL = "H"
        JALRAREL_Col_ITALIAN = ""
        Dim XLSX_JALRAREL_table()() As String
        XLSX_JALRAREL_table = JALRAREL_CreateTable(JALRAREL_Sheet_Name)

        ' ================= code price model descr tension code accessory
        ' JALRAREL_CRC_PRICES(pos, tension, sub code,pos )
        Dim TEST_STR As String = "COMMENT LINE"
        Dim col7_pos As Integer = Col_Idx_Base1("G") - 1
        Dim col0_pos As Integer = Col_Idx_Base1("A") - 1
        Dim col1_pos As Integer = Col_Idx_Base1("B") - 1
        Dim col8_pos As Integer = Col_Idx_Base1("H") - 1
        Dim col2_pos As Integer = Col_Idx_Base1("C") - 1
        Dim col3_pos As Integer = Col_Idx_Base1("D") - 1
        Dim col4_pos As Integer = Col_Idx_Base1("E") - 1
        Dim col5_pos As Integer = Col_Idx_Base1("G") - 1
        Dim modelcode As String = ""
        Dim modelname As String = ""
        Dim modelDesc As String = ""
        Dim price_str As Single

        Dim row_pos As Integer
        Dim I1 As Integer
        Dim I2 As Integer
        Dim I4 As Integer

        For row_pos = 0 To JALRAREL_END_ROW - JALRAREL_START_ROW
            ' Column G is read both as the comment test and as the third index, so index rows hold
            ' a number there.
            If Not Trim(XLSX_JALRAREL_table(row_pos)(col7_pos)) = TEST_STR Then
                modelcode = Trim(XLSX_JALRAREL_table(row_pos)(col0_pos))
                modelname = Trim(XLSX_JALRAREL_table(row_pos)(col1_pos))
                modelDesc = Trim(XLSX_JALRAREL_table(row_pos)(col8_pos))
                price_str = Val(Trim(XLSX_JALRAREL_table(row_pos)(col2_pos)))
                ' D gives 1..4, E gives 1..9 and G gives 1..5. Column F is not read.
                I4 = Val(Trim(XLSX_JALRAREL_table(row_pos)(col3_pos))) - 1
                I1 = Val(Trim(XLSX_JALRAREL_table(row_pos)(col4_pos))) - 1
                I2 = Val(Trim(XLSX_JALRAREL_table(row_pos)(col5_pos))) - 1
                JALRAREL_CRC_PRICES(I4, I1, I2) = price_str
                JALRAREL_CRC_MODELS(I4, I1, I2) = modelname
                JALRAREL_CRC_MODELDESCR(I4, I1, I2) = modelDesc
                JALRAREL_CRC_PART_CODES(I4, I1, I2) = modelcode

            End If
        Next

    End Sub
    Private Sub READ_JALRAREL_CRC_ECM_MODELS()
        Dim JALRAREL_Sheet_Name As String = "YFCN-ECM(CRC)"
        JALRAREL_START_COL = "A"
        JALRAREL_END_COL = "H"
        JALRAREL_Col_ITALIAN = ""
        Dim XLSX_JALRAREL_table()() As String
        XLSX_JALRAREL_table = JALRAREL_CreateTable(JALRAREL_Sheet_Name)

        ' ================= code price model descr tension code accessory
        ' JALRAREL_CRC_ECM_PRICES(pos, tension, sub code,pos )
        Dim TEST_STR As String = "COMMENT LINE"
        Dim col7_pos As Integer = Col_Idx_Base1("G") - 1
        Dim col0_pos As Integer = Col_Idx_Base1("A") - 1
        Dim col1_pos As Integer = Col_Idx_Base1("B") - 1
        Dim col8_pos As Integer = Col_Idx_Base1("H") - 1
        Dim col2_pos As Integer = Col_Idx_Base1("C") - 1
        Dim col3_pos As Integer = Col_Idx_Base1("D") - 1
        Dim col4_pos As Integer = Col_Idx_Base1("E") - 1
        Dim col5_pos As Integer = Col_Idx_Base1("G") - 1
        Dim modelcode As String = ""
        Dim modelname As String = ""
        Dim modelDesc As String = ""
        Dim price_str As Single

        Dim row_pos As Integer
        Dim I1 As Integer
        Dim I2 As Integer
        Dim I4 As Integer
        ' Every model slot starts as "-", so combinations with no sheet row show "-". Prices stay
        ' 0 and the other tables stay Nothing.
        For I1 = 0 To 3
            For I2 = 0 To 8
                For I4 = 0 To 4
                    JALRAREL_CRC_ECM_MODELS(I1, I2, I4) = "-"
                Next
            Next
        Next

        ' The loop variables are reused here, and the sheet values overwrite the "-" fill.
        For row_pos = 0 To JALRAREL_END_ROW - JALRAREL_START_ROW
            If Not Trim(XLSX_JALRAREL_table(row_pos)(col7_pos)) = TEST_STR Then
                modelcode = Trim(XLSX_JALRAREL_table(row_pos)(col0_pos))
                modelname = Trim(XLSX_JALRAREL_table(row_pos)(col1_pos))
                modelDesc = Trim(XLSX_JALRAREL_table(row_pos)(col8_pos))
                price_str = Val(Trim(XLSX_JALRAREL_table(row_pos)(col2_pos)))
                I4 = Val(Trim(XLSX_JALRAREL_table(row_pos)(col3_pos))) - 1
                I1 = Val(Trim(XLSX_JALRAREL_table(row_pos)(col4_pos))) - 1
                I2 = Val(Trim(XLSX_JALRAREL_table(row_pos)(col5_pos))) - 1
                JALRAREL_CRC_ECM_PRICES(I4, I1, I2) = price_str
                JALRAREL_CRC_ECM_MODELS(I4, I1, I2) = modelname
                JALRAREL_CRC_ECM_MODELDESCR(I4, I1, I2) = modelDesc
                JALRAREL_CRC_ECM_PART_CODES(I4, I1, I2) = modelcode

            End If
        Next

    End Sub
    Private Sub READ_JALRAREL_MT_MODELS()
        Dim JALRAREL_Sheet_Name As String = "RFHP-O(MTL)"
        JALRAREL_START_COL = "A"
        JALRAREL_END_COL = "G"
        JALRAREL_Col_ITALIAN = ""
        Dim XLSX_JALRAREL_table()() As String ' code, model name , price 3 titles' x tension x 4 options
        XLSX_JALRAREL_table = JALRAREL_CreateTable(JALRAREL_Sheet_Name)

        ' ================= code price model descr tension code accessory
        ' JALRAREL_MT_PRICES(pos, tension, code )
        Dim TEST_STR As String = "COMMENT LINE" ' TEST COLUMN CONTAINS THIS STR
        Dim col7_pos As Integer = Col_Idx_Base1("D") - 1 ' comment column, zero based
        Dim col0_pos As Integer = Col_Idx_Base1("A") - 1 ' model (code) column, zero based
        Dim col1_pos As Integer = Col_Idx_Base1("B") - 1 ' model NAME column, zero based
        Dim col8_pos As Integer = Col_Idx_Base1("D") - 1 ' model DESCRIPTION column, zero based
        Dim col2_pos As Integer = Col_Idx_Base1("C") - 1 ' price, zero based
        Dim col3_pos As Integer = Col_Idx_Base1("E") - 1 ' position, zero based
        Dim col4_pos As Integer = Col_Idx_Base1("F") - 1 ' code, zero based
        Dim col5_pos As Integer = Col_Idx_Base1("G") - 1 ' sub code, zero based
        Dim modelcode As String = ""
        Dim modelname As String = ""
        Dim modelDesc As String = ""
        Dim price_str As Single

        Dim row_pos As Integer
        Dim I1 As Integer
        Dim I2 As Integer
        Dim I4 As Integer

        For row_pos = 0 To JALRAREL_END_ROW - JALRAREL_START_ROW
            If Not Trim(XLSX_JALRAREL_table(row_pos)(col7_pos)) = TEST_STR Then
                modelcode = Trim(XLSX_JALRAREL_table(row_pos)(col0_pos))
                modelname = Trim(XLSX_JALRAREL_table(row_pos)(col1_pos))
                modelDesc = Trim(XLSX_JALRAREL_table(row_pos)(col8_pos))
                price_str = Val(Trim(XLSX_JALRAREL_table(row_pos)(col2_pos)))
                ' G is not decremented, so it is 0 or 1. E gives 1..7 and F gives 1..6 after the
                ' -1.
                I4 = Val(Trim(XLSX_JALRAREL_table(row_pos)(col5_pos)))
                I1 = Val(Trim(XLSX_JALRAREL_table(row_pos)(col3_pos))) - 1
                I2 = Val(Trim(XLSX_JALRAREL_table(row_pos)(col4_pos))) - 1
                JALRAREL_MT_PRICES(I4, I1, I2) = price_str
                JALRAREL_MT_MODELS(I4, I1, I2) = modelname
                JALRAREL_MT_MODELDESCR(I4, I1, I2) = modelDesc
                JALRAREL_MT_PART_CODES(I4, I1, I2) = modelcode
            End If
        Next
    End Sub

    Private Sub READ_JALRAREL_SK_MODELS()
        Dim JALRAREL_Sheet_Name As String = "YHK(SK)"
        JALRAREL_START_COL = "A"
        JALRAREL_END_COL = "H"
        Dim XLSX_JALRAREL_table()() As String ' code, model name , price 3 titles' x tension x 4 options
        XLSX_JALRAREL_table = JALRAREL_CreateTable(JALRAREL_Sheet_Name)

        ' ================= code price model descr tension code accessory
        ' JALRAREL_SK_PRICES(pos, tension, code )
        Dim TEST_STR As String = "COMMENT LINE" ' TEST COLUMN CONTAINS THIS STR
        Dim col7_pos As Integer = Col_Idx_Base1("G") - 1 ' comment column, zero based
        Dim col0_pos As Integer = Col_Idx_Base1("A") - 1 ' model (code) column, zero based
        Dim col1_pos As Integer = Col_Idx_Base1("B") - 1 ' model (code) column, zero based
        Dim col2_pos As Integer = Col_Idx_Base1("C") - 1 ' price, zero based
        Dim col3_pos As Integer = Col_Idx_Base1("D") - 1 ' position, zero based
        Dim col4_pos As Integer = Col_Idx_Base1("E") - 1 ' code, zero based
        Dim col5_pos As Integer = Col_Idx_Base1("F") - 1 ' sub code, zero based
        Dim col6_pos As Integer = Col_Idx_Base1("G") - 1 ' model descr code, zero based
        Dim col8_pos As Integer = Col_Idx_Base1("H") - 1 ' option Code 
        Dim modelcode As String = ""
        Dim modelname As String = ""
        Dim modeldesc As String = ""
        Dim price_str As Single

        Dim row_pos As Integer
        Dim I1 As Integer
        Dim I2 As Integer
        Dim I4 As Integer
        Dim I8 As Integer

        For row_pos = 0 To JALRAREL_END_ROW - JALRAREL_START_ROW
            ' G is both the comment test and the description source.
            If Not Trim(XLSX_JALRAREL_table(row_pos)(col7_pos)) = TEST_STR Then
                modelcode = Trim(XLSX_JALRAREL_table(row_pos)(col0_pos))
                modelname = Trim(XLSX_JALRAREL_table(row_pos)(col1_pos))
                modeldesc = Trim(XLSX_JALRAREL_table(row_pos)(col6_pos))
                price_str = Val(Trim(XLSX_JALRAREL_table(row_pos)(col2_pos)))
                ' Only the first character of D is used, and it is not decremented, so it must be
                ' a digit 0..6. Example: "3X" gives 3.
                I4 = Val(Left(Trim(XLSX_JALRAREL_table(row_pos)(col3_pos)), 1))
                I1 = Val(Trim(XLSX_JALRAREL_table(row_pos)(col4_pos))) - 1
                I2 = Val(Trim(XLSX_JALRAREL_table(row_pos)(col5_pos))) - 1
                ' H is not decremented, so it is 0 or 1. E and F give 1..5.
                I8 = Val(Trim(XLSX_JALRAREL_table(row_pos)(col8_pos)))
                JALRAREL_SK_PRICES(I4, I1, I2, I8) = price_str
                JALRAREL_SK_MODELS(I4, I1, I2, I8) = modelname
                JALRAREL_SK_PART_CODES(I4, I1, I2, I8) = modelcode
                JALRAREL_SK_MODELDESCR(I4, I1, I2, I8) = modeldesc
            End If

        Next

    End Sub

    Private Sub READ_JALRAREL_SKJ_MODELS()
        Dim JALRAREL_Sheet_Name As String = "YHK-ECM(SKJ)"
        JALRAREL_START_COL = "A"
        JALRAREL_END_COL = "G"
        Dim XLSX_JALRAREL_table()() As String ' code, model name , price 3 titles' x tension x 4 options
        XLSX_JALRAREL_table = JALRAREL_CreateTable(JALRAREL_Sheet_Name)

        ' ================= code price model descr tension code accessory
        ' JALRAREL_SKJ_PRICES(pos, tension, code )
        Dim TEST_STR As String = "COMMENT LINE" ' TEST COLUMN CONTAINS THIS STR
        Dim col7_pos As Integer = Col_Idx_Base1("G") - 1 ' comment column, zero based
        Dim col0_pos As Integer = Col_Idx_Base1("A") - 1 ' model (code) column, zero based
        Dim col1_pos As Integer = Col_Idx_Base1("B") - 1 ' model (code) column, zero based
        Dim col2_pos As Integer = Col_Idx_Base1("C") - 1 ' price, zero based
        Dim col3_pos As Integer = Col_Idx_Base1("D") - 1 ' position, zero based
        Dim col4_pos As Integer = Col_Idx_Base1("E") - 1 ' code, zero based
        Dim col5_pos As Integer = Col_Idx_Base1("F") - 1 ' sub code, zero based
        Dim col6_pos As Integer = Col_Idx_Base1("G") - 1 ' model DESCRIPTION
        Dim modelcode As String = ""
        Dim modelname As String = ""
        Dim price_str As Single

        Dim row_pos As Integer
        Dim I1 As Integer
        Dim I2 As Integer
        Dim I4 As Integer
        Dim modeldesc As String = ""
        For row_pos = 0 To JALRAREL_END_ROW - JALRAREL_START_ROW
            If Not Trim(XLSX_JALRAREL_table(row_pos)(col7_pos)) = TEST_STR Then
                ' Column A ends up in SKJ_PART_CODES and column G in SKJ_MODELDESCR, as in the
                ' other readers, although the locals carry the opposite names.
                modeldesc = Trim(XLSX_JALRAREL_table(row_pos)(col0_pos))
                modelname = Trim(XLSX_JALRAREL_table(row_pos)(col1_pos))
                modelcode = Trim(XLSX_JALRAREL_table(row_pos)(col6_pos))
                price_str = Val(Trim(XLSX_JALRAREL_table(row_pos)(col2_pos)))
                ' The first character of D minus 1 must give 0..1, so D starts with 1 or 2. E
                ' gives 1..4 and F gives 1..4.
                I4 = Val(Left(Trim(XLSX_JALRAREL_table(row_pos)(col3_pos)), 1)) - 1
                I1 = Val(Trim(XLSX_JALRAREL_table(row_pos)(col4_pos))) - 1
                I2 = Val(Trim(XLSX_JALRAREL_table(row_pos)(col5_pos))) - 1
                JALRAREL_SKJ_PRICES(I4, I1, I2) = price_str
                JALRAREL_SKJ_MODELS(I4, I1, I2) = modelname
                JALRAREL_SKJ_PART_CODES(I4, I1, I2) = modeldesc
                JALRAREL_SKJ_MODELDESCR(I4, I1, I2) = modelcode
            End If

        Next
 
    End Sub

    Private Sub READ_JALRAREL_CCN_MODELS()
        Dim JALRAREL_Sheet_Name As String = "YFCC(CCN)"
        JALRAREL_START_COL = "A"
        JALRAREL_END_COL = "G"
        JALRAREL_Col_ITALIAN = ""
        Dim XLSX_JALRAREL_table()() As String
        XLSX_JALRAREL_table = JALRAREL_CreateTable(JALRAREL_Sheet_Name)
        Dim TEST_STR As String = "COMMENT LINE" ' TEST COLUMN CONTAINS THIS STR
        Dim col0_pos As Integer = Col_Idx_Base1("A") - 1
        Dim col1_pos As Integer = Col_Idx_Base1("B") - 1
        Dim col2_pos As Integer = Col_Idx_Base1("C") - 1 ' price, zero based
        Dim col3_pos As Integer = Col_Idx_Base1("E") - 1 ' position, zero based
        Dim col4_pos As Integer = Col_Idx_Base1("F") - 1 ' sub code, zero based
        Dim col5_pos As Integer = Col_Idx_Base1("G") - 1 ' model DESCRIPTION
        Dim col6_pos As Integer = Col_Idx_Base1("G") - 1 ' comment column, zero based
        Dim modelcode As String = ""
        Dim modelname As String = ""
        Dim price_str As Single

        Dim row_pos As Integer
        Dim I2 As Integer
        Dim I3 As Integer

        Dim modeldesc As String = ""
        For row_pos = 0 To JALRAREL_END_ROW - JALRAREL_START_ROW
            ' G is the comment test and also the description, so a row described as "COMMENT LINE"
            ' is skipped.
            If Not Trim(XLSX_JALRAREL_table(row_pos)(col6_pos)) = TEST_STR Then
                modelcode = Trim(XLSX_JALRAREL_table(row_pos)(col0_pos))
                modelname = Trim(XLSX_JALRAREL_table(row_pos)(col1_pos))
                modeldesc = Trim(XLSX_JALRAREL_table(row_pos)(col5_pos))
                price_str = Val(Trim(XLSX_JALRAREL_table(row_pos)(col2_pos)))
                ' E gives 1..3 and F gives 1..5. Column D is not read.
                I2 = Val(Trim(XLSX_JALRAREL_table(row_pos)(col3_pos))) - 1
                I3 = Val(Trim(XLSX_JALRAREL_table(row_pos)(col4_pos))) - 1
                JALRAREL_CCN_PRICES(I2, I3) = price_str
                JALRAREL_CCN_MODELS(I2, I3) = modelname
                JALRAREL_CCN_MODELDESCR(I2, I3) = modeldesc
                JALRAREL_CCN_PART_CODES(I2, I3) = modelcode
            End If

        Next
     End Sub

    Private Sub READ_JALRAREL_CCN_ECM_MODELS()
        Dim JALRAREL_Sheet_Name As String = "YFCC-ECM(CCN)"
        JALRAREL_START_COL = "A"
        JALRAREL_END_COL = "G"
        JALRAREL_Col_ITALIAN = ""
        Dim XLSX_JALRAREL_table()() As String
        XLSX_JALRAREL_table = JALRAREL_CreateTable(JALRAREL_Sheet_Name)
        Dim TEST_STR As String = "COMMENT LINE" ' TEST COLUMN CONTAINS THIS STR
        Dim col0_pos As Integer = Col_Idx_Base1("A") - 1
        Dim col1_pos As Integer = Col_Idx_Base1("B") - 1
        Dim col2_pos As Integer = Col_Idx_Base1("C") - 1 ' price, zero based
        Dim col3_pos As Integer = Col_Idx_Base1("E") - 1 ' position, zero based
        Dim col4_pos As Integer = Col_Idx_Base1("F") - 1 ' sub code, zero based
        Dim col5_pos As Integer = Col_Idx_Base1("G") - 1 ' model DESCRIPTION
        Dim col6_pos As Integer = Col_Idx_Base1("G") - 1 ' comment column, zero based
        Dim modelcode As String = ""
        Dim modelname As String = ""
        Dim price_str As Single
        Dim modeldesc As String = ""
        Dim row_pos As Integer
        Dim I2 As Integer
        Dim I3 As Integer

        For row_pos = 0 To JALRAREL_END_ROW - JALRAREL_START_ROW
            If Not Trim(XLSX_JALRAREL_table(row_pos)(col6_pos)) = TEST_STR Then
                modelcode = Trim(XLSX_JALRAREL_table(row_pos)(col0_pos))
                modelname = Trim(XLSX_JALRAREL_table(row_pos)(col1_pos))
                modeldesc = Trim(XLSX_JALRAREL_table(row_pos)(col5_pos))
                price_str = Val(Trim(XLSX_JALRAREL_table(row_pos)(col2_pos)))
                ' E gives 1..3 and F gives 1..5. Column D is not read.
                I2 = Val(Trim(XLSX_JALRAREL_table(row_pos)(col3_pos))) - 1
                I3 = Val(Trim(XLSX_JALRAREL_table(row_pos)(col4_pos))) - 1
                JALRAREL_CCN_ECM_PRICES(I2, I3) = price_str
                JALRAREL_CCN_ECM_MODELS(I2, I3) = modelname
                JALRAREL_CCN_ECM_MODELDESCR(I2, I3) = modeldesc
                JALRAREL_CCN_ECM_PART_CODES(I2, I3) = modelcode
            End If

        Next

    End Sub

    Private Sub READ_JALRAREL_CVP_MODELS()
        Dim JALRAREL_Sheet_Name As String = "YHVP(CVP)"
        JALRAREL_START_COL = "A"
        JALRAREL_END_COL = "I"
        JALRAREL_Col_ITALIAN = ""
        Dim XLSX_JALRAREL_table()() As String
        XLSX_JALRAREL_table = JALRAREL_CreateTable(JALRAREL_Sheet_Name)
        Dim TEST_STR As String = "COMMENT LINE" ' TEST COLUMN CONTAINS THIS STR
        Dim col8_pos As Integer = Col_Idx_Base1("I") - 1
        Dim col1_pos As Integer = Col_Idx_Base1("B") - 1
        Dim col0_pos As Integer = Col_Idx_Base1("A") - 1
        Dim col7_pos As Integer = Col_Idx_Base1("I") - 1
        Dim col2_pos As Integer = Col_Idx_Base1("C") - 1 ' price, zero based
        Dim col3_pos As Integer = Col_Idx_Base1("D") - 1 ' position, zero based
        Dim col4_pos As Integer = Col_Idx_Base1("E") - 1 ' sub code, zero based
        Dim col5_pos As Integer = Col_Idx_Base1("F") - 1
        Dim col6_pos As Integer = Col_Idx_Base1("G") - 1
        Dim col9_pos As Integer = Col_Idx_Base1("H") - 1
        Dim modelcode As String = ""
        Dim modelname As String = ""
        Dim modelDesc As String = ""
        Dim price_str As Single
        Dim I3 As Integer
        Dim I2 As Integer
        Dim I1 As Integer
        Dim I4 As Integer
        Dim I5 As Integer
        For row_pos = 0 To JALRAREL_END_ROW - JALRAREL_START_ROW
            If Not Trim(XLSX_JALRAREL_table(row_pos)(col8_pos)) = TEST_STR Then
                ' Here B goes to PART_CODES and A to MODELS, the reverse of the other sheets.
                modelcode = Trim(XLSX_JALRAREL_table(row_pos)(col1_pos))
                modelname = Trim(XLSX_JALRAREL_table(row_pos)(col0_pos))
                modelDesc = Trim(XLSX_JALRAREL_table(row_pos)(col7_pos))
                price_str = Val(Trim(XLSX_JALRAREL_table(row_pos)(col2_pos)))

                ' D gives 1..2 and E gives 1..4 after the -1.
                I3 = Val(Trim(XLSX_JALRAREL_table(row_pos)(col3_pos))) - 1
                I2 = Val(Trim(XLSX_JALRAREL_table(row_pos)(col4_pos))) - 1
                Dim Str_4 As String = Trim(XLSX_JALRAREL_table(row_pos)(col5_pos))
                ' "N" maps to 0 and "IR" to 1. Any other text, including an empty cell, maps to 2.
                I1 = IIf(Str_4 = "N", 0, IIf(Str_4 = "IR", 1, 2))
                ' Only "N" gives 0, and anything else gives 1. The same holds for "S" in H on the
                ' next line.
                I4 = IIf(Trim(XLSX_JALRAREL_table(row_pos)(col6_pos)) = "N", 0, 1)
                I5 = IIf(Trim(XLSX_JALRAREL_table(row_pos)(col9_pos)) = "S", 0, 1)
                ' The index order is H, D, E, F, G.
                JALRAREL_CVP_PRICES(I5, I3, I2, I1, I4) = price_str
                JALRAREL_CVP_MODELS(I5, I3, I2, I1, I4) = modelname
                ' Only slot 0 of the leading dimension is filled by this reader.
                JALRAREL_CVP_MODELDESCR(0, I5, I3, I2, I1, I4) = modelDesc
                JALRAREL_CVP_PART_CODES(I5, I3, I2, I1, I4) = modelcode
            End If

        Next

    End Sub
End Module
