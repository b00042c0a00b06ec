' Writes a priced parts list, total lines and product-family summary tables into the workbook held
' in XLSX_Document, using SpreadsheetLight styles and cell formulas. XLSX_CREATE_STYLES builds the
' shared styles that XLSX_Apply_NUMBER_FORMAT and the summary routines apply to cells.
' XLSX_PrtPrez writes one block per input position and adds to the Tot_fancoil_* and
' Tot_accessory_* totals, which XLSX_SummaryTable and XLSX_SummaryTable_3 read later, so all
' blocks have to be printed before a summary is built. The current row is the shared XlsRow, and
' the column layout comes from the shared Xls*Col fields. XLSX_InsertLogo scales a logo image and
' places it on the sheet, and XLSX_SHOW_FILE asks the shell to open the saved file.
Partial Module vbvar

    'Stampe


    Private Sub XLSX_InsertLogo()
        ' Loads the logo either from a manifest resource or from disk, redraws it smaller into a
        ' new bitmap, encodes it as PNG bytes and inserts those bytes as a picture; an empty path
        ' or a missing source shows no picture and ends quietly or with a message.
        Dim img, saida As System.Drawing.Bitmap
        Dim img_ByteArray() As Byte
        Dim wSheetPicture As SpreadsheetLight.Drawing.SLPicture
        Dim graphic As System.Drawing.Graphics
        Dim manifestResourceStream As System.IO.Stream = Nothing

        'controllo solo che ci sia il file
        If Not LOGO_FILE_PATH.Contains("PELNEDOR.") Then
            ' The existence checks apply only to disk paths; paths containing the tested literal
            ' are resolved as resource names further down.
            If LOGO_FILE_PATH = "" Then Exit Sub
            If Dir(LOGO_FILE_PATH) = "" Then
                MsgBox("MISSING file for LOGO")
                Exit Sub
            End If
        End If

        'float(=signle in excel-vba) * double = double !!!!!
        LOGO_SCALE_FACTOR /= 1.4

        If LOGO_FILE_PATH.Contains("PELNEDOR.") Then
            ' GetManifestResourceStream returns Nothing when no resource has that exact name,
            ' which is caught on the next line.
            manifestResourceStream = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(LOGO_FILE_PATH)
            If manifestResourceStream Is Nothing Then
                MsgBox("MISSING file for LOGO")
                Exit Sub
            End If
            img = New System.Drawing.Bitmap(manifestResourceStream)
        Else
            img = New System.Drawing.Bitmap(LOGO_FILE_PATH)
        End If
        ' Both sides are divided by the scale factor after it was divided by 1.4; for example a
        ' factor of 2.8 becomes 2.0, so a 400x200 image gives a 200x100 bitmap.
        saida = New System.Drawing.Bitmap(CInt(img.Width / LOGO_SCALE_FACTOR), CInt(img.Height / LOGO_SCALE_FACTOR))
        graphic = System.Drawing.Graphics.FromImage(saida)
        ' The destination rectangle reaches one pixel past the right and bottom edges, so the
        ' scaled image fills the last column and row of the target bitmap.
        graphic.DrawImage(img, 0, 0, saida.Width + 1, saida.Height + 1)
        graphic.Dispose()
        img.Dispose()
        ' The source bitmap and its stream are released once the scaled copy has been drawn,
        ' because only the copy is used from here on.
        If manifestResourceStream IsNot Nothing Then manifestResourceStream.Dispose()
        Using PictureStream As New System.IO.MemoryStream()
            saida.Save(PictureStream, System.Drawing.Imaging.ImageFormat.Png)
            ' MemoryStream.ToArray still returns the written bytes after Close, so reading the
            ' array after closing works.
            PictureStream.Close()
            img_ByteArray = PictureStream.ToArray
        End Using
        saida.Dispose()
        ' The image part type must match the PNG format used when saving the bytes above.
        wSheetPicture = New SpreadsheetLight.Drawing.SLPicture(img_ByteArray, DocumentFormat.OpenXml.Packaging.ImagePartType.Png)
        wSheetPicture.SetPosition(1, 1)
        XLSX_Document.InsertPicture(wSheetPicture)
    End Sub
    ''' <summary>
    ''' Opens the saved workbook at ProjArchiv by starting a process on the file path, so whatever
    ''' the system associates with the file handles it.
    ''' </summary>
    Friend Sub XLSX_SHOW_FILE()
        Dim MIO As String
        MIO = ProjArchiv
        Dim Chiamata As New System.Diagnostics.Process()
        Chiamata.StartInfo = New System.Diagnostics.ProcessStartInfo(MIO)
        Try
            Chiamata.Start()
        Catch ex As System.ComponentModel.Win32Exception
            ' No program is associated with the file: it stays where it was written.
        End Try
    End Sub

    ''' <summary>
    ''' Writes one priced block for the current input position: a reference line, then the model row
    ''' unless only accessories are printed, then one row per selected accessory, with price,
    ''' quantity, line total, discount and net columns; columns whose index is 0 or less are
    ''' skipped.
    ''' </summary>
    Private Sub XLSX_PrtPrez()
        Dim cc As Integer
        Dim Casella_Pos As String
        Dim accesoryIsSelected As Boolean

        ' Start_Row and End_Row bracket the rows of this block, with End_Row set after the
        ' accessory loop.
        Start_Row = XlsRow
        Casella_Pos = ""
        F = "Rif.: " & inp(ActualPos).Posiz
        XLS_PrintLine0(-1, 1, 1)
        ' Style -2 gives the reference line a medium top border across the whole used column
        ' range, which visually separates one position's block from the next.
        For cc = Start_Col To End_Col
            XLSX_Apply_NUMBER_FORMAT(cc, -2)
        Next

        ' Reset here so a value left from an earlier position cannot leak into this row when the
        ' user-specific branches do not run.
        If Not AccesoriesSelection Then
            Start_Row = XlsRow
            F = Trim(MODEL_NAME_TO_PREZ())
            A_MELREMEX.MELREMEX_MODEL = ""
            A_MELREMEX.MELREMEX_MODELDESCR = ""
            ' F starts as the generic model name and is replaced by a user-specific description
            ' only in the branches below; in the second branch, an empty description keeps the
            ' generic name.
            If IsUser("MELREMEX") Then
                A_MELREMEX.MELREMEX_MODEL_AND_MODELDESCR()
                If PUBLIC_DEFS.Lang = 1 Then
                    F = A_MELREMEX.MELREMEX_MODELDESCR
                ElseIf IS_SK() Or IS_SKECM() Or IS_CFF_ECM() Then
                    If A_MELREMEX.MELREMEX_MODELDESCR <> "" Then
                        F = A_MELREMEX.MELREMEX_MODELDESCR
                    End If
                End If
            ElseIf IsUser("JALRAREL") Then
                A_JALRAREL.JALRAREL_MODEL_AND_MODELDESCR()
                F = A_JALRAREL.JALRAREL_MODELDESCR
                If (IS_MTL() Or IS_MTL_ECM()) And Trim(MTO_EsecuzName()) <> "" Then
                    F &= ", " & MTO_EsecuzName()
                End If
            End If
            XLS_PrintLine0(-1, 1, 1)
            'column SIGLA
            cc = XlsSiglaCol
            XLSX_Apply_NUMBER_FORMAT(cc, -1)
            If IsUser("MELREMEX") Then
                XLSX_Document.SetCellValue(XlsRow, cc, A_MELREMEX.MELREMEX_MODEL)
            ElseIf IsUser("JALRAREL") Then
                XLSX_Document.SetCellValue(XlsRow, cc, A_JALRAREL.JALRAREL_MODEL)
            Else
                XLSX_Document.SetCellValue(XlsRow, cc, ModelP_short)
            End If

            ' GiveModelPrice runs before ValToPrint is read, both for the price cell and for the
            ' running totals.
            GiveModelPrice()
            'price of fancoil (Single)
            cc = XlsPriceCol
            i = inp(ActualPos).FanType
            ' Totals are kept per fan type as the array index; for example a unit price of 120.5
            ' with 3 units adds 361.5 to the price total and 3 to the quantity total of that type.
            Tot_fancoil_price(i) = Tot_fancoil_price(i) + ValToPrint * inp(ActualPos).NumUnit
            Tot_fancoil_Quant(i) = Tot_fancoil_Quant(i) + inp(ActualPos).NumUnit
            If cc > 0 Then
                XLSX_Apply_NUMBER_FORMAT(cc)
                XLSX_Document.SetCellValue(XlsRow, cc, ValToPrint)
            End If

            'modifiche Marzo 2007 per avere totali sui listini prezzi)
            'modifiche Marzo 2007 per avere "NUM" sempre presente
            'NUM
            cc = XlsQuantCol
            If cc > 0 Then
                XLSX_Apply_NUMBER_FORMAT(cc, 0)
                XLSX_Document.SetCellValue(XlsRow, cc, inp(ActualPos).NumUnit)
            End If

            'PARTE
            cc = XlsPartCol
            If cc > 0 Then
                XLSX_Apply_NUMBER_FORMAT(cc, -1)
                ' A non-breaking space (ChrW(160)) is put in front of the trimmed code; VB Trim
                ' removes only ordinary spaces, so it would not strip this prefix.
                XLSX_Document.SetCellValue(XlsRow, cc, ChrW(160) & Trim(CodiceMagaz))
            End If

            'totale (PREZZO*NUM)
            cc = XlsQxPrCol
            If cc > 0 Then
                XLSX_Apply_NUMBER_FORMAT(cc)
                ' The line total is a live formula, so editing price or quantity in the sheet
                ' updates it; with price in D, quantity in E and row 12 it reads =D12*E12.
                XLSX_Document.SetCellValue(XlsRow, cc, "=" & XLS_ColumnName(XlsPriceCol) & CStr(XlsRow) & "*" & XLS_ColumnName(XlsQuantCol) & CStr(XlsRow))
            End If
            'sconto
            cc = XlsScontoCol
            If cc > 0 Then
                XLSX_Apply_NUMBER_FORMAT(cc)
                ' The stored value is the discount as a percentage: a Sconto of 0.65 is written as
                ' 35.
                XLSX_Document.SetCellValue(XlsRow, cc, 100 - Sconto * 100)
            End If
            'NETTO
            'Scelgo la casella di testo corrispondente per i formati excel e per gli arrotondamenti del client
            cc = XlsNettoCol
            If TYPE2_EXCEL_EXPORT Then Casella_Pos = "2" Else Casella_Pos = "1"
            If cc > 0 Then
                XLSX_Apply_NUMBER_FORMAT(cc)
                ' The second export type writes the unrounded net; otherwise the net is wrapped in
                ' ROUND to 1 decimal, or 2 for one user, e.g. a line total of 123.45 with 35 in
                ' the discount column gives 80.2425, shown as 80.2 or 80.24.
                If TYPE2_EXCEL_EXPORT Then
                    F = "=" & XLS_ColumnName(XlsQxPrCol) &
                        CStr(XlsRow) & "*(100-" & XLS_ColumnName(XlsScontoCol) &
                        CStr(XlsRow) & ")/100"
                    XLSX_Apply_NUMBER_FORMAT(cc)
                    XLSX_Document.SetCellValue(XlsRow, cc, F)
                Else
                    'CHANGE ROUND
                    Casella_Pos = "1"
                    If IsUser("MELREMEX") Then Casella_Pos = "2"
                    F = "=ROUND((" &
                        XLS_ColumnName(XlsQxPrCol) & CStr(XlsRow) &
                        "*(100-" & XLS_ColumnName(XlsScontoCol) & CStr(XlsRow) & ")" &
                        "/100),"
                    F &= Casella_Pos & ")"
                    XLSX_Apply_NUMBER_FORMAT(cc)
                    XLSX_Document.SetCellValue(XlsRow, cc, F)
                End If
            End If
        End If

        ' Accessories are counted from 1 to GET_Num_Acc; a count of 0 writes no accessory rows.
        Dim accTot = GET_Num_Acc()
        For CodAcc = 1 To accTot
            ' The record number depends on the accessory scheme: index plus 2 for the new scheme,
            ' a lookup for GARRINIX, otherwise the index itself. It is set even for accessories that
            ' are skipped.
            accesoryIsSelected = AccessoriesCalcs.IsAccSelected(CodAcc)
            If IS_NEW_ACC() Then
                AcsryRecNum = CodAcc + 2
            ElseIf IsUser("GARRINIX") Then
                AcsryRecNum = AccessoriesCalcs.AcsoryRecno(CodAcc)
                ' For GARRINIX every accessory is printed, whatever the selection says.
                accesoryIsSelected = True 'for GARRINIX the ommited accessories are not computed
            Else
                AcsryRecNum = CodAcc
            End If
            If Not accesoryIsSelected Then GoTo NEXT_ACCES
            ' The price goes through the multiplier (skipped for the excluded model types), then
            ' Set_CHANGE, then SetDecimals, in that order, before being used both in the cell and
            ' in the accessory total.
            ValToPrint = CSng(AcsrPrice(CodAcc))
            'NO sconto for MTL & CCN
            If Not IS_MTL() AndAlso Not (IS_CCN() Or IS_CCN_ECM()) Then ValToPrint *= FattPrezzo
            ValToPrint = Set_CHANGE(ValToPrint)
            ValToPrint = SetDecimals(ValToPrint)
            F = accNam(0)
            XLS_PrintLine0(-1, 1, 1)

            'column PARTE
            cc = XlsPartCol
            If cc > 0 Then
                XLSX_Apply_NUMBER_FORMAT(cc, -1)

                'set the string text (PARTE)
                If IsUser("JALRAREL") Then
                    XLSX_Document.SetCellValue(XlsRow, cc, "-")
                Else
                    XLSX_Document.SetCellValue(XlsRow, cc, ChrW(160) & Trim(Get_AccLin("PARTE")))
                End If
            End If

            'column SIGLA
            cc = XlsSiglaCol
            If IS_NEW_ACC() Then
                a = Get_AccLin_NEW("SIGLA")
            ElseIf IsUser("JALRAREL") Then
                a = Get_AccLin("SIGLA_USER")
            ElseIf IsUser("MELREMEX") Then
                a = Get_AccLin("SIGLA_USER")
            ElseIf IsUser("QUAVEVEL") Then
                a = AccLin.SIGLA_USER
            Else
                a = AccLin.SIGLA
            End If
            'CLIENT CUSTOMIZATION
            If IsUser("RENSALIO OEM") Then
                a = Trim(a)
                ' The Mid statement overwrites the first two characters in place, so the length
                ' does not change: HT123 becomes RS123.
                If Left(a, 2) = "HT" Then
                    Mid(a, 1) = "RS"
                End If
            ElseIf IsUser("GARRINIX") Then  'GARRINIX
                a = Trim(a)
                ' Here the three-character prefix becomes four characters, so the code gets
                ' longer: HTA12 becomes SPPC12.
                If Left(a, 3) = "HTA" Then
                    a = "SPPC" & Mid(a, 4)
                End If
            End If

            XLSX_Apply_NUMBER_FORMAT(cc, -1)
            XLSX_Document.SetCellValue(XlsRow, cc, a)
            ' The accessory totals use the same rounded price as the cell; a price of 15.5 with 4
            ' pieces adds 62 to the price total and 4 to the quantity total.
            Tot_accessory_price += CSng(ValToPrint * AccessoriesCalcs.Give_Acc_Pieces(CodAcc))
            Tot_accessory_Quant += AccessoriesCalcs.Give_Acc_Pieces(CodAcc)

            'PREZZO
            cc = XlsPriceCol
            If cc > 0 Then
                XLSX_Apply_NUMBER_FORMAT(cc)
                XLSX_Document.SetCellValue(XlsRow, cc, ValToPrint)
            End If

            'NUM
            cc = XlsQuantCol
            If cc > 0 Then
                XLSX_Apply_NUMBER_FORMAT(cc, 0)
                XLSX_Document.SetCellValue(XlsRow, cc, AccessoriesCalcs.Give_Acc_Pieces(CodAcc))
            End If

            'totale (PREZZO*NUM)
            cc = XlsQxPrCol
            If cc > 0 Then
                XLSX_Apply_NUMBER_FORMAT(cc)
                XLSX_Document.SetCellValue(XlsRow, cc, "=" & XLS_ColumnName(XlsPriceCol) & CStr(XlsRow) & "*" & XLS_ColumnName(XlsQuantCol) & CStr(XlsRow))
            End If
            'sconto
            cc = XlsScontoCol
            If cc > 0 Then
                XLSX_Apply_NUMBER_FORMAT(cc)
                XLSX_Document.SetCellValue(XlsRow, cc, 100 - Sconto * 100)
            End If

            'NETTO
            cc = XlsNettoCol
            If cc > 0 Then
                XLSX_Apply_NUMBER_FORMAT(cc)

                If TYPE2_EXCEL_EXPORT Then
                    F = "=" & XLS_ColumnName(XlsQxPrCol) & CStr(XlsRow) & "*(100-" & XLS_ColumnName(XlsScontoCol) & CStr(XlsRow) & ")/100"
                    XLSX_Apply_NUMBER_FORMAT(cc)
                    XLSX_Document.SetCellValue(XlsRow, cc, F)
                Else
                    'CHANGE 2021
                    Casella_Pos = "1"
                    If IsUser("MELREMEX") Then Casella_Pos = "2"
                    ' Same rounding rule as the model row: 1 decimal by default, 2 for one user.
                    F = "=ROUND(" &
                            "(" & XLS_ColumnName(XlsQxPrCol) & CStr(XlsRow) &
                            "*(100-" & XLS_ColumnName(XlsScontoCol) & CStr(XlsRow) & ")" &
                            "/100)" & ","
                    F &= Casella_Pos & ")"
                    XLSX_Apply_NUMBER_FORMAT(cc)
                    XLSX_Document.SetCellValue(XlsRow, cc, F)
                End If
            End If

' Skipped accessories jump here, so they write no row and add nothing to the totals.
NEXT_ACCES:
        Next
        ' End_Row is the row last written, whether that was the reference line, the model row or
        ' an accessory row.
        End_Row = XlsRow

    End Sub
    ''' <summary>
    ''' Maps the Decimals code to a shared style: -1 plain bordered text, -2 bordered text with a
    ''' medium top border, 0 integer format, and any other value the two-decimal format. These
    ''' styles are built by XLSX_CREATE_STYLES and are Nothing until it has run.
    ''' </summary>
    Private Sub XLSX_Apply_NUMBER_FORMAT(ByVal Col As Integer, Optional ByVal Decimals As Integer = 2)
        'DECIMALS=-1 --->TESTO NO NUMERO (PER PARTE E SIGLA)
        'DECIMALS=-2 --->TESTO NO NUMERO (PER PARTE E SIGLA - BORDI PIU GRANDI OUTLINE)
        Dim SavedStyle As SpreadsheetLight.SLStyle
        If Decimals = -1 Then
            SavedStyle = XLSX_LEFT_TEXT_STYLE_WITH_BORDERS
        ElseIf Decimals = -2 Then
            SavedStyle = XLSX_LEFT_TEXT_STYLE_WITH_BORDERS2
        ElseIf Decimals = 0 Then
            SavedStyle = XLSX_0DECIMAL_STYLE
        Else
            SavedStyle = XLSX_2DECIMAL_STYLE
        End If
        XLSX_Document.SetCellStyle(XlsRow, Col, SavedStyle)
    End Sub
    ''' <summary>
    ''' Creates each shared style only while its field is still Nothing, so repeated calls reuse the
    ''' styles already made for the document.
    ''' </summary>
    Private Sub XLSX_CREATE_STYLES()
        If XLSX_HEADER_STYLE Is Nothing Then
            XLSX_HEADER_STYLE = XLSX_Document.CreateStyle

            XLSX_HEADER_STYLE.SetFont("Calibri", 12)
            XLSX_HEADER_STYLE.Font.FontSize = 12
            XLSX_HEADER_STYLE.Font.Bold = True
            XLSX_HEADER_STYLE.SetHorizontalAlignment(DocumentFormat.OpenXml.Spreadsheet.HorizontalAlignmentValues.Center)
            XLSX_HEADER_STYLE.SetVerticalAlignment(DocumentFormat.OpenXml.Spreadsheet.VerticalAlignmentValues.Center)
            XLSX_SET_BORDERS(XLSX_HEADER_STYLE)
            XLSX_HEADER_STYLE.SetWrapText(True)

            ' The header style uses a solid light cyan fill in addition to the bold centred,
            ' wrapped text.
            XLSX_HEADER_STYLE.Fill.SetPattern(DocumentFormat.OpenXml.Spreadsheet.PatternValues.Solid, Drawing.Color.LightCyan, Drawing.Color.LightCyan)
        End If
        If XLSX_LEFT_TEXT_STYLE_WITHOUT_BORDERS Is Nothing Then
            XLSX_LEFT_TEXT_STYLE_WITHOUT_BORDERS = XLSX_Document.CreateStyle
            XLSX_LEFT_TEXT_STYLE_WITHOUT_BORDERS.SetFont("Calibri", 12)
            XLSX_LEFT_TEXT_STYLE_WITHOUT_BORDERS.Font.Bold = True
            XLSX_LEFT_TEXT_STYLE_WITHOUT_BORDERS.SetVerticalAlignment(DocumentFormat.OpenXml.Spreadsheet.VerticalAlignmentValues.Center)
            XLSX_LEFT_TEXT_STYLE_WITHOUT_BORDERS.SetHorizontalAlignment(DocumentFormat.OpenXml.Spreadsheet.HorizontalAlignmentValues.Left)
            XLSX_LEFT_TEXT_STYLE_WITHOUT_BORDERS.SetWrapText(True)
        End If
        If XLSX_LEFT_TEXT_STYLE_WITH_BORDERS Is Nothing Then
            XLSX_LEFT_TEXT_STYLE_WITH_BORDERS = XLSX_Document.CreateStyle
            XLSX_LEFT_TEXT_STYLE_WITH_BORDERS.SetFont("Calibri", 12)
            XLSX_LEFT_TEXT_STYLE_WITH_BORDERS.Font.Bold = True
            XLSX_LEFT_TEXT_STYLE_WITH_BORDERS.SetVerticalAlignment(DocumentFormat.OpenXml.Spreadsheet.VerticalAlignmentValues.Center)
            XLSX_LEFT_TEXT_STYLE_WITH_BORDERS.SetHorizontalAlignment(DocumentFormat.OpenXml.Spreadsheet.HorizontalAlignmentValues.Left)
            XLSX_LEFT_TEXT_STYLE_WITH_BORDERS.SetWrapText(True)
            XLSX_SET_BORDERS(XLSX_LEFT_TEXT_STYLE_WITH_BORDERS)
        End If
        If XLSX_LEFT_TEXT_STYLE_WITH_BORDERS2 Is Nothing Then
            XLSX_LEFT_TEXT_STYLE_WITH_BORDERS2 = XLSX_Document.CreateStyle
            XLSX_LEFT_TEXT_STYLE_WITH_BORDERS2.SetFont("Calibri", 12)
            XLSX_LEFT_TEXT_STYLE_WITH_BORDERS2.Font.Bold = True
            XLSX_LEFT_TEXT_STYLE_WITH_BORDERS2.SetVerticalAlignment(DocumentFormat.OpenXml.Spreadsheet.VerticalAlignmentValues.Center)
            XLSX_LEFT_TEXT_STYLE_WITH_BORDERS2.SetHorizontalAlignment(DocumentFormat.OpenXml.Spreadsheet.HorizontalAlignmentValues.Left)
            XLSX_LEFT_TEXT_STYLE_WITH_BORDERS2.SetWrapText(True)
            XLSX_SET_BORDERS2(XLSX_LEFT_TEXT_STYLE_WITH_BORDERS2)
        End If
        If XLSX_2DECIMAL_STYLE Is Nothing Then
            XLSX_2DECIMAL_STYLE = XLSX_Document.CreateStyle
            XLSX_2DECIMAL_STYLE.SetFont("Calibri", 12)
            XLSX_2DECIMAL_STYLE.Font.Bold = True
            XLSX_2DECIMAL_STYLE.SetVerticalAlignment(DocumentFormat.OpenXml.Spreadsheet.VerticalAlignmentValues.Center)
            XLSX_2DECIMAL_STYLE.SetHorizontalAlignment(DocumentFormat.OpenXml.Spreadsheet.HorizontalAlignmentValues.Right)
            XLSX_2DECIMAL_STYLE.FormatCode = "0.00"
            ' The clone is taken before any border is set, so the copy gets the medium-top-border
            ' set and the original gets the thin set; the copy is only made when the original is
            ' first created.
            XLSX_2DECIMAL_STYLE2 = XLSX_2DECIMAL_STYLE.Clone()
            XLSX_SET_BORDERS(XLSX_2DECIMAL_STYLE)
            XLSX_SET_BORDERS2(XLSX_2DECIMAL_STYLE2)
        End If
        If XLSX_0DECIMAL_STYLE Is Nothing Then
            XLSX_0DECIMAL_STYLE = XLSX_Document.CreateStyle
            XLSX_0DECIMAL_STYLE.SetFont("Calibri", 12)
            XLSX_0DECIMAL_STYLE.Font.Bold = True
            XLSX_0DECIMAL_STYLE.SetVerticalAlignment(DocumentFormat.OpenXml.Spreadsheet.VerticalAlignmentValues.Center)
            XLSX_0DECIMAL_STYLE.SetHorizontalAlignment(DocumentFormat.OpenXml.Spreadsheet.HorizontalAlignmentValues.Right)
            XLSX_0DECIMAL_STYLE.FormatCode = "0"
            XLSX_SET_BORDERS(XLSX_0DECIMAL_STYLE)
        End If
    End Sub
    ''' <summary>
    ''' Thin dark blue lines on all four sides.
    ''' </summary>
    Private Sub XLSX_SET_BORDERS(ByVal STYLE As SpreadsheetLight.SLStyle)
        With STYLE
            .Border.SetLeftBorder(DocumentFormat.OpenXml.Spreadsheet.BorderStyleValues.Thin, Drawing.Color.DarkBlue)
            .Border.SetTopBorder(DocumentFormat.OpenXml.Spreadsheet.BorderStyleValues.Thin, Drawing.Color.DarkBlue)
            .Border.SetBottomBorder(DocumentFormat.OpenXml.Spreadsheet.BorderStyleValues.Thin, Drawing.Color.DarkBlue)
            .Border.SetRightBorder(DocumentFormat.OpenXml.Spreadsheet.BorderStyleValues.Thin, Drawing.Color.DarkBlue)
        End With
    End Sub
    ''' <summary>
    ''' Same as XLSX_SET_BORDERS except the top edge is medium, used for rows that open a block or
    ''' hold totals.
    ''' </summary>
    Private Sub XLSX_SET_BORDERS2(ByVal STYLE As SpreadsheetLight.SLStyle)
        With STYLE
            .Border.SetLeftBorder(DocumentFormat.OpenXml.Spreadsheet.BorderStyleValues.Thin, Drawing.Color.DarkBlue)
            .Border.SetTopBorder(DocumentFormat.OpenXml.Spreadsheet.BorderStyleValues.Medium, Drawing.Color.DarkBlue)
            .Border.SetBottomBorder(DocumentFormat.OpenXml.Spreadsheet.BorderStyleValues.Thin, Drawing.Color.DarkBlue)
            .Border.SetRightBorder(DocumentFormat.OpenXml.Spreadsheet.BorderStyleValues.Thin, Drawing.Color.DarkBlue)
        End With
    End Sub
    ''' <summary>
    ''' Writes a SUM formula over rows XlsSumFrom to XlsSumTo of one column, so those fields must be
    ''' set before the call; for column H and rows 10 to 25 it gives =SUM(H10:H25). The old style is
    ''' removed and the two-decimal medium-top style is applied.
    ''' </summary>
    Private Sub XLSX_OneTotalVal(ByVal col As Integer)
        Dim ColName As String = XLS_ColumnName(col)
        XLSX_Document.RemoveCellStyle(XlsRow, col)
        XLSX_Document.SetCellStyle(XlsRow, col, XLSX_2DECIMAL_STYLE2)
        XLSX_Document.SetCellValue(XlsRow, col, "=SUM(" & ColName & CStr(XlsSumFrom) & ":" & ColName & CStr(XlsSumTo) & ")")
    End Sub
    ''' <summary>
    ''' Writes the total label line, styles every used column as a block start, then puts SUM
    ''' formulas in the line-total and net columns.
    ''' </summary>
    Private Sub XLSX_TotalLine()
        Dim cc As Short
        F = "TOTALE"
        If IsUser("MELREMEX") Then F = "Order total amount"
        XLS_PrintLine0(-1, 1, 1)
        For cc = CShort(Start_Col) To CShort(End_Col)
            XLSX_Apply_NUMBER_FORMAT(cc, -2)
        Next
        ' These calls come after the styling loop so the two sum cells end up with the numeric
        ' style instead of the text style the loop applied.
        XLSX_OneTotalVal(XlsQxPrCol)
        XLSX_OneTotalVal(XlsNettoCol)
    End Sub
    ''' <summary>
    ''' Adds a new worksheet with the logo and a three-column table of quantity and list price per
    ''' product family, followed by an accessories line, using the totals gathered by XLSX_PrtPrez.
    ''' </summary>
    Private Sub XLSX_SummaryTable()
        Dim cc As Integer
        Dim descrCol As Integer
        Dim fam As Short
        XLSX_Document.AddWorksheet("Summary Table")
        XLSX_InsertLogo()
        ' Row numbering restarts below the logo on the new sheet.
        XlsRow = CShort(XlsRow_after_logo)
        ' The description column is fixed at 6 here, and XLSX_SummaryTable_3 and XLSX_SummaryRow
        ' also start from this shared field.
        XlsDescrCol = 6

        descrCol = XlsDescrCol
        F = "Summary table"
        XLS_PrintLine0(-1, 1, 1)

        cc = descrCol
        F = "Product family"
        XLS_PrintLine0(-1, 1, 1)
        cc += 1
        XLSX_Document.SetCellValue(XlsRow, cc, "Total quantity")
        cc += 1
        XLSX_Document.SetCellValue(XlsRow, cc, "Total List price")

        XLSX_MakeHeaderStyle(descrCol, descrCol + 2)

        ' Families 1 to 25 are scanned; only those with a positive quantity get a row.
        For fam = 1 To 25
            If Tot_fancoil_Quant(fam) > 0 Then
                cc = descrCol
                F = FC(fam).Model
                XLS_PrintLine0(-1, 1, 1)
                XLSX_Apply_NUMBER_FORMAT(cc, -1)

                cc += 1
                XLSX_Apply_NUMBER_FORMAT(cc, 0)
                XLSX_Document.SetCellValue(XlsRow, cc, Tot_fancoil_Quant(fam))
                cc += 1
                XLSX_Apply_NUMBER_FORMAT(cc, 2)
                XLSX_Document.SetCellValue(XlsRow, cc, Tot_fancoil_price(fam))
            End If
        Next

        If Tot_accessory_Quant > 0 Then
            cc = descrCol
            F = "ACCESSORIES"
            XLS_PrintLine0(-1, 1, 1)
            XLSX_Apply_NUMBER_FORMAT(cc, -1)

            cc += 1
            XLSX_Apply_NUMBER_FORMAT(cc, 0)
            XLSX_Document.SetCellValue(XlsRow, cc, Tot_accessory_Quant)
            cc += 1
            XLSX_Apply_NUMBER_FORMAT(cc, 2)
            XLSX_Document.SetCellValue(XlsRow, cc, Tot_accessory_price)
        End If
        ' Fitting happens after all rows are written so the widths account for every family name.
        XLSX_Document.AutoFitColumn(descrCol, descrCol + 2)
    End Sub
    ''' <summary>
    ''' Adds a second summary table two rows below the current row, with each of the three columns
    ''' spread over two merged cells, under a title merged across all six columns.
    ''' </summary>
    Private Sub XLSX_SummaryTable_3()
        Dim cc As Integer
        Dim fam As Short
        Dim v_xlsdescr(25) As String

        XlsRow = CShort(XlsRow + 2)
        cc = XlsDescrCol
        Dim sc = cc + 5
        XLSX_MakeHeaderStyle(cc, sc)
        ' The title spans six columns, matching the three value pairs that XLSX_SummaryRow merges.
        XLSX_Document.MergeWorksheetCells(XlsRow, cc, XlsRow, sc)
        XLSX_Document.SetCellValue(XlsRow, cc, "Summary table")

        ' The last element "tit" marks a heading row, so XLSX_SummaryRow leaves its data styles
        ' off and the header style is applied to that row on the next line.
        XLSX_SummaryRow(New Object() {"Product family", "Total quantity", "Total List price", "tit"})
        XLSX_MakeHeaderStyle(cc, sc)

        ' Labels are set only for these family indexes; any other family with a positive quantity
        ' gets a Nothing label, which XLSX_SummaryRow turns into an empty string.
        v_xlsdescr(1) = "FxAS" 'FFS	
        v_xlsdescr(10) = "FxAE" 'FFE	
        v_xlsdescr(4) = "DFS" 'DFS
        v_xlsdescr(9) = "DFE" 'DFE
        v_xlsdescr(23) = "DFSL"
        v_xlsdescr(24) = "DFEL"

        v_xlsdescr(5) = "CWS"
        v_xlsdescr(13) = "CWE" 'CWE	CWES
        v_xlsdescr(22) = "CWEJ"

        v_xlsdescr(6) = "CFAS" 'CFAS	CFASECM
        v_xlsdescr(11) = "CFAE" 'CFAE	CFAEECM
        v_xlsdescr(12) = "BFS" 'BFES	BFS	
        v_xlsdescr(25) = "BFEL"
        v_xlsdescr(7) = "WFS" 'WFS
        v_xlsdescr(14) = "WFE" 'WFES	WFE

        For fam = 1 To 25
            If Tot_fancoil_Quant(fam) > 0 Then
                XLSX_SummaryRow(New Object() {v_xlsdescr(fam), Tot_fancoil_Quant(fam), Tot_fancoil_price(fam), ""})
            End If
        Next

        If Tot_accessory_Quant > 0 Then
            XLSX_SummaryRow(New Object() {"ACCESSORIES", Tot_accessory_Quant, Tot_accessory_price, ""})
        End If
    End Sub
    ''' <summary>
    ''' Moves to the next row and writes three values into merged column pairs starting at
    ''' XlsDescrCol: pair 1 at columns d and d+1, pair 2 at d+2 and d+3, pair 3 at d+4 and d+5. The
    ''' fourth element only marks heading rows.
    ''' </summary>
    Private Sub XLSX_SummaryRow(ByVal f1() As Object)
        Dim n, m As Short
        XlsRow = CShort(XlsRow + 1)
        Dim cc As Integer = XlsDescrCol
        For n = 0 To 2
            XLSX_Document.MergeWorksheetCells(XlsRow, cc, XlsRow, cc + 1)
            ' A missing value is written as an empty string instead of Nothing.
            If f1(n) Is Nothing Then f1(n) = ""
            If n = 2 AndAlso TypeOf f1(2) Is Single Then XLSX_Apply_NUMBER_FORMAT(cc, 2)
            XLSX_Document.SetCellValue(XlsRow, cc, f1(n))
            cc += 2
        Next
        ' For data rows the pairs get text, integer and two-decimal styles; each pass of the loop
        ' styles one cell in every pair.
        If Not f1(3) = "tit" Then
            cc = XlsDescrCol
            For m = 0 To 1
                XLSX_Document.SetCellStyle(XlsRow, cc + m + 4, XLSX_2DECIMAL_STYLE)
                XLSX_Document.SetCellStyle(XlsRow, cc + m + 2, XLSX_0DECIMAL_STYLE)
                XLSX_Document.SetCellStyle(XlsRow, cc + m, XLSX_LEFT_TEXT_STYLE_WITH_BORDERS)
            Next
        End If
    End Sub
End Module
