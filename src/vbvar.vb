Option Strict Off
Option Explicit On

Imports System.Reflection
Imports System.Drawing.Printing
Imports SpreadsheetLight
Imports SpreadsheetLight.Drawing
Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Drawing
Imports DocumentFormat.OpenXml.Drawing.Pictures
Imports DocumentFormat.OpenXml.Wordprocessing
Imports PdfFileWriter

Partial Module vbvar

    ''' <summary>
    ''' Starts as "*" so that the first load call sees a different sheet name and reads the sheet.
    ''' After that, the sheet is read again only when the sheet name changes.
    ''' </summary>
    Private PREVIOUS_XLS_SHEET_NAME As String = "*"
    ''' <summary>
    ''' Rows read from the accessory sheet, one array of cell strings per row, indexed by the
    ''' Table_Col_* column constants.
    ''' </summary>
    Private Accessory_Strings_From_Sheet()() As String

    'Novacode
    Dim documentDocX As Novacode.DocX
    Dim Page_Net_W, Page_Net_h As Single
    Dim DOCX_Current_Table As Novacode.Table
    Dim DOCX_Current_Paragraph As Novacode.Paragraph
    Dim DOCX_Current_Formatting, DOCX_Formatting_BIG, DOCX_Formatting_NORMAL As Novacode.Formatting
    Dim DOCX_NUM_OF_HEAD_ROWS As Integer = 1
    Dim DOCX_SECTION_TYPE As DOCX_SECTION
    Dim DOCX_TABLE_ROW As Integer
    Dim DOCX_TABS_ALIGN() As Integer
    Dim Tot_fancoil_price(25) As Single
    Dim Tot_accessory_price As Single
    Dim Tot_fancoil_Quant(25) As Integer
    Dim Tot_accessory_Quant As Integer
    Dim DBA_TEXT(2, 3) As String
    Dim DBA_VALS(2, 3, 20) As Single
    Dim DBA_LINE_RQRD, DBA_InOut_LINES_RQRD As Boolean
    Dim DBA_CoilIdx, DBA_Diff As Short

    Dim Tab_Index As Integer
    Public PDFVIEW As PDF_VIEW
    Dim USE_TABS As Boolean
    Dim TabCharPitch As Short
    Dim SelectedUnit As Integer
    Dim NumOfSpeeds As Integer
    Dim LAST_POS_OF_SPEEDS_SAVED, FIRST_POS_OF_SPEEDS_SAVED, SELECTED_POS_OF_SPEEDS_SAVED, NUM_OF_SPEEDS_FILLED As Integer
    Dim FanType As Short
    Dim Esec As Short
    Dim GrigliaSK As String
    Const IndentStart As Short = 0
    Const IndentDelta As Short = 200
    Dim SelFontName, SelFontNameFixed, SelFontNameProp As String
    Dim b, u As String
    Dim ExecCode, ExecSTDCode As String
    Dim QFun, NumUnit, GlycolConcIdx, ExtPressIdx, TrovSpace, NumOfCoils As Short
    Dim a, r, a1, a11, a2, a3, a4, a5, a6, b6, b7, a7 As String
    Dim TCustomer, ModelP, ModelP_short, TAgente, TJob, TOff, TPag As String
    Dim n, F, savf, f1 As String
    Dim Power, COND_WATER, isng, v, ValToPrint As Single
    Dim PREZ_TOT_LIST, PREZ_TOT_NET As Double
    Dim SaveActualPos As Short
    Dim IsCommonDescr As Short
    Dim x_ActualModelName_1speed As String
    Dim AirFlowM3h_1speed, md_1speed, PREZ_1speed As Single
    Dim CodiceMagaz_1speed As String
    Dim Raffdpw_1speed, RaffLAT_1speed, MotorW_1speed, RaffNoiseCriteria_1speed, RaffNoiseR_1speed, RaffPower_1speed, Condensed_water_1speed, RaffPSE_1speed, Raffqw_1speed As Single
    Dim RaffSpeed_1speed As Short
    Dim RaffThrowDistance_1speed, RaffTU_1speed As Single
    Dim DBAp_1speed, DBAp_in_1speed, DBAp_out_1speed, DBAW_1speed, DBAW_out_1speed, DBAW_in_1speed As Single
    Dim Riscdpw_1speed, RiscLAT_1speed, RiscNoiseCriteria_1speed, RiscNoiseR_1speed, RiscPower_1speed, RiscPSE_1speed, Riscqw_1speed As Single
    Dim RiscSpeed_1speed As Short
    Dim RiscThrowDistance_1speed, RiscTU_1speed As Single
    Dim SPEED_NAME_1speed As String
    Dim VOLT_1speed As Single
    Dim Coil As Short
    Dim NumOfSpeeds_Full As Integer
    Dim FunzNam(2) As String
    Dim H_qw(10), H_TU(10), H_dpw(10), H_Power(10), H_Condensed_water(10), H_PSE(10), H_LAT(10) As Single
    Dim H_DBAp(10), H_DBAp_in(10), H_DBAp_out(10), H_DBAW(10), H_DBAW_in(10), H_DBAW_out(10) As Single
    Dim H_MotorW(10), H_NoiseCriteria(10), H_NoiseR(10) As Single
    Dim H_Speed(10) As Short
    Dim H_ThrowDistance(10) As Single
    Dim H_ActualModelName(10) As String
    Dim H_AirFlowM3h(10), H_md(10), H_PREZ(10) As Single
    Dim H_CodiceMagaz(10), H_MODEL_DESCR_BY_EXECUTION(10), H_SPEED_NAME(10) As String
    Dim H_VOLT(10) As Single
    Dim DRAWING_at_Position(200) As Boolean
    Dim Is_First_Page_And_Descr_Printed As Boolean
    Dim i, X, J As Short
    Dim ixx, js, l, SpeedIdx, trov As Short
    Dim Document As PdfDocument
    Dim Contents As PdfContents
    Dim Page As PdfPage
    ''' <summary>
    ''' A4 page size in inches (8.27 x 11.69 is 210 x 297 mm).
    ''' </summary>
    Dim A4_PageHeight As Double = 11.69
    Dim A4_PageWidth As Double = 8.27
    Dim PDF2_Landscape As Boolean = False
    Dim PDF2_DrawStyle As DrawStyle = DrawStyle.Normal
    Dim PDF2_CentralGap As Single = 0.25
    Dim PDF2_start_col, PDF2_end_col As Integer
    Dim PDF2_MERGE_text, PDF2_DIMENSION_text, PDF2_CONNECTION_text, PDF2_CONNECTION2_text As String
    Dim DIMENSIONS_row, CONNECTION_row, CONNECTION2_row As Integer
    Dim tb As String
    Dim DescrWidth As Short
    Dim ArialNormal, ArialBold As PdfFont
    Dim PDF2_FONT As PdfFont
    Dim PDF2_PageHeight As Double
    Dim PDF2_PageWidth As Double
    Dim PDF2_FONT_SIZE As Single
    Dim LeftPrintPos As Single
    Dim TableAreaRight As Single
    Dim IsAccIncl As Short
    Dim ActualModelName_1speed_GARREREL As String
    Dim CodAcc As Short
    Dim SelectedSpeedValue As Short
    Dim LefPack As Short
    Dim COLUMN_SELECTED As Integer
    Dim PDF2_TABLE_BOTTOM_NOTE As String
    Dim WithEvents PDF2_Table As PdfTable
    Dim PDF_JUSTIFY As Boolean
    Dim PDF_X_TABS() As Single
    Dim PDF_TABS_ALIGN() As Integer
    Dim PDF_Page_Num As Short
    Dim PDF_X, x_PDF_Y, PDF_Y_START, PDF_Y_UNDER_HEADER As Single
    Dim box2 As PdfFileWriter.TextBox
    Dim boxes() As PdfFileWriter.TextBox
    Dim PDF2_SECTION_TYPE As PDF2_SECTION
    Dim PDF2_TEXTBOX_INDENT As Single
    Dim SELECTED_COLUMN As Short
    Dim RaffRows_1speed, RiscRows_1speed As Single
    Dim PDF2_PAGE_NUMBER As Integer
    Dim PDF2_2COLUMNS_TEXT As Boolean
    Dim PDF2_TABLE_CENTER_PAGE_WIDTH As Boolean
    Dim Table_Rows_In_Prevoius_pages As Integer
    Dim Table_Closed As Boolean
    Dim CodiceMagaz As String
    Dim MODEL_DESCR_BY_EXECUTION As String
    Dim MODEL_DESCR_BY_EXECUTION_1speed As String
    Dim H_DIMENSION As String
    Dim LastFramNum As Integer
    ''' <summary>
    ''' Declared As Object so that Word is reached by late binding, which Option Strict Off allows
    ''' without a compile-time reference.
    ''' </summary>
    Dim Application, ThisDocument, Selection, rng, tbl, MyTableStyle, WdRng As Object
    Dim ApplyWordBorder As Boolean
    ''' <summary>
    ''' Loads the accessory record for AcsryRecNum into AccLin_MELREMEX, into the new-accessory
    ''' record, or into AccLin, depending on the customer and the product family. Set AcsryRecNum
    ''' before calling.
    ''' </summary>
    Public Sub GetFileAcsry()
        If IsUser("MELREMEX") Then
            GetFileAcsry_MELREMEX(AcsryRecNum)
        ElseIf IsUser("JALRAREL") Then
            GetFileAcsry_MELREMEX(AcsryRecNum)
        ElseIf IS_NEW_ACC() Then
            GetFileAcsry_NEW(AcsryRecNum)
        Else
            ' The remaining customers read the preloaded AccLins table, indexed directly by the
            ' record number.
            AccLin = AccLins(AcsryRecNum)
        End If
    End Sub

    ''' <summary>
    ''' The CodAcc parameter hides the module-level CodAcc inside this function.
    ''' </summary>
    Private Function AcsrPrice(ByRef CodAcc As Short) As Double
        If IsUser("MELREMEX") Then
            AcsrPrice = AcsrPrice_MELREMEX(CodAcc)
        ElseIf IsUser("JALRAREL") Then
            AcsrPrice = AcsrPrice_MELREMEX(CodAcc)
        ElseIf IS_NEW_ACC() Then
            ' New-accessory records sit two places after the accessory code, so code 5 reads
            ' record 7.
            AcsrPrice = AcsrPrice_New(CodAcc + 2)
        ElseIf IsUser("LORMETO") Then
            AcsrPrice = 0
        Else
            If IsUser("GARRINIX") Then
                ' GARRINIX maps the accessory code to a record number through the AcsoryRecno table.
                AcsryRecNum = AcsoryRecno(CodAcc)
            ElseIf IS_NEW_ACC() Then
                AcsryRecNum = CodAcc + 2
            Else
                AcsryRecNum = CodAcc
            End If
            ' Must come after AcsryRecNum is set, because GetFileAcsry loads AccLin from it and
            ' the price lines below read AccLin.
            GetFileAcsry()
            If IsUser("JALRAREL") Then
                If Actual_Texts_Field = 15 Then
                    AcsrPrice = 0
                Else
                    AcsrPrice = DecP(AccLin.PriceJalrarel)
                End If
            ElseIf IsUser("FAIR") Then
                AcsrPrice = DecP(AccLin.prezzo2)
            ElseIf IsUser("RENSANEX") Then
                AcsrPrice = DecP(AccLin.prezzo3)
            ElseIf IsUser("GARREREL") Then
                Dim PrzList As String = ""
                ' GARREREL prices are keyed by part number. A part missing from the list gives "",
                ' and Val turns that into a price of 0.
                If SorteList_PRICES.ContainsKey(AccLin.PARTE) Then
                    PrzList = SorteList_PRICES.Item(AccLin.PARTE)
                End If
                AcsrPrice = Val(PrzList)
            ElseIf IsUser("SYROTOR") Then
                ' With currency code 1, prezzo2 is used; any other currency uses the
                ' SYROTOR-specific price field.
                If CURRENCY_CODE = 1 Then
                    AcsrPrice = DecP(AccLin.prezzo2)
                Else
                    AcsrPrice = DecP(AccLin.Price_SYROTOR_D)
                End If
            Else
                AcsrPrice = DecP(AccLin.Prezzo)
            End If
        End If
    End Function

    ''' <summary>
    ''' The FAIR check comes first, so FAIR with SK or SKECM uses the new accessories. MELREMEX and
    ''' JALRAREL never do, whatever the family.
    ''' </summary>
    Public Function IS_NEW_ACC()
        If IsUser("FAIR") And (IS_SK() Or IS_SKECM()) Then
            IS_NEW_ACC = True
        ElseIf IsUser("MELREMEX") Then
            IS_NEW_ACC = False
        ElseIf IsUser("JALRAREL") Then
            IS_NEW_ACC = False
        ElseIf IS_MTL_ECM() Or IS_CRSL() Or IS_CRSL_ECM() Or IS_SKJECM() Or IS_CFF_ECM() Then
            IS_NEW_ACC = True
        Else
            IS_NEW_ACC = False
        End If
    End Function

    ''' <summary>
    ''' CodeAlso 0 returns only the description. 2 appends part and code, and any other positive
    ''' value appends only the part. The last branch reads AccLin, so the record must already be
    ''' loaded.
    ''' </summary>
    Public Function accNam(ByVal CodeAlso As Short) As String
        If IsUser("MELREMEX") Then
            accNam = accNam_MELREMEX(CodAcc)
        ElseIf IsUser("JALRAREL") Then
            accNam = accNam_JALRAREL(CodAcc)
        ElseIf IS_NEW_ACC() Then
            accNam = accNam_NEW(CodAcc)
        Else
            accNam = Trim(AccLin.DESCR)
            If IsUser("GARRINIX") Then
                Dim Acc_Code As String
                Acc_Code = Trim(AccLin.SIGLA)
                If Left(Acc_Code, 3) = "HTA" Then
                    ' The HTA prefix is shown as SPPC, so "HTA12" becomes "SPPC12".
                    Acc_Code = "SPPC" & Mid(Acc_Code, 4)
                End If
                If CodeAlso > 0 Then
                    If Acc_Code <> "" Then
                        accNam = Acc_Code & ".   " & accNam
                    End If
                End If
            ElseIf IsUser("SYROTOR") Then
                ' "@@" in the description is a placeholder for SIGLA_USER, padded with one space
                ' on each side.
                accNam = accNam.Replace("@@", " " & AccLin.SIGLA_USER & " ")
                Dim PARTE As String
                PARTE = Trim(AccLin.PARTE)
                If PARTE <> "" Then
                    accNam = accNam & " (" & PARTE & ")"
                End If
            ElseIf CodeAlso = 2 Then
                Dim SIGLA As String
                SIGLA = Trim(AccLin.SIGLA)
                If IsUser("RENSALIO OEM") Then
                    If Left(SIGLA, 2) = "HT" Then
                        ' The Mid statement overwrites the first two characters in place and keeps
                        ' the length, so "HT05" becomes "RS05".
                        Mid(SIGLA, 1) = "RS"
                    End If
                End If
                accNam = accNam & " (" & Trim(AccLin.PARTE) & " / " & SIGLA & ")"
            ElseIf CodeAlso > 0 Then
                Dim PARTE As String
                PARTE = Trim(AccLin.PARTE)
                If PARTE <> "" Then
                    accNam = accNam & " (" & PARTE & ")"
                End If
            End If
        End If
    End Function

    Private Sub MELREMEX_LOAD_ACCESSORIES()
        MELREMEX_XLSX_ACC_SHEET_PARMS()
        ' Same sheet as last time, so the cached rows and AcsoryRecno are kept.
        If PREVIOUS_XLS_SHEET_NAME = MELREMEX_XLS_SHEET_NAME Then
        Else
            Accessory_Strings_From_Sheet = WTAB_MELREMEX.MELREMEX_CreateTable(MELREMEX_XLS_SHEET_NAME)
            PREVIOUS_XLS_SHEET_NAME = MELREMEX_XLS_SHEET_NAME
            Dim i As Integer
            For i = 0 To Accessory_Strings_From_Sheet.GetUpperBound(0)
                Dim AcsryRecNum As Integer
                ' The cell text is converted to Integer implicitly. A non-numeric cell raises an
                ' error here, and AcsoryRecno needs at least as many entries as the sheet has
                ' rows.
                AcsryRecNum = Accessory_Strings_From_Sheet(i)(Table_Col_ACC_NUM)
                AcsoryRecno(i) = AcsryRecNum
            Next
        End If
    End Sub

    Private Sub JALRAREL_LOAD_ACCESSORIES()
        JALRAREL_XLSX_ACC_SHEET_PARMS()
        If PREVIOUS_XLS_SHEET_NAME = JALRAREL_XLS_SHEET_NAME Then
        Else
            Accessory_Strings_From_Sheet = A_JALRAREL_MODELS.JALRAREL_CreateTable(JALRAREL_XLS_SHEET_NAME)
            PREVIOUS_XLS_SHEET_NAME = JALRAREL_XLS_SHEET_NAME
            Dim i As Integer
            For i = 0 To Accessory_Strings_From_Sheet.GetUpperBound(0)
                Dim AcsryRecNum As Integer
                AcsryRecNum = Accessory_Strings_From_Sheet(i)(Table_Col_ACC_NUM)
                AcsoryRecno(i) = AcsryRecNum
            Next
        End If
    End Sub

    ''' <summary>
    ''' Finds the first sheet row with this accessory number and looks its price up by the store
    ''' code in that row. An unknown accessory or code gives 0. As a side effect, AccLin_MELREMEX is
    ''' left on the matching row.
    ''' </summary>
    Private Function AcsrPrice_MELREMEX(ByVal CodAcc As Integer) As Double
        Dim i As Integer
        For i = 0 To Accessory_Strings_From_Sheet.GetUpperBound(0)
            Dim AcsryRecNum As Integer
            AcsryRecNum = Accessory_Strings_From_Sheet(i)(Table_Col_ACC_NUM)
            If CodAcc = AcsryRecNum Then
                ' The module-level AcsryRecNum is set because GetFileAcsry reads that field, not
                ' this local.
                PUBLIC_DEFS.AcsryRecNum = CodAcc
                GetFileAcsry()
                Dim Code_SAB As String
                Code_SAB = Accessory_Strings_From_Sheet(i)(Table_Col_MAG_CODE_SAB)
                Dim PrzList As String = ""
                If SorteList_PRICES.ContainsKey(Code_SAB) Then
                    PrzList = SorteList_PRICES.Item(Code_SAB)
                End If
                AcsrPrice_MELREMEX = Val(PrzList)
                Exit Function
            End If
        Next
        AcsrPrice_MELREMEX = 0
    End Function

    Public Function accNam_MELREMEX(ByVal CodeAlso As Short) As String
        Dim result As String = Trim(AccLin_MELREMEX(Table_Col_DESCR))
        If CodeAlso > 0 Then
            Dim AccCode As String
            AccCode = Trim(AccLin_MELREMEX(Table_Col_ALFA_SIGLA_MELREMEX))
            ' Skips the code when it is empty or already in the description, so nothing like
            ' "Valve V3 (V3)" appears.
            If AccCode = "" Or result.Contains(AccCode) Then
            Else
                result = result & " (" & AccCode & ")"
            End If
        End If
        accNam_MELREMEX = result
    End Function

    Public Function accNam_JALRAREL(ByVal CodeAlso As Short) As String
        Dim result As String = Trim(AccLin_MELREMEX(Table_Col_DESCR))
        If CodeAlso > 0 Then
            Dim AccCode As String
            AccCode = Trim(AccLin_MELREMEX(Table_Col_ALFA_SIGLA_JALRAREL))
            If AccCode = "" Or result.Contains(AccCode) Then
            Else
                result = result & " (" & AccCode & ")"
            End If
        End If
        accNam_JALRAREL = result
    End Function

    ''' <summary>
    ''' The first matching row wins. If nothing matches, AccLin_MELREMEX keeps the row loaded
    ''' before.
    ''' </summary>
    Public Sub GetFileAcsry_MELREMEX(ByVal AcsryRecNum As Integer)
        Dim I1 As Integer
        For I1 = 0 To Accessory_Strings_From_Sheet.GetUpperBound(0)
            Dim AcsryRecNum_Found As Integer = Accessory_Strings_From_Sheet(I1)(Table_Col_ACC_NUM)
            If AcsryRecNum = AcsryRecNum_Found Then
                AccLin_MELREMEX = Accessory_Strings_From_Sheet(I1)
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' Reads a field of the current accessory by name. For MELREMEX and JALRAREL, SIGLA and PARTE
    ''' come from the SAB columns. An unknown name returns "".
    ''' </summary>
    Private Function Get_AccLin(ByVal a As String) As String
        If IsUser("MELREMEX") Then
            If a = "SIGLA" Then
                Get_AccLin = AccLin_MELREMEX(Table_Col_ALFA_SIGLA_SAB)
            ElseIf a = "PARTE" Then
                Get_AccLin = AccLin_MELREMEX(Table_Col_MAG_CODE_SAB)
            ElseIf a = "SIGLA_USER" Then
                Get_AccLin = AccLin_MELREMEX(Table_Col_ALFA_SIGLA_MELREMEX)
            Else
                Get_AccLin = ""
            End If
        ElseIf IsUser("JALRAREL") Then
            If a = "SIGLA" Then
                Get_AccLin = AccLin_MELREMEX(Table_Col_ALFA_SIGLA_SAB)
            ElseIf a = "PARTE" Then
                Get_AccLin = AccLin_MELREMEX(Table_Col_MAG_CODE_SAB)
            ElseIf a = "SIGLA_USER" Then
                Get_AccLin = AccLin_MELREMEX(Table_Col_ALFA_SIGLA_JALRAREL)
            Else
                Get_AccLin = ""
            End If
        ElseIf IS_NEW_ACC() Then
            Get_AccLin = Get_AccLin_NEW(a)
        Else
            If a = "SIGLA" Then
                Get_AccLin = AccLin.SIGLA
            ElseIf a = "PARTE" Then
                Get_AccLin = AccLin.PARTE
            ElseIf a = "SIGLA_USER" Then
                Get_AccLin = AccLin.SIGLA_USER
            Else
                Get_AccLin = ""
            End If
        End If
    End Function
    Dim OutType As OUT_TYPE
    Dim TextBox As System.Windows.Forms.RichTextBox
    ''' <summary>
    ''' Runs under On Error Resume Next, so a failing step is skipped and output goes on. Word
    ''' output stops before anything is written when Word is unavailable. ActualPos doubles as the
    ''' loop counter and is restored after the loop. Screen output returns without closing a
    ''' document.
    ''' </summary>
    Public Sub FaiTestoStampa(ByVal Out As OUT_TYPE)
10:     On Error Resume Next
20:
40:     OutType = Out
80:     MyTableStyleName = ""
90:     LastFramNum = 0
100:    SelFontNameFixed = "Lucida Console"
110:    SelFontNameProp = "Arial"
120:    USE_TABS = False
130:    System.Windows.Forms.Application.DoEvents()
140:    Dim RetVal As String
150:    If OutType = OUT_TYPE.rtf_BOX Then
160:        TextBox = OfferShow.Rich_Text
170:    ElseIf OutType = OUT_TYPE.PDF2 Then
190:    ElseIf OutType = OUT_TYPE.DOCX Then
200:        DOCX_START()
210:    Else
240:            Word_VerifyVersion(Application)
250:            If WordUnavailableMsg <> "" Then
260:                MsgBox(WordUnavailableMsg, vbCritical)
270:                Exit Sub
280:            End If
290:            Load_PROGRESS_OF_CALC(False)
300:            RetVal = "...."
310:            Update_PROGRESS_OF_CALC(RetVal)
320:            System.Windows.Forms.Application.DoEvents()
330:            WORD_START_DOC()
350:    End If
370:    SaveActualPos = ActualPos
390:    SelFontName = SelFontNameProp
400:    SelectionFontChangeName()
410:    LinLen = 90
420:    FindIfCommonDescr()
430:    Find_DRAWING_To_Print()
450:    Indent = 0
490:    SelectionIndent()
500:    LefPack = -1
510:    Titolo()
520:    Is_First_Page_And_Descr_Printed = False
530:    For ActualPos = 1 To InOff.NumOfPositions
540:        DoOnePos()
550:    Next ActualPos
560:    ActualPos = SaveActualPos
590:    PrintUserData()
620:    F = "\"
870:    SendPrn()
880:    If OutType = OUT_TYPE.rtf_BOX Then
890:        Exit Sub
900:    Else
910:        If OutType = OUT_TYPE.PDF2 Then
950:            PDF2_END_DOC()
960:        ElseIf OutType = OUT_TYPE.DOCX Then
970:            DOCX_END_DOC()
980:        Else
1000:           WORD_END_DOC()
1010:           Unload_PROGRESS_OF_CALC()
1020:       End If
1030:   End If
    End Sub

    ''' <summary>
    ''' Returns the drawing name with the PELNEDOR prefix and a .jpg extension, or "" for families
    ''' with no drawing. Example: MELREMEX, MTL, mdIdx 6 gives "PELNEDOR.B_Line_size_6_7.jpg".
    ''' </summary>
    Private Function Get_Drawing_File_Name() As String
        Dim NAME As String = ""
        If IsUser("MELREMEX") Then
            If IS_CCN() Or IS_CCN_ECM() Then
                NAME = "CFAS_E"
            ElseIf IS_CVP() Or IS_CVP_ECM() Then
                NAME = "W_Line"
            ElseIf IS_CRSO() Or IS_CRS_ECM() Then
                NAME = "D_Line_3"
            ElseIf IS_MTL() Then
                ' Sizes 1 to 5 share one drawing, and larger sizes use the other.
                If mdIdx <= 5 Then
                    NAME = "B_Line_size_1_5"
                Else
                    NAME = "B_Line_size_6_7"
                End If
            ElseIf IS_MTL_ECM() Then
                NAME = "BFELpdf"
            ElseIf IS_CRC() Or IS_CRC_ECM() Then
                ' For MELREMEX, Esec 1, 2, 3 and 5 give the same drawing; any other Esec gives
                ' none.
                If Esec = 1 Or Esec = 3 Then NAME = "FxAS_E"
                If Esec = 5 Or Esec = 2 Then NAME = "FxAS_E"
            ElseIf IS_CRT() OrElse IS_CRTECM() OrElse IS_CRR() Then
            ElseIf IS_SK() Or IS_SKECM() Then
                ' mdIdx up to 3 uses the 600x600 drawing, and larger sizes use the 800x800 one.
                If mdIdx <= 3 Then
                    NAME = "CWS_E_600x600"
                Else
                    NAME = "CWS_E_800x800"
                End If
            End If
        Else
            NAME = ""
            If (IS_CCN() Or IS_CCN_ECM()) OrElse IS_CRS_ECM() Then
            ElseIf IS_CRSO() Then
                NAME = "Disegno_CRS"
            ElseIf IS_MTL() Then
                NAME = "Disegno_Maestro"
            ElseIf IS_CRC() Then
                ' Esec values outside 1 to 5 leave the name empty, so no drawing is used.
                If Esec = 1 Then NAME = "Disegno_CRC_MV"
                If Esec = 5 Or Esec = 2 Then NAME = "Disegno_CRC_MO-MVB"
                If Esec = 4 Or Esec = 3 Then NAME = "Disegno_CRC_IV-IO"
            ElseIf IS_CRT() OrElse IS_CRTECM() OrElse (IS_CRR() Or IS_CRR_ECM()) OrElse (IS_CFR() Or IS_CFF_ECM()) Then
            ElseIf IS_SKECM() Then
                If mdIdx <= 3 Then
                    NAME = "Disegno_SK_ECM_600"
                Else
                    NAME = "Disegno_SK_ECM_800"
                End If
            ElseIf IS_SK() Then
                If mdIdx <= 3 Then
                    NAME = "Disegno_SK_600"
                Else
                    NAME = "Disegno_SK_800"
                End If
            End If

        End If
        If NAME <> "" Then
            ' This check is reached only for non-MELREMEX customers, whose names were set in the
            ' Else branch above.
            If IsUser("JALRAREL") Then
                Return "PELNEDOR." & NAME & "_JALRAREL.jpg"
            Else
                Return "PELNEDOR." & NAME & ".jpg"
            End If
        Else
            Return ""
        End If
    End Function

    Dim MyTableStyleName As String = ""
    Dim wdStory As Integer = 8
    Dim wdMove As Integer = 0
    Dim wdCollapseEnd As Integer = 0
    Dim objExcel, objWorkbook, objSheet As Object
    Dim XlsRow As Short
    Dim XlsDescrCol, XlsDescrNumOfCols, XlsSiglaCol, XlsPartCol, XlsPriceCol As Integer
    Dim XlsQuantCol, XlsQxPrCol, XlsScontoCol, XlsNettoCol, XlsAddressCol, XlsSumFrom, XlsSumTo As Integer
    Dim XlsRow_after_logo As Integer
    Dim LOGO_FILE_PATH As String
    Dim LOGO_SCALE_FACTOR As Single
    Dim XLSX_Document As SLDocument
    Dim XLSX_LEFT_TEXT_STYLE, XLSX_LEFT_TEXT_STYLE_WITHOUT_BORDERS, XLSX_LEFT_TEXT_STYLE_WITH_BORDERS As SLStyle
    Dim XLSX_LEFT_TEXT_STYLE_WITH_BORDERS2, XLSX_HEADER_STYLE, XLSX_2DECIMAL_STYLE, XLSX_2DECIMAL_STYLE2, XLSX_0DECIMAL_STYLE As SLStyle
    Dim Excel_Format As Excel_Formats
    Dim Start_Col As Integer
    Dim End_Col As Integer
    Dim Start_Row As Integer
    Dim End_Row As Integer


    Private Property PDF_Y() As Single
        Get
            Return x_PDF_Y
        End Get
        Set(ByVal value As Single)
            x_PDF_Y = value
        End Set
    End Property

    Private Property ActualModelName_1speed() As String
        Get
            Return x_ActualModelName_1speed
        End Get
        Set(ByVal value As String)
            x_ActualModelName_1speed = value
        End Set
    End Property

    ' Splits u into the caption F and the format u (ab.SplitNameAndCode).
    Private Sub Split_Text()
        Call New ab().SplitNameAndCode()
    End Sub

    Private Sub SendPrn()
        Throw New NotImplementedException()
    End Sub

    Private Sub PrintAll()
        Throw New NotImplementedException()
    End Sub

    Private Sub Print2()
        Throw New NotImplementedException()
    End Sub

    Private Sub PrtOpDat()
        Throw New NotImplementedException()
    End Sub

    Private Sub PrtOneDescr()
        Throw New NotImplementedException()
    End Sub

    Private Sub ModelDescr()
        Throw New NotImplementedException()
    End Sub

    Private Sub ModelDescrQuavevel()
        Throw New NotImplementedException()
    End Sub

    Private Sub ModelDescr2()
        Throw New NotImplementedException()
    End Sub

    Private Sub TYPE_OFFERED_PRODUCT_LINE()
        Throw New NotImplementedException()
    End Sub

    Private Sub Insert_Separation_Line()
        Throw New NotImplementedException()
    End Sub

    Private Sub WRAP_TEXT()
        Throw New NotImplementedException()
    End Sub

    Private Sub SelectionFontChangeName()
        Throw New NotImplementedException()
    End Sub

    Private Sub SelectionIndent()
        Throw New NotImplementedException()
    End Sub

    Private Sub FindIfCommonDescr()
        Throw New NotImplementedException()
    End Sub

    Private Sub Find_DRAWING_To_Print()
        Throw New NotImplementedException()
    End Sub

    Private Sub PrintUserData()
        Throw New NotImplementedException()
    End Sub

    Private Sub SetDataOfOnePos()
        Throw New NotImplementedException()
    End Sub

    Private Sub SetDataOfOneSpeed()
        Throw New NotImplementedException()
    End Sub

    Private Sub TRASFDATA()
        Throw New NotImplementedException()
    End Sub

    Private Sub SetVarOneSpeed()
        Throw New NotImplementedException()
    End Sub

    Private Sub GiveAirFlow()
        Throw New NotImplementedException()
    End Sub

    Private Sub PDF2_Add_Picture()
        Throw New NotImplementedException()
    End Sub

    Private Sub PDF2_PAGE_BREAK()
        Throw New NotImplementedException()
    End Sub

    Private Sub PDF2_Commit_TextBox()
        Throw New NotImplementedException()
    End Sub

    Private Sub PDF2_CREATE_TEXTBOX()
        Throw New NotImplementedException()
    End Sub

    Private Sub PDF2_Create_TABLE()
        Throw New NotImplementedException()
    End Sub

    Private Sub PDF2_Table_Draw_Row()
        Throw New NotImplementedException()
    End Sub

    Private Sub PDF2_END_DOC()
        Throw New NotImplementedException()
    End Sub

    Private Sub PDF2_PrtPrez()
        Throw New NotImplementedException()
    End Sub

    Private Sub PDF2_PrintDatiTec()
        Throw New NotImplementedException()
    End Sub

    Private Sub DOCX_START()
        Throw New NotImplementedException()
    End Sub

    Private Sub DOCX_END_DOC()
        Throw New NotImplementedException()
    End Sub

    Private Sub DOCX_Add_Picture()
        Throw New NotImplementedException()
    End Sub

    Private Sub DOCX_PAGE_BREAK()
        Throw New NotImplementedException()
    End Sub

    Private Sub DOCX_REFINE_TABLE()
        Throw New NotImplementedException()
    End Sub

    Private Sub DOCX_PrtPrez()
        Throw New NotImplementedException()
    End Sub

    Private Sub DOCX_PrintDatiTec()
        Throw New NotImplementedException()
    End Sub

    Private Sub PRINT_TABLE_ROW(ByVal Text As String, ByVal NumOfCols As Integer)
        Throw New NotImplementedException()
    End Sub

    Private Sub SetTabStops_RTFBox(ByVal ParamArray TabPos() As Single)
        Throw New NotImplementedException()
    End Sub

    Private Sub SelectionFontBold(ByVal Bold As Boolean)
        Throw New NotImplementedException()
    End Sub

    Private Sub Give_Connections(ByRef Caption As String, ByRef Text As String, ByRef Caption_R As String, ByRef Text_R As String)
        Throw New NotImplementedException()
    End Sub

    Private Sub PDF2_SET_TABLE_COLUMNS(ByVal Cols() As Single, ByVal Align() As Integer)
        Throw New NotImplementedException()
    End Sub

    Private Sub DOCX_TypeText(ByVal Text As String)
        Throw New NotImplementedException()
    End Sub

    Private Function SCELTA() As Boolean
        Throw New NotImplementedException()
    End Function

    Private Function EXT_PRESS_VAL() As Single
        Throw New NotImplementedException()
    End Function

    Private Function Speed_Range_Names_in_input_2(ByVal Short_Names As Boolean) As String
        Throw New NotImplementedException()
    End Function
End Module
