Imports System.IO
Imports SpreadsheetLight
Imports System.Drawing
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Spreadsheet

Partial Module vbvar

    ''' <summary>
    ''' Writes the next row as three label/value pairs, each merged across two adjacent cells,
    ''' starting at XlsDescrCol and moving two columns per value. For example, with XlsDescrCol = 1
    ''' the values land in merged columns 1–2, 3–4 and 5–6. f1 must hold at least three elements.
    ''' </summary>
    Private Sub XlsSummaryRow(ByVal f1() As Object)
        XlsRow += 1
        Dim c0 = XlsDescrCol
        Dim c1, c2
        For i1 As Short = 0 To 2
            Dim RANGE1 = objSheet.Cells(XlsRow, c0)
            c1 = RANGE1
            Dim RANGE2 = objSheet.Cells(XlsRow, c0 + 1)
            c2 = RANGE2
            Dim rng As Object = objSheet.Range(c1, c2)
            rng.Merge()
            ' The number format is set before the value is written, and only when the third value
            ' is a Single. It shows two decimals with the separator given by
            ' ExcelDecimalSeparator.
            If i1 = 2 AndAlso TypeOf (f1(2)) Is Single Then
                rng.NumberFormat = "0" & NotDLL.ExcelDecimalSeparator() & "00"
            End If
            rng.Value = f1(i1)
            If i1 = 0 Then
                rng.HorizontalAlignment = 2 ' centrato
            ElseIf i1 = 1 Then
                rng.HorizontalAlignment = 3 ' destra            
            Else
                rng.HorizontalAlignment = 3 ' destra            
            End If
            rng.Borders.Weight = 2
            c0 = c0 + 2
        Next
    End Sub
    ''' <summary>
    ''' Builds the title block one row at a time. Each line is placed in the shared variable F and
    ''' then written by XLS_PrintLine0, so F must be assigned before every call.
    ''' </summary>
    Private Sub XLS_Titolo()
        ' Nome programma
        F = PROGRAM_VERSION_TO_PRINTER
        XLS_PrintLine0(, 1, 1)
        F = ""
        XLS_PrintLine0(, 1, 1)
        FrameParm(29)
        ' After FrameParm(29), successive FramLin calls return successive phrases. These two
        ' results are discarded only to move past entries, so the third call supplies the heading.
        ' Changing the number of calls shifts every phrase that follows.
        a = FramLin()
        a = FramLin()
        F = FramLin()
        If IsUser("GARRINIX") Then
            F = F + "    " + ShownProgramVersion
        End If
        ' A leading "!" in a phrase is stripped before it is written.
        If Left(F, 1) = "!" Then
            F = Mid(F, 2)
        End If

        XLS_PrintLine0(, 1, 1)

        If Not IsUser("GARRINIX") Then
            ' One more phrase is skipped, so the labels for customer, agent, job and offer are
            ' read in that fixed order.
            F = FramLin()
            F = FramLin() + " " + InOff.Customer
            XLS_PrintLine0(, 1, 1)
            F = FramLin() + " " + InOff.Agente
            XLS_PrintLine0(, 1, 1)
            F = FramLin() + " " + InOff.Job
            XLS_PrintLine0(, 1, 1)
            F = FramLin() + " " + InOff.NumOff + "    " + InOff.Dat
            XLS_PrintLine0(, 1, 1)
            If IsUser("MELREMEX") Then
                F = "Order Number: " + InOff.OrderNum
                XLS_PrintLine0(, 1, 1)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Writes F on a new row. XlsRow is advanced first, so each call fills exactly one row. For
    ''' xlsx output the work is passed to XLSX_PrintLine0. Otherwise the text is merged across
    ''' XlsDescrNumOfCols cells from StartCol; for example, StartCol 2 with 3 columns merges columns
    ''' 2–4. A StartCol of -1 means XlsDescrCol.
    ''' </summary>
    Private Sub XLS_PrintLine0(Optional ByVal StartCol As Short = -1, Optional ByVal HALIGN As Short = 1, Optional ByVal VALIGN As Short = 1)
        If (Excel_Format = Excel_Formats.xlsx Or Excel_Format = Excel_Formats.xlsx3) Then
            XLSX_PrintLine0(StartCol, HALIGN, VALIGN)
            Return
        End If
        If StartCol = -1 Then StartCol = XlsDescrCol
        XlsRow += 1
        Dim R1 As Single
        Dim Acol As Integer = StartCol
        Dim numCol = XlsDescrNumOfCols
        Dim c1, c2, rng
        Dim DescrMaxLen As Integer
        Dim RANGE1 = objSheet.Cells(XlsRow, Acol)
        c1 = RANGE1
        If numCol > 1 Then
            Dim RANGE2 = objSheet.Cells(XlsRow, Acol + numCol - 1)
            c2 = RANGE2
            rng = objSheet.Range(c1, c2)
            rng.Merge()
        Else
            rng = c1
        End If
        rng.HorizontalAlignment = HALIGN
        rng.VerticalAlignment = VALIGN
        rng.Value = F
        R1 = objSheet.Rows(1).RowHeight
        DescrMaxLen = 80
        If IsUser("GARRINIX") Then DescrMaxLen = 120
        ' In the legacy path a long text doubles the row height, measured from row 1. The limit is
        ' 80 characters, or 120 for GARRINIX.
        If Len(F) > DescrMaxLen Then
            ' The doubled height is based on row 1, not on the current row's own height.
            objSheet.Rows(XlsRow).RowHeight = 2 * R1
        End If
        rng.WrapText = True
    End Sub
    ''' <summary>
    ''' Loads the data of ActualPos, then picks the speed data. Either one speed is loaded, or
    ''' TRASFDATA is used for the multi-speed selections. Afterwards the model name is prepared.
    ''' </summary>
    Private Sub XLS_SetDataOfOnePos()
        SetDataOfOnePos()
        If SCELTA() Then
            SetDataOfOneSpeed()
        ElseIf Selected_Speed_Range = InpPosSpeed_3Standard Or inp(ActualPos).ResaMax = -3 Then
            ' caso particolare per selezionare contemporaneamente 3 velocità da rete
            TRASFDATA()
        ElseIf Selected_Speed_Range = InpPosSpeed_5Standard Then
            ' caso particolare per selezionare contemporaneamente 5 velocità da rete
            TRASFDATA()

        ElseIf Selected_Speed_Range = InpPosSpeed_ALL Or Selected_Speed_Range = InpPosSpeed_1_TO_10V Then
            TRASFDATA()
        Else
            SetDataOfOneSpeed()
        End If

        XLS_PrintModel()
    End Sub
    ''' <summary>
    ''' Reads the model phrases after FrameParm(30), discarding the first two. ModelP starts as the
    ''' one-speed model name.
    ''' </summary>
    Private Sub XLS_PrintModel()
        FrameParm(30)
        F = FramLin()
        F = FramLin()
        ModelP = ActualModelName_1speed
        If IsUser("QUAVEVEL") Then
            ModelDescrQuavevelXLS()
            Return
        End If
        XLS_ModelDescr()
    End Sub
    ''' <summary>
    ''' This has no body, so on the QUAVEVEL path ModelP keeps the plain one-speed name.
    ''' </summary>
    Private Sub ModelDescrQuavevelXLS()
    End Sub
    ''' <summary>
    ''' Reads three phrases into F, a1 and a2, removing any leading "!" from each. ModelP_short
    ''' keeps ModelP as it stands after ModelDescr2. ModelP then gets F as a prefix; for example, F
    ''' = "Fan coil" and ModelP = "FC20" give "Fan coil FC20".
    ''' </summary>
    Private Sub XLS_ModelDescr()
        F = FramLin()
        If Left(F, 1) = "!" Then
            F = Mid(F, 2)
        End If
        a1 = FramLin()
        If Left(a1, 1) = "!" Then
            a1 = Mid(a1, 2)
        End If
        a2 = FramLin()
        If Left(a2, 1) = "!" Then
            a2 = Mid(a2, 2)
        End If
        ModelDescr2()
        ModelP_short = ModelP
        If F <> "" Then
            ModelP = F + " " + ModelP
        End If
        If Left(ModelP, 1) = "!" Then
            ModelP = Mid(ModelP, 2)
        End If
    End Sub
    ''' <summary>
    ''' Writes one header caption on the current row. The xlsx formats are handled by
    ''' XLSX_PrintHeaderCell.
    ''' </summary>
    Private Sub XLS_PrintHeaderCell(ByVal col As Integer, ByVal f As String)
        If (Excel_Format = Excel_Formats.xlsx Or Excel_Format = Excel_Formats.xlsx3) Then
            XLSX_PrintHeaderCell(col, f)
            Return
        End If
        Dim RANGE = objSheet.Cells(XlsRow, col)
        Dim c
        c = RANGE
        c.Value = f
        c.VerticalAlignment = 2 ' in alto
        c.HorizontalAlignment = 3 ' destra
    End Sub
    Private Sub XLS_MakeHeaderStyle(ByVal col1 As Integer, ByVal col2 As Integer)
        If (Excel_Format = Excel_Formats.xlsx Or Excel_Format = Excel_Formats.xlsx3) Then
            XLSX_MakeHeaderStyle(col1, col2)
            Return
        End If
        ' sistema lo stile delle celle di intestazione
        Dim RANGE1 = objSheet.Cells(XlsRow, col1)
        Dim c1 = RANGE1
        Dim RANGE2 = objSheet.Cells(XlsRow, col2)
        Dim c2 = RANGE2

        Dim rng As Object
        rng = objSheet.Range(c1, c2)
        rng.Borders.Weight = 2
        rng.Font.Bold = True
        rng.Interior.Color = 16761024
        rng.WrapText = True
    End Sub
    ''' <summary>
    ''' The column captions are read in a fixed phrase order: price, description, code, quantity,
    ''' quantity × price, discount, net. Every phrase is read even when its column is disabled (zero
    ''' or less), so the later captions stay aligned with their columns.
    ''' </summary>
    Private Sub XLS_PrintHeaderPrez()
        ' stampa le colonne di definizione dei dati (Codice dell'articolo, Quantità ecc.)

        F = ""
        XLS_PrintLine0(, 1, 1)

        Dim oldcol As Integer

        FrameParm(26)
        F = FramLin()
        ' The table title goes on a new row. The captions below are written into that same row,
        ' beside the merged description cells.
        XLS_PrintLine0(, 3, 2)

        ' colonna prezzo unitario. Nella frase viene eliminato il simbolo della valuta
        F = REPLACE_CARRENCY_SYMBOLS(FramLin())

        If XlsPriceCol > 0 Then
            oldcol = XlsPriceCol
            XLS_PrintHeaderCell(XlsPriceCol, F)
        End If


        ' descrizione articolo
        F = FramLin()
        If XlsSiglaCol > 0 Then
            oldcol = XlsSiglaCol
            XLS_PrintHeaderCell(XlsSiglaCol, F)
        End If

        ' code number
        F = FramLin()
        If XlsPartCol > 0 Then
            oldcol = XlsPartCol
            XLS_PrintHeaderCell(XlsPartCol, F)
        End If

        F = FramLin()
        If XlsQuantCol > 0 Then
            oldcol = XlsQuantCol
            XLS_PrintHeaderCell(XlsQuantCol, F)
        End If

        F = REPLACE_CARRENCY_SYMBOLS(FramLin())
        If XlsQxPrCol > 0 Then
            oldcol = XlsQxPrCol
            XLS_PrintHeaderCell(XlsQxPrCol, F)
        End If

        F = FramLin()
        If XlsScontoCol > 0 Then
            oldcol = XlsScontoCol
            XLS_PrintHeaderCell(XlsScontoCol, F)
        End If

        F = REPLACE_CARRENCY_SYMBOLS(FramLin())
        If XlsNettoCol > 0 Then
            oldcol = XlsNettoCol
            XLS_PrintHeaderCell(XlsNettoCol, F)
        End If

        ' oldcol is the last enabled column in the phrase order above. It marks the right edge of
        ' the styled header and becomes End_Col. If no column is enabled it stays 0.
        XLS_MakeHeaderStyle(XlsDescrCol, oldcol)

        Start_Col = XlsDescrCol
        End_Col = oldcol

    End Sub

    ''' <summary>
    ''' Unlike XLSX_EXPORT, this also sets OutType before running the shared export.
    ''' </summary>
    Public Sub XLSX_EXPORT_3()
        OutType = OUT_TYPE.XLSX
        Excel_Format = Excel_Formats.xlsx3
        XLSX_EXPORT_2_3()
    End Sub

    Public Sub XLSX_EXPORT()
        Excel_Format = Excel_Formats.xlsx
        XLSX_EXPORT_2_3()
    End Sub

    ''' <summary>
    ''' Builds the whole workbook in a fixed order: logo, columns, title, header, then one block per
    ''' position, totals and address lines. The left-text style is switched between the borderless
    ''' and bordered variants around the position rows. ActualPos is saved here and restored after
    ''' the loop.
    ''' </summary>
    Private Sub XLSX_EXPORT_2_3()
        SaveActualPos = ActualPos
        XLSX_Document = New SpreadsheetLight.SLDocument()
        XLSX_CREATE_STYLES()
        XLSX_LEFT_TEXT_STYLE = XLSX_LEFT_TEXT_STYLE_WITHOUT_BORDERS
        XLS_Define_Logo()
        XLSX_InsertLogo()

        XLS_Define_Columns()
        XLS_Titolo()
        XLS_PrintHeaderPrez()
        XLSX_LEFT_TEXT_STYLE = XLSX_LEFT_TEXT_STYLE_WITH_BORDERS

        Tot_accessory_price = 0
        Tot_accessory_Quant = 0
        Dim Car As Short
        ' Clears the accessory totals and the 26 per-fancoil totals, so no values carry over from
        ' an earlier export.
        For Car = 0 To 25
            Tot_fancoil_price(Car) = 0
            Tot_fancoil_Quant(Car) = 0
        Next

        ' XlsSumFrom and XlsSumTo bracket the rows written for the positions. With zero positions,
        ' XlsSumTo ends one row below XlsSumFrom.
        XlsSumFrom = XlsRow + 1

        For nPos As Short = 1 To InOff.NumOfPositions
            ActualPos = nPos
            XLS_SetDataOfOnePos()
            XLSX_PrtPrez()
        Next

        XlsSumTo = XlsRow

        If Not IsUser("GARRINIX") Then
            XLSX_TotalLine()
            XLSX_LEFT_TEXT_STYLE = XLSX_LEFT_TEXT_STYLE_WITHOUT_BORDERS
            XlsAddressLines()
        End If
        ' Fits the columns after the description block, up to End_Col, with width capped at 80.
        ' The description columns share a total width of 84; for example, 4 columns get 21 each.
        ' The first description column is then widened by 2.
        XLSX_Document.AutoFitColumn(Start_Col + XlsDescrNumOfCols, End_Col, 80)
        XLSX_Document.SetColumnWidth(XlsDescrCol, XlsDescrCol + XlsDescrNumOfCols - 1, 84 / XlsDescrNumOfCols)
        If XlsNettoCol > 0 Then XLSX_Document.SetColumnWidth(XlsNettoCol, 11)
        If XlsQxPrCol > 0 Then XLSX_Document.SetColumnWidth(XlsQxPrCol, 11)

        XLSX_Document.SetColumnWidth(XlsDescrCol, XLSX_Document.GetColumnWidth(XlsDescrCol) + 2)
        ' The sheet is renamed before the summary tables are built, and SelectWorksheet later
        ' relies on the name "Products".
        XLSX_Document.RenameWorksheet(SLDocument.DefaultFirstSheetName, "Products")
        If IsUser("MELREMEX") Then
            If Excel_Format = Excel_Formats.xlsx3 Then
                XLSX_SummaryTable_3()
            Else
                XLSX_SummaryTable()
            End If
        End If

        XLSX_Document.SelectWorksheet("Products")
        ActualPos = SaveActualPos

        ' Tries up to ten temp file names ending _FC_0 to _FC_9 and saves to the first one that is
        ' not in use. If all ten are busy, a message is shown and the method returns without
        ' protecting or showing the file.
        For i As Short = 0 To 9
            Dim TempDir As String = My.Computer.FileSystem.SpecialDirectories.Temp
            ProjArchiv = TempDir + "\" + PROG_USER + "_FC_" & i & ".XLSX"
            If IsUser("GARRINIX") Then
                ProjArchiv = TempDir + "\" + "OBREVEL" + "_FC_" & i & ".XLSX"
            ElseIf IsUser("JALRAREL") And PROG_USER2 = "DRAVIRIA" Then
                ProjArchiv = TempDir + "\" + PROG_USER2 + "_FC_" & i & ".XLSX"
            End If


            If Not FileInUse(ProjArchiv) Then
                XLSX_Document.SaveAs(ProjArchiv)
                Exit For
            ElseIf i = 9 Then
                MsgBox("Cannot open the ouput file:" + vbCr + "Please close some of the open " + ProjArchiv + " files")
                Return
            End If
        Next
        ' Protection is added after SaveAs, because it reopens the saved file on disk.
        If IsUser("MELREMEX") Then XLSX_PROTECT_SHEET()
        XLSX_SHOW_FILE()

    End Sub

    ''' <summary>
    ''' Reopens the saved workbook for editing and adds sheet protection to every worksheet.
    ''' </summary>
    Private Sub XLSX_PROTECT_SHEET()
        Using spreadSheetDocument As SpreadsheetDocument = SpreadsheetDocument.Open(ProjArchiv, True)

            Dim workBookPart As WorkbookPart = spreadSheetDocument.WorkbookPart

            For Each part As WorksheetPart In workBookPart.WorksheetParts
                ' A new element is created for each sheet, because an OpenXml element can belong
                ' to only one parent.
                Dim protect As New SheetProtection() With {.AlgorithmName = "SHA-512", .HashValue = "SHEET_PROTECTION_HASH_BASE64", .SaltValue = "SHEET_PROTECTION_SALT_BASE64", .SpinCount = 100000, .Sheet = True, .Objects = True, .Scenarios = True}
                Dim sData As SheetData = part.Worksheet.Descendants(Of SheetData)().LastOrDefault()
                ' In the SpreadsheetML schema, sheetProtection follows sheetData, so it is
                ' inserted right after the last SheetData.
                part.Worksheet.InsertAfter(Of SheetProtection)(protect, sData)
            Next
            spreadSheetDocument.Close()

        End Using
    End Sub

    ''' <summary>
    ''' An empty caption leaves the cell untouched. Spaces become line feeds so each word sits on
    ''' its own line; for example, "Unit price" becomes "Unit" over "price". Styling comes from
    ''' XLSX_MakeHeaderStyle.
    ''' </summary>
    Private Sub XLSX_PrintHeaderCell(ByVal col As Integer, ByVal f As String)
        If f <> "" Then
            f = f.Replace(" ", vbLf)
            XLSX_Document.SetCellValue(XlsRow, col, f)
        End If
    End Sub

    Private Sub XLSX_MakeHeaderStyle(ByVal col1 As Integer, ByVal col2 As Integer)
        XLSX_Document.SetCellStyle(XlsRow, col1, XlsRow, col2, XLSX_HEADER_STYLE)
    End Sub

    ''' <summary>
    ''' The row is advanced even when F is empty, which leaves a blank row. HALIGN and VALIGN are
    ''' not applied in this path.
    ''' </summary>
    Private Sub XLSX_PrintLine0(ByVal StartCol As Short, ByVal HALIGN As Short, ByVal VALIGN As Short)
        If StartCol = -1 Then StartCol = XlsDescrCol
        XlsRow += 1
        Dim Acol As Integer = StartCol
        Dim numCol As Integer = XlsDescrNumOfCols
        If F <> "" Then
            Dim MaxLen As Integer = 80
            Dim NumOfLines As Integer = 1
            ' Existing line feeds are flattened to spaces so that the breaks below are the only
            ' ones in the text.
            If F.Contains(vbLf) Then
                F = F.Replace(vbLf, " ")
            End If
            If Len(F) > MaxLen Then
                ' The break goes at the first space at or after index 72. For example, 100
                ' characters with spaces at 70 and 75 break at 75. NumOfLines grows even when no
                ' space is found.
                Dim SpacePos As Integer = F.IndexOf(" ", MaxLen - 8)
                If SpacePos > 0 Then
                    F = F.Substring(0, SpacePos) + vbLf + F.Substring(SpacePos + 1)
                End If
                NumOfLines += 1
            End If
            ' Texts over 160 characters get a second break at the first space at or after index
            ' 152.
            If Len(F) > 2 * MaxLen Then
                Dim SpacePos2 As Integer = F.IndexOf(" ", 2 * MaxLen - 8)
                If SpacePos2 > 0 Then
                    F = F.Substring(0, SpacePos2) + vbLf + F.Substring(SpacePos2 + 1)
                End If
                NumOfLines += 1
            End If
            If Excel_Format = Excel_Formats.xlsx3 AndAlso NumOfLines > 1 Then
                ' Only xlsx3 resizes the row: its current height times 1.1, times the number of
                ' lines.
                Dim RowH As Single = CSng(XLSX_Document.GetRowHeight(XlsRow) * 1.1)
                XLSX_Document.SetRowHeight(XlsRow, RowH * NumOfLines)
            End If
            XLSX_Document.SetCellValue(XlsRow, Acol, F)
            ' Only xlsx3 styles and merges the description cells. Plain xlsx output leaves the
            ' text in the single cell at Acol.
            If Excel_Format = Excel_Formats.xlsx3 And numCol > 1 Then
                Dim LastCol As Integer = Acol + numCol - 1
                XLSX_Document.SetCellStyle(XlsRow, Acol, XlsRow, LastCol, XLSX_LEFT_TEXT_STYLE)
                XLSX_Document.MergeWorksheetCells(XlsRow, Acol, XlsRow, LastCol)
            End If
        End If
    End Sub
End Module
