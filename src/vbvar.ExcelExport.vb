' Builds a price offer as an Excel worksheet through COM automation. XLS_EXPORT starts or reuses
' Excel, places a per-user logo and fixes the column layout. It then prints a header and one block
' per position, and adds totals, an optional summary table and the user's address. Module-level
' state links the steps: XlsRow is the shared current row, the Xls*Col fields hold column
' positions (0 for a column the layout lacks), and F carries the text XLS_PrintLine0 writes. The
' logo step sets the first row, so it must run before anything is written, and the column step
' must run before any column is used.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Drawing.Imaging
Imports System.Drawing
Imports System.Math
Imports SpreadsheetLight
Imports DocumentFormat.OpenXml.Spreadsheet
Imports DocumentFormat.OpenXml.Drawing.Charts
Imports DocumentFormat.OpenXml.Drawing

Partial Module vbvar


    'xls oggetti

    Private Sub XlsOneTotalVal(col As Integer)

        ' From here on an error in any step is skipped and the next step still runs, so a failure
        ' leaves the cell partly formatted instead of stopping the export.
        On Error Resume Next

        Dim all As Object
        Dim strcol As String

        strcol = XLS_ColumnName(col)
        all = objSheet.Cells(XlsRow, col)

        Xls_Apply_NUMBER_FORMAT(all, Number_Format.NumberFormat)

        ' XCEL_LocalSum gives the SUM function name in the Excel language picked by XCEL_LANG_NUM,
        ' which is why FormulaLocal is set. For example, column 14 with rows 10 to 25 and an
        ' English name of SUM gives =SUM(N10:N25).
        all.FormulaLocal = "=" & XCEL_LocalSum(XCEL_LANG_NUM) & "(" & strcol & XlsSumFrom & ":" & strcol & XlsSumTo & ")"
        all.VerticalAlignment = 2
        all.Font.Bold = True

    End Sub

    Private Sub XlsTotalLine()
        ' F is the label text that the next XLS_PrintLine0 call writes.
        F = "Total amount"
        If IsUser("MELREMEX") Then F = "Order total amount"

        XLS_PrintLine0(-1, 1, 1)
        objSheet.Cells(XlsRow, XlsDescrCol).Font.Bold = True

        ' Totals go only in the quantity-times-price and net columns. GARRINIX has both set to 0,
        ' which is why XLS_EXPORT skips this line for that user.
        XlsOneTotalVal(XlsQxPrCol)
        XlsOneTotalVal(XlsNettoCol)

    End Sub
    Private Sub XlsAddressLines()
        Dim j As Short

        ' The whole address block is written only when the PrintUserData setting is on.
        If My_Settings.PrintUserData Then
            ' Leaves two rows between the last written row and the address block.
            XlsRow = XlsRow + 2
            j = 97
            FrameParm(j)
            F = FramLin()
            XLS_PrintLine0(XlsAddressCol, 1, 1)
            ' F is emptied so this call prints a line with no text between the heading line and
            ' the user data.
            F = ""
            XLS_PrintLine0(XlsAddressCol, 1, 1)
            F = My_Settings.Nome
            XLS_PrintLine0(XlsAddressCol, 1, 1)
            F = My_Settings.Cognome
            XLS_PrintLine0(XlsAddressCol, 1, 1)
            F = My_Settings.Societa
            XLS_PrintLine0(XlsAddressCol, 1, 1)
            F = My_Settings.Indirizzo
            XLS_PrintLine0(XlsAddressCol, 1, 1)
            ' Empty postcode, city or province fields still leave their separators, so all three
            ' empty gives " ()".
            F = My_Settings.CAP & " " & My_Settings.Citta & " (" & My_Settings.Provincia & ")"
            XLS_PrintLine0(XlsAddressCol, 1, 1)
            F = My_Settings.Stato
            XLS_PrintLine0(XlsAddressCol, 1, 1)
            F = "Tel. " & My_Settings.Telefono & " - Fax " & My_Settings.Fax
            XLS_PrintLine0(XlsAddressCol, 1, 1)
            F = "e-mail: " & My_Settings.Email
            XLS_PrintLine0(XlsAddressCol, 1, 1)

        End If
    End Sub
    ''' <summary>
    ''' Turns a 1-based column number into Excel letters. This is base 26 with no zero digit, so A
    ''' to Z cover 1 to 26 and AA follows Z.
    ''' </summary>
    Private Function XLS_ColumnName(col As Long) As String
        Dim Result As String = ""

        Dim c As Integer = col - 1        ' adjust so it's like 'array' where 0 = first column
        Do While c >= 0   ' until we run out of characters
            ' Mod binds tighter than +, so this adds the letter for the lowest remaining digit.
            ' Digits come out right to left, hence the prefixing.
            Result = Chr(65 + c Mod 26) & Result
            ' The -1 after the division removes the zero digit. Column 28 gives c 27, letter B,
            ' then c = 27 \ 26 - 1 = 0, letter A, so "AB". Column 26 gives Z and then c = -1,
            ' which ends the loop. A column of 0 or less returns an empty string.
            c = c \ 26 - 1
        Loop

        XLS_ColumnName = Result
    End Function
    Public Sub XLS_EXPORT()
        ' The format must be set before XLS_Define_Columns, which keeps the wide, multi-column
        ' description layout only when the format is not xlsx.
        Excel_Format = Excel_Formats.xls
        XLS_Verify_Version(objExcel)
        ' A non-empty message from the version check stops the export before Excel is started.
        If Not ExcelUnavailableMsg = "" Then
            MsgBox(ExcelUnavailableMsg, MsgBoxStyle.Critical)
            Exit Sub
        End If
        XLS_StartExcel()
        XLS_Define_Logo()
        XLS_InsertLogo()

        XLS_Define_Columns()
        ' ActualPos is overwritten by the position loop, so it is saved here and restored at the
        ' end.
        SaveActualPos = ActualPos

        If IsUser("GARRINIX") Then
            objSheet.Columns(XlsDescrCol).ColumnWidth = objSheet.Columns(XlsDescrCol).ColumnWidth * 12
        End If

        objSheet.Columns(XlsSiglaCol).ColumnWidth = objSheet.Columns(XlsSiglaCol).ColumnWidth * 1.6

        XLS_Titolo()
        XLS_PrintHeaderPrez()

        ' The running totals are cleared so a second export does not add onto the first one's
        ' figures.
        Tot_accessory_price = 0
        Tot_accessory_Quant = 0
        ' Indexes 0 to 25 are cleared, while XlsSummaryTable lists only 1 to 25.
        For i As Int16 = 0 To 25
            Tot_fancoil_price(i) = 0
            Tot_fancoil_Quant(i) = 0
        Next i
        ' The sum range starts on the row after the header. XlsSumTo takes the last row written by
        ' the loop, and XlsOneTotalVal uses both.
        XlsSumFrom = XlsRow + 1
        'INTERO IMPIANTO!
        For i As Int16 = 1 To InOff.NumOfPositions
            ActualPos = i
            XLS_SetDataOfOnePos()
            XLS_PrtPrez()
        Next i
        XlsSumTo = XlsRow
        ' GARRINIX's layout sets the total columns to 0, so no total line, summary or address block
        ' is written for it.
        If Not IsUser("GARRINIX") Then
            XlsTotalLine()
            If IsUser("MELREMEX") Then
                XlsSummaryTable()
            End If
            XlsAddressLines()
        End If
        ' Visibility, alerts and screen updating were turned off in XLS_StartExcel; they are
        ' restored so the user gets a working Excel window with the workbook open.
        objExcel.Visible = True
        objExcel.DisplayAlerts = True
        objExcel.ScreenUpdating = True
        ' Only this module's references are dropped; the workbook stays open in Excel for the
        ' user.
        objSheet = Nothing
        objWorkbook = Nothing
        objExcel = Nothing
        ' Pairs with MessageFilter.Register in XLS_StartExcel.
        MessageFilter.Revoke()
        ActualPos = SaveActualPos
    End Sub

    Private Sub XLS_StartExcel()
        ' An Excel instance left from an earlier export is reused rather than started again.
        If IsNothing(objExcel) Then
            objExcel = CreateObject("Excel.Application")
        End If
        On Error Resume Next
        objExcel.Visible = False
        ' Error 462 means the COM server behind objExcel no longer exists, for example when the
        ' user closed Excel after a previous export, so a new instance is created. Unless this
        ' branch runs, Resume Next stays in force for the rest of the procedure.
        If Err.Number = 462 Then
            Err.Clear()
            On Error GoTo 0
            objExcel = CreateObject("Excel.Application")
            objExcel.Visible = False
        End If
        MessageFilter.Register()

        ' Alerts and screen updating stay off while the sheet is filled and are switched back on
        ' at the end of XLS_EXPORT.
        objExcel.DisplayAlerts = False
        objExcel.ScreenUpdating = False

        ' The index of 2 asks for the UI language. Each case below maps its language ID to an
        ' XCEL_LANGS index less 1 (0 English, 1 Dutch, 2 German, 3 French, 4 Spanish, 5 Finnish, 6
        ' Italian, 7 Swedish, 8 Portuguese). That order must match XCEL_LANGS and XCEL_LocalSum.
        Dim AppLang As Integer = objExcel.LanguageSettings.LanguageID(2) 'MsoAppLanguageID.msoLanguageIDUI

        ' XCEL_LANG_NUM is 1-based, while the case indexes below start at 0.
        Dim XLS_LANG_CURRENT_INDEX As Integer = XCEL_LANG_NUM - 1

        ' 1 means Excel's language matches the configured one, 0 means it differs, and 2 means the
        ' language is not supported. The export continues in every case; only the message differs.
        Dim XLS_Lang_Result As Integer = 1

        Dim XLS_LANG_REQUIRED_INDEX As Integer

        ' For example, Excel in Austrian German (3079) with Italian configured (index 6) gives
        ' result 0 and required index 2. The message then shows XCEL_LANGS(7) as actual and
        ' XCEL_LANGS(3) as correct.
        Select Case AppLang
            Case 1033   'English
                If XLS_LANG_CURRENT_INDEX <> 0 Then
                    XLS_Lang_Result = 0
                    XLS_LANG_REQUIRED_INDEX = 0
                End If
            Case 2057   'English (U.K.)
                If XLS_LANG_CURRENT_INDEX <> 0 Then
                    XLS_Lang_Result = 0
                    XLS_LANG_REQUIRED_INDEX = 0
                End If
            Case 3081   'English (Australian)
                If XLS_LANG_CURRENT_INDEX <> 0 Then
                    XLS_Lang_Result = 0
                    XLS_LANG_REQUIRED_INDEX = 0
                End If
            Case 10249  'English (Belize)
                If XLS_LANG_CURRENT_INDEX <> 0 Then
                    XLS_Lang_Result = 0
                    XLS_LANG_REQUIRED_INDEX = 0
                End If
            Case 4105  'English (Canadian)
                If XLS_LANG_CURRENT_INDEX <> 0 Then
                    XLS_Lang_Result = 0
                    XLS_LANG_REQUIRED_INDEX = 0
                End If
            Case 9225  'English (Carribean)
                If XLS_LANG_CURRENT_INDEX <> 0 Then
                    XLS_Lang_Result = 0
                    XLS_LANG_REQUIRED_INDEX = 0
                End If
            Case 14345  'English (Danish)
                If XLS_LANG_CURRENT_INDEX <> 0 Then
                    XLS_Lang_Result = 0
                    XLS_LANG_REQUIRED_INDEX = 0
                End If
            Case 6153  'English (Ireland)
                If XLS_LANG_CURRENT_INDEX <> 0 Then
                    XLS_Lang_Result = 0
                    XLS_LANG_REQUIRED_INDEX = 0
                End If
            Case 8201  'English (Jamaica)
                If XLS_LANG_CURRENT_INDEX <> 0 Then
                    XLS_Lang_Result = 0
                    XLS_LANG_REQUIRED_INDEX = 0
                End If
            Case 5129  'English (New Zealand)
                If XLS_LANG_CURRENT_INDEX <> 0 Then
                    XLS_Lang_Result = 0
                    XLS_LANG_REQUIRED_INDEX = 0
                End If
            Case 13321  'English (Phillipines)
                If XLS_LANG_CURRENT_INDEX <> 0 Then
                    XLS_Lang_Result = 0
                    XLS_LANG_REQUIRED_INDEX = 0
                End If
            Case 7177  'English (South Africa)
                If XLS_LANG_CURRENT_INDEX <> 0 Then
                    XLS_Lang_Result = 0
                    XLS_LANG_REQUIRED_INDEX = 0
                End If
            Case 11273  'English (Trinidad)
                If XLS_LANG_CURRENT_INDEX <> 0 Then
                    XLS_Lang_Result = 0
                    XLS_LANG_REQUIRED_INDEX = 0
                End If
            Case 12297  'English (Zimbabwe)
                If XLS_LANG_CURRENT_INDEX <> 0 Then
                    XLS_Lang_Result = 0
                    XLS_LANG_REQUIRED_INDEX = 0
                End If
            Case 1043  'Dutch
                If XLS_LANG_CURRENT_INDEX <> 1 Then
                    XLS_Lang_Result = 0
                    XLS_LANG_REQUIRED_INDEX = 1
                End If
            Case 1031  'German
                If XLS_LANG_CURRENT_INDEX <> 2 Then
                    XLS_Lang_Result = 0
                    XLS_LANG_REQUIRED_INDEX = 2
                End If
            Case 3079  'German
                If XLS_LANG_CURRENT_INDEX <> 2 Then
                    XLS_Lang_Result = 0
                    XLS_LANG_REQUIRED_INDEX = 2
                End If
            Case 5127  'German
                If XLS_LANG_CURRENT_INDEX <> 2 Then
                    XLS_Lang_Result = 0
                    XLS_LANG_REQUIRED_INDEX = 2
                End If
            Case 4103  'German
                If XLS_LANG_CURRENT_INDEX <> 2 Then
                    XLS_Lang_Result = 0
                    XLS_LANG_REQUIRED_INDEX = 2
                End If
            Case 2055  'German
                If XLS_LANG_CURRENT_INDEX <> 2 Then
                    XLS_Lang_Result = 0
                    XLS_LANG_REQUIRED_INDEX = 2
                End If
            Case 1036  'French
                If XLS_LANG_CURRENT_INDEX <> 3 Then
                    XLS_Lang_Result = 0
                    XLS_LANG_REQUIRED_INDEX = 3
                End If
            Case 3084  'French
                If XLS_LANG_CURRENT_INDEX <> 3 Then
                    XLS_Lang_Result = 0
                    XLS_LANG_REQUIRED_INDEX = 3
                End If
            Case 5132  'French
                XLS_LANG_REQUIRED_INDEX = 3
                If XLS_LANG_CURRENT_INDEX <> 3 Then
                    XLS_Lang_Result = 0
                End If
            Case 6156  'French
                XLS_LANG_REQUIRED_INDEX = 3
                If XLS_LANG_CURRENT_INDEX <> 3 Then
                    XLS_Lang_Result = 0
                End If
            Case 4108  'French (Swissland)
                If XLS_LANG_CURRENT_INDEX <> 3 Then
                    XLS_Lang_Result = 0
                    XLS_LANG_REQUIRED_INDEX = 3
                End If
            Case 1034  'Spanish
                If XLS_LANG_CURRENT_INDEX <> 4 Then
                    XLS_Lang_Result = 0
                    XLS_LANG_REQUIRED_INDEX = 4
                End If
            Case 1035  'Finnish
                If XLS_LANG_CURRENT_INDEX <> 5 Then
                    XLS_Lang_Result = 0
                    XLS_LANG_REQUIRED_INDEX = 5
                End If
            Case 1040  'Italian
                If XLS_LANG_CURRENT_INDEX <> 6 Then
                    XLS_Lang_Result = 0
                    XLS_LANG_REQUIRED_INDEX = 6
                End If
            Case 2064  'Italian (Swissland)
                If XLS_LANG_CURRENT_INDEX <> 6 Then
                    XLS_Lang_Result = 0
                    XLS_LANG_REQUIRED_INDEX = 6
                End If
            Case 1053  'Swedish
                If XLS_LANG_CURRENT_INDEX <> 7 Then
                    XLS_Lang_Result = 0
                    XLS_LANG_REQUIRED_INDEX = 7
                End If
            Case 2070 'Portugese (Portugal)
                If XLS_LANG_CURRENT_INDEX <> 8 Then
                    XLS_Lang_Result = 0
                    XLS_LANG_REQUIRED_INDEX = 8
                End If

            Case Else
                XLS_Lang_Result = 2 'NO SUPP

        End Select

        ' Adding 1 turns the 0-based indexes back into XCEL_LANGS positions.
        Dim msg As String = vbCr + "Actual setting: " + XCEL_LANGS(XLS_LANG_CURRENT_INDEX + 1)
        msg = msg + vbCr + "Correct setting: " + XCEL_LANGS(XLS_LANG_REQUIRED_INDEX + 1)

        ' GARRINIX gets no language warning at all.
        If IsUser("GARRINIX") Then
        ElseIf XLS_Lang_Result = 0 Then
            MsgBox("For a correct export to MS Excel, please set the installed MS Office version language in the initial configuration input of the program." + msg, MsgBoxStyle.OkOnly)
        ElseIf XLS_Lang_Result = 2 Then 'NO SUPP
            MsgBox("Cannot make a correct export to MS Excel, because of the installed MS Office version language.", MsgBoxStyle.OkOnly)
        End If

        ' Each export adds a new workbook and writes into its first sheet.
        objWorkbook = objExcel.Workbooks.Add
        objSheet = objWorkbook.Sheets(1)
    End Sub

    Private Sub XLS_Define_Columns()
        ' In the base layout the description runs from column 2 over 8 columns, with the address
        ' block starting in column 4. Code, part, price, quantity, quantity times price, discount
        ' and net then follow in columns 10 to 16.
        XlsDescrCol = 2
        XlsAddressCol = 4
        XlsDescrNumOfCols = 8
        XlsSiglaCol = 10
        XlsPartCol = 11
        XlsPriceCol = 12
        XlsQuantCol = 13
        XlsQxPrCol = 14
        XlsScontoCol = 15
        XlsNettoCol = 16

        ' For GARRINIX only description and code columns exist. A 0 marks a column with no position.
        If IsUser("GARRINIX") Then
            XlsDescrCol = 2
            XlsAddressCol = 0
            XlsDescrNumOfCols = 1
            XlsSiglaCol = 3
            XlsPartCol = 0
            XlsPriceCol = 0
            XlsQuantCol = 0
            XlsQxPrCol = 0
            XlsScontoCol = 0
            XlsNettoCol = 0
        Else
            ' JALRAREL has no part column, so price through net move one column left.
            If IsUser("JALRAREL") Then
                XlsDescrCol = 2
                XlsAddressCol = 4
                XlsDescrNumOfCols = 8
                XlsSiglaCol = 10
                XlsPartCol = 0
                XlsPriceCol = 11
                XlsQuantCol = 12
                XlsQxPrCol = 13
                XlsScontoCol = 14
                XlsNettoCol = 15
            End If
        End If


        ' For xlsx the description is one column, so every non-zero column moves left by
        ' XlsDescrNumOfCols - 1. In the base layout that shift is 7: code goes from 10 to 3 and
        ' net from 16 to 9. Columns set to 0 stay absent, and GARRINIX, with one description
        ' column, is not shifted.
        If Excel_Format = Excel_Formats.xlsx AndAlso XlsDescrNumOfCols > 1 Then
            XlsDescrCol = 2
            ' The address block is lined up with the description column.
            XlsAddressCol = XlsDescrCol
            If XlsSiglaCol > 0 Then XlsSiglaCol = XlsSiglaCol - XlsDescrNumOfCols + 1
            If XlsPartCol > 0 Then XlsPartCol = XlsPartCol - XlsDescrNumOfCols + 1
            If XlsPriceCol > 0 Then XlsPriceCol = XlsPriceCol - XlsDescrNumOfCols + 1
            If XlsQuantCol > 0 Then XlsQuantCol = XlsQuantCol - XlsDescrNumOfCols + 1
            If XlsQxPrCol > 0 Then XlsQxPrCol = XlsQxPrCol - XlsDescrNumOfCols + 1
            If XlsScontoCol > 0 Then XlsScontoCol = XlsScontoCol - XlsDescrNumOfCols + 1
            If XlsNettoCol > 0 Then XlsNettoCol = XlsNettoCol - XlsDescrNumOfCols + 1

            XlsDescrNumOfCols = 1
        End If
    End Sub

    Private Sub XLS_Define_Logo()

        ' Cleared first so a user with no entry below gets no logo.
        LOGO_FILE_PATH = ""

        If IsUser("JALRAREL") Then
            ' For JALRAREL, PROG_USER2 selects between two logo files.
            If PROG_USER2 = "DRAVIRIA" Then
                LOGO_FILE_PATH = "PELNEDOR.logo DRAVIRIA.jpg"
            Else
                LOGO_FILE_PATH = "PELNEDOR.MarchioJALRAREL-1.jpg"
            End If
            LOGO_SCALE_FACTOR = 9.090909
            ' Each logo user starts writing below the picture; the row differs by logo height.
            XlsRow = 6

        ElseIf IsUser("QUAVEVEL") Then
            LOGO_FILE_PATH = "PELNEDOR.logo.bmp"
            LOGO_SCALE_FACTOR = 4
            XlsRow = 6

        ElseIf IsUser("MELREMEX") Then
            LOGO_FILE_PATH = "PELNEDOR.LOGO_MELREMEX.jpg"
            LOGO_SCALE_FACTOR = 4
            XlsRow = 6

        ElseIf IsUser("GARRINIX") Then
            LOGO_FILE_PATH = "PELNEDOR.Logo_Obrevel.jpg"
            LOGO_SCALE_FACTOR = 5
            XlsRow = 6

        ElseIf IsUser("SYROTOR") Then
            LOGO_FILE_PATH = "PELNEDOR.Syrotor.jpg"
            LOGO_SCALE_FACTOR = 5
            XlsRow = 6

        ElseIf IsUser("MILAZO") Then
            LOGO_FILE_PATH = "PELNEDOR.HO_Logo_4c_rot.jpg"
            LOGO_SCALE_FACTOR = 2
            XlsRow = 6

        ElseIf IsUser("GARREREL") Then
            LOGO_FILE_PATH = "PELNEDOR.LOGO_CATALOGO.JPG"
            LOGO_SCALE_FACTOR = 5
            XlsRow = 7

        Else
            ' Without a logo the sheet starts at row 2.
            XlsRow = 2

        End If

        ' Keeps the starting row separately, since XlsRow moves on as rows are written.
        XlsRow_after_logo = XlsRow

    End Sub

    Private Sub XLS_InsertLogo()
        Dim img_w As Single
        Dim img_h As Single

        ' Nothing is inserted when XLS_Define_Logo chose no file.
        If LOGO_FILE_PATH <> "" Then
            ' Dir returns an empty string when the file is not found, and a relative path is
            ' looked up from the current directory. The export then goes on without a logo.
            If Dir(LOGO_FILE_PATH) = "" Then
                MsgBox("MISSING file for LOGO")
                Exit Sub
            Else
                ' Native pixel sizes of each user's logo, listed in the same order as in
                ' XLS_Define_Logo.
                If IsUser("JALRAREL") Then
                    img_w = 1482
                    img_h = 498
                ElseIf IsUser("QUAVEVEL") Then
                    img_w = 408
                    img_h = 150
                ElseIf IsUser("MELREMEX") Then
                    img_w = 600
                    img_h = 201

                ElseIf IsUser("GARRINIX") Then
                    img_w = 700
                    img_h = 146

                ElseIf IsUser("SYROTOR") Then
                    img_w = 903
                    img_h = 262

                ElseIf IsUser("MILAZO") Then
                    img_w = 200
                    img_h = 71

                ElseIf IsUser("GARREREL") Then
                    img_w = 600
                    img_h = 340

                End If

                ' For example, JALRAREL gives 1482 / 9.090909 ≈ 163 by 498 / 9.090909 ≈ 55, placed
                ' at left 60 and top 10.
                img_w = img_w / LOGO_SCALE_FACTOR
                img_h = img_h / LOGO_SCALE_FACTOR
                ' LinkToFile False and SaveWithDocument True embed the picture in the workbook.
                ' The left and top offsets of 60 and 10 are in points.
                objSheet.Shapes.AddPicture(LOGO_FILE_PATH, False, True, 60, 10, img_w, img_h)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Used only for MELREMEX. It uses the totals built up while the positions were printed.
    ''' </summary>
    Private Sub XlsSummaryTable()

        ' Leaves a gap of two rows above the table.
        XlsRow += 2

        Dim rg As Object, fromC As Object, toC As Object

        ' The title is merged across six cells starting at the description column.
        Dim c As Integer = XlsDescrCol
        fromC = objSheet.Cells(XlsRow, c)

        toC = objSheet.Cells(XlsRow, c + 5)
        rg = objSheet.Range(fromC, toC)
        rg.Merge()
        rg.HorizontalAlignment = 3
        rg.VerticalAlignment = 2
        rg.Value = "Summary table"

        With rg.Borders
            ' Weight 2 is Excel's thin border.
            .Weight = 2
        End With

        rg.Interior.Color = 16761024

        ' The header row and each data row below are written by XlsSummaryRow as three values.
        XlsSummaryRow({"Product family", "Total quantity", "Total List price"})

        ' Only product families with a quantity above zero get a row, labelled with the model of
        ' the matching FC entry.
        For i As Int16 = 1 To 25
            If Tot_fancoil_Quant(i) > 0 Then
                XlsSummaryRow({FC(i).Model, Tot_fancoil_Quant(i), Tot_fancoil_price(i)})
            End If
        Next i
        ' The accessories row appears only when at least one accessory was counted.
        If Tot_accessory_Quant > 0 Then
            XlsSummaryRow({"ACCESSORIES", Tot_accessory_Quant, Tot_accessory_price})
        End If
    End Sub

End Module
