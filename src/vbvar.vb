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
            accNam = accNam_MELREMEX(CodeAlso)
        ElseIf IsUser("JALRAREL") Then
            accNam = accNam_JALRAREL(CodeAlso)
        ElseIf IS_NEW_ACC() Then
            accNam = accNam_NEW(CodeAlso)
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

    ' Splits u into the caption F and the format u (CaptionText.SplitNameAndCode).
    Private Sub Split_Text()
        Call New CaptionText().SplitNameAndCode()
    End Sub

    ' ==== Text output core ====
    ' The offer is written as text lines: SendPrn sends F, where each "\" ends a line and, with
    ' USE_TABS, each vbTab moves to the next tab stop or table column. Tab stops and column widths
    ' count characters of a LinLen (90) character line; PDF places are inches from the bottom left
    ' of an A4 page. The rtf_BOX output goes to OfferShow's rich text box, the Word outputs to the
    ' Word selection, PDF2 to lines, text boxes (PDF2_SECTION.Box_AddText) or table rows
    ' (Table_Box_AddText) of Document, DOCX to paragraphs or table rows (Simple_Text_With_Tabs)
    ' of documentDocX.

    ''' <summary>PDF2 line or PDF2/DOCX table row sent but not yet ended by "\".</summary>
    Dim OUT_LINE As String = ""
    Dim RTF_BOLD As Boolean
    ''' <summary>Tab stops of the rich text box in pixels (SetTabStops_RTFBox).</summary>
    Dim RTF_TABS() As Integer
    ''' <summary>Saved speed column (Values_For_Proj_Saving) held at each index of the H_ arrays.</summary>
    Dim H_Col(10) As Integer
    ''' <summary>Page margin of the PDF, inches.</summary>
    Const PDF2_MARGIN As Single = 0.6

    Private Sub SendPrn()
        Dim Parts() As String = Split(F, "\")
        For k As Integer = 0 To Parts.Length - 1
            If k > 0 Then OUT_END_LINE()
            Dim T As String = Parts(k)
            ' A leading "!" marks a heading in the texts; it is not printed.
            If T.StartsWith("!") AndAlso OUT_LINE = "" Then T = T.Substring(1)
            If Not USE_TABS Then T = T.Replace(vbTab, " ")
            If T <> "" Then OUT_TEXT(T)
        Next
    End Sub

    Private Sub OUT_TEXT(ByVal T As String)
        Select Case OutType
            Case OUT_TYPE.rtf_BOX
                With TextBox
                    .SelectionStart = .TextLength
                    .SelectionLength = 0
                    .SelectionFont = New System.Drawing.Font(SelFontName, .Font.Size, If(RTF_BOLD, System.Drawing.FontStyle.Bold, System.Drawing.FontStyle.Regular), .Font.Unit)
                    .SelectionIndent = Indent \ 15
                    If RTF_TABS IsNot Nothing Then .SelectionTabs = RTF_TABS
                    .SelectedText = T
                End With
            Case OUT_TYPE.MS_WORD_VISIB, OUT_TYPE.MS_WORD_INVISIB
                Selection.TypeText(T)
            Case OUT_TYPE.PDF2
                If PDF2_SECTION_TYPE = PDF2_SECTION.Box_AddText Then
                    If box2 Is Nothing Then PDF2_CREATE_TEXTBOX()
                    box2.AddText(PDF2_FONT, PDF2_FONT_SIZE, PDF2_DrawStyle, T)
                Else
                    OUT_LINE &= T
                End If
            Case OUT_TYPE.DOCX
                If DOCX_SECTION_TYPE = DOCX_SECTION.Simple_Text_With_Tabs Then
                    OUT_LINE &= T
                Else
                    DOCX_Current_Paragraph.InsertText(T, False, DOCX_Current_Formatting)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Ends the current line: a new line or paragraph, or the line kept in OUT_LINE drawn on the PDF
    ''' page or written as a table row (its tab-separated cells). Empty table rows are skipped.
    ''' </summary>
    Private Sub OUT_END_LINE()
        Select Case OutType
            Case OUT_TYPE.rtf_BOX
                OUT_TEXT(vbLf)
            Case OUT_TYPE.MS_WORD_VISIB, OUT_TYPE.MS_WORD_INVISIB
                Selection.TypeParagraph()
            Case OUT_TYPE.PDF2
                If PDF2_SECTION_TYPE = PDF2_SECTION.Box_AddText Then
                    OUT_TEXT(vbLf)
                ElseIf PDF2_SECTION_TYPE = PDF2_SECTION.Table_Box_AddText AndAlso PDF2_Table IsNot Nothing Then
                    If OUT_LINE <> "" Then
                        Dim Cells() As String = OUT_LINE.Split(CChar(vbTab))
                        For c As Integer = 0 To System.Math.Min(Cells.Length, PDF_X_TABS.Length) - 1
                            PDF2_Table.Cell(c).Value = Cells(c)
                        Next
                        PDF2_Table_Draw_Row()
                    End If
                Else
                    PDF2_DRAW_LINE(OUT_LINE)
                End If
                OUT_LINE = ""
            Case OUT_TYPE.DOCX
                If DOCX_SECTION_TYPE = DOCX_SECTION.Simple_Text_With_Tabs Then
                    If OUT_LINE <> "" Then DOCX_TypeText(OUT_LINE)
                Else
                    DOCX_Current_Paragraph = documentDocX.InsertParagraph()
                End If
                OUT_LINE = ""
        End Select
    End Sub

    ''' <summary>
    ''' Prints text frame X whole. With Paragraf set (-1) its lines flow as one paragraph after an
    ''' empty line, otherwise each line is a line of its own. Paragraf is cleared afterwards.
    ''' </summary>
    Private Sub PrintAll()
        FrameParm(X)
        Dim Lines As New List(Of String)
        Do While TextsActualPos <= StartOfNextTextGrup
            Lines.Add(Trim(FramLin()))
        Loop
        If Lines.Count > 0 Then
            If Paragraf <> 0 Then
                F = "\" & String.Join(" ", Lines) & "\"
            Else
                F = String.Join("\", Lines) & "\"
            End If
            SendPrn()
        End If
        Paragraf = 0
    End Sub

    ''' <summary>
    ''' Prints ValToPrint in the format u: after a tab in tables (USE_TABS), else between spaces
    ''' inside a sentence, e.g. "Required capacity:" " 1234 " "W".
    ''' </summary>
    Private Sub Print2()
        Dim V As String = Trim(Strings.Format(ValToPrint, u))
        If USE_TABS Then F = vbTab & V Else F = " " & V & " "
        SendPrn()
    End Sub

    ''' <summary>
    ''' Prints the operating data of function Fun (2 cooling, 1 heating) for the shown speeds. Word
    ''' has its own tables for one, up to three and more speeds; the other outputs get one table with
    ''' the rows of text frame 94.
    ''' </summary>
    Private Sub PrtOpDat()
        SetVarOneSpeed()
        For S As Integer = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
            LoadSpeed(H_Col(S), S)
        Next
        If OutType = OUT_TYPE.MS_WORD_VISIB Or OutType = OUT_TYPE.MS_WORD_INVISIB Then
            If NumOfSpeeds <= 1 Then
                WORD_PrtOpDat1Speed()
            ElseIf NumOfSpeeds <= 3 Then
                ' Its speed row takes the caption in F: the second line of its frame.
                FrameParm(84)
                FramLin()
                F = OpLin()
                WORD_PrtOpDat3Speed()
            Else
                WORD_PrtOpDat6Speed()
            End If
            Exit Sub
        End If
        FrameParm(94)
        TABLE_START(OpLin() & " " & FunzNam(Fun), SPEED_WIDTHS(38), SPEED_ALIGN())
        TAB_ROW(OpLin(), Function(s) H_SPEED_NAME(s))
        Dim Cap As String = OpLin()
        If IS_CRS_ECM() Then TAB_ROW(Cap, Function(s) Strings.Format(DecP(H_SPEED_NAME(s)), "0.0"))
        Cap = OpLin()
        Dim Press As Single = EXT_PRESS_VAL()
        If ExtPressIdx > 0 Then TAB_ROW(Cap, Function(s) Strings.Format(Press, "0"))
        TAB_ROW(OpLin(), Function(s) Strings.Format(TS, "0.0"))
        Cap = OpLin()
        If Fun = FUN_COOLING AndAlso IsAirRh Then TAB_ROW(Cap, Function(s) Strings.Format(inp(ActualPos).UR1, "0"))
        Cap = OpLin()
        If Fun = FUN_COOLING AndAlso IsAirTh Then TAB_ROW(Cap, Function(s) Strings.Format(inp(ActualPos).TH, "0.0"))
        TAB_ROW(OpLin(), Function(s) Strings.Format(TE, "0.0"))
        TAB_ROW(OpLin(), Function(s) Strings.Format(H_TU(s), "0.0"))
        TAB_ROW(OpLin(), Function(s) Strings.Format(H_qw(s), "0.000"))
        Cap = OpLin()
        If Fun = FUN_COOLING Then TAB_ROW(Cap, Function(s) Strings.Format(H_Power(s), "0"))
        Cap = OpLin()
        If Fun = FUN_COOLING Then TAB_ROW(Cap, Function(s) Strings.Format(H_PSE(s), "0"))
        Cap = OpLin()
        If Fun <> FUN_COOLING Then TAB_ROW(Cap, Function(s) Strings.Format(H_Power(s), "0"))
        TAB_ROW(OpLin(), Function(s) Strings.Format(H_dpw(s), "0.0"))
        Cap = OpLin()
        Dim Cap2 As String = OpLin()
        ' The second glycol text is for the indexes above 9, as in the Word tables.
        If GlycolConcIdx > 9 Then Cap = Cap2
        If GlycolConcIdx > 0 Then TAB_ROW(Cap, Function(s) Strings.Format(GlycolConc_from_Index(GlycolConcIdx), "0"))
        TAB_ROW(OpLin(), Function(s) Strings.Format(H_LAT(s), "0.0"))
        TABLE_END()
    End Sub

    ''' <summary>The next frame line as a caption: colons and "\" out, spaces single.</summary>
    Private Function OpLin() As String
        F = FramLin()
        Call New CaptionText().NormalizeName()
        Return F
    End Function

    ''' <summary>Column widths of a table with a caption column and one column per shown speed.</summary>
    Private Function SPEED_WIDTHS(ByVal CaptionWidth As Single) As Single()
        Dim W(LAST_POS_OF_SPEEDS_SAVED - FIRST_POS_OF_SPEEDS_SAVED + 1) As Single
        For k As Integer = 1 To W.Length - 1
            W(k) = 10
        Next
        W(0) = CaptionWidth
        Return W
    End Function

    Private Function SPEED_ALIGN() As Integer()
        Dim A(LAST_POS_OF_SPEEDS_SAVED - FIRST_POS_OF_SPEEDS_SAVED + 1) As Integer
        A(0) = -1
        Return A
    End Function

    ''' <summary>One table row: the caption, then Value(SpeedIdx) for each shown speed.</summary>
    Private Sub TAB_ROW(ByVal Caption As String, ByVal Value As Func(Of Integer, String))
        Dim Row As String = Caption
        For S As Integer = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
            SpeedIdx = S
            Row &= vbTab & Value(S)
        Next
        F = Row & "\"
        SendPrn()
    End Sub

    ''' <summary>
    ''' Opens a table under the bold line Title: Widths are the column widths in characters (tab
    ''' stops on screen, shares of the width in PDF and DOCX) and Align their alignment (-1 left, 0
    ''' centre, 1 right). Its rows are tab-separated lines sent with SendPrn; TABLE_END closes it.
    ''' </summary>
    Private Sub TABLE_START(ByVal Title As String, ByVal Widths() As Single, ByVal Align() As Integer)
        If OutType = OUT_TYPE.PDF2 Then
            PDF2_Commit_TextBox()
            ' The title does not stay alone at the foot of a page.
            If PDF_Y < 2.3 Then PDF2_PAGE_BREAK()
        End If
        PDF2_SECTION_TYPE = PDF2_SECTION.Simple_Text
        If OutType = OUT_TYPE.DOCX Then DOCX_SECTION_TYPE = DOCX_SECTION.Simple_Text
        USE_TABS = False
        F = "\"
        SendPrn()
        SelectionFontBold(True)
        F = Title.Replace("\", "") & "\"
        SendPrn()
        SelectionFontBold(False)
        USE_TABS = True
        If OutType = OUT_TYPE.PDF2 Then
            PDF2_SECTION_TYPE = PDF2_SECTION.Table_Box_AddText
            PDF2_SET_TABLE_COLUMNS(Widths, Align)
            PDF2_Create_TABLE()
        ElseIf OutType = OUT_TYPE.DOCX Then
            DOCX_SECTION_TYPE = DOCX_SECTION.Simple_Text_With_Tabs
            DOCX_TABS_ALIGN = Align
            DOCX_Current_Table = DOCX_Current_Paragraph.InsertTableAfterSelf(1, Widths.Length)
            DOCX_Current_Table.SetWidths(Widths)
            DOCX_Current_Table.Design = Novacode.TableDesign.TableGrid
            DOCX_TABLE_ROW = 0
        Else
            Dim Stops(Widths.Length - 2) As Single
            For k As Integer = 0 To Stops.Length - 1
                Stops(k) = If(k = 0, 0, Stops(k - 1)) + Widths(k)
            Next
            SetTabStops_RTFBox(Stops)
        End If
    End Sub

    Private Sub TABLE_END()
        If OutType = OUT_TYPE.PDF2 Then
            Table_Closed = True
            PDF2_Table.Close()
            PDF2_Table = Nothing
            PDF2_SECTION_TYPE = PDF2_SECTION.Simple_Text
        ElseIf OutType = OUT_TYPE.DOCX Then
            DOCX_Current_Table.AutoFit = Novacode.AutoFit.Window
            DOCX_REFINE_TABLE()
        End If
        USE_TABS = False
    End Sub

    ''' <summary>
    ''' Prints the description texts of the unit's coils ("termic surfaces"): text frame 22 for one
    ''' coil (2-pipe units), 23 for two coils (4-pipe units).
    ''' </summary>
    Private Sub PrtOneDescr()
        X = If(NumOfCoils > 1, 23, 22)
        Paragraf = -1
        PrintAll()
    End Sub

    ''' <summary>
    ''' The unit lines of PrintModel: after its two lines, text frame 30 holds the unit's kind and
    ''' its one-coil and two-coil descriptions (ModelDescr2). Prints, bold, "quantity x description
    ''' model version", then the description of the execution where there is one.
    ''' </summary>
    Private Sub ModelDescr()
        F = FramLin()
        a1 = FramLin()
        a2 = FramLin()
        ModelDescr2()
        Dim Descr As String = F
        Give_MODEL_DESCR_BY_EXECUTION()
        SelectionFontBold(True)
        F = Strings.Format(NumUnit, "0") & " x " & Trim(Descr & " " & MODEL_NAME_TO_PREZ()) & "\"
        SendPrn()
        SelectionFontBold(False)
        If Trim(MODEL_DESCR_BY_EXECUTION) <> "" Then
            F = Trim(MODEL_DESCR_BY_EXECUTION) & "\"
            SendPrn()
        End If
    End Sub

    ''' <summary>QUAVEVEL's unit line: quantity and model only (its xlsx has no description either).</summary>
    Private Sub ModelDescrQuavevel()
        F = FramLin()
        a1 = FramLin()
        a2 = FramLin()
        F = Strings.Format(NumUnit, "0") & " x " & ModelP & "\"
        SendPrn()
    End Sub

    ''' <summary>
    ''' Makes F the unit's description from the frame 30 texts in F (kind), a1 (one coil) and a2
    ''' (two coils), after the position's number of coils.
    ''' </summary>
    Private Sub ModelDescr2()
        F = Trim(F.TrimStart("!"c) & " " & If(NumOfCoils > 1, a2, a1).TrimStart("!"c))
    End Sub

    ''' <summary>Heading of the description: the name of the position's series, bold.</summary>
    Private Sub TYPE_OFFERED_PRODUCT_LINE()
        F = "\"
        SendPrn()
        SelectionFontBold(True)
        F = Trim(FC(FanType).Model) & "\"
        SendPrn()
        SelectionFontBold(False)
    End Sub

    ''' <summary>A line across the page under the offer header (none in DOCX, whose header is a table).</summary>
    Private Sub Insert_Separation_Line()
        If OutType = OUT_TYPE.PDF2 Then
            Contents.SetLineWidth(0.01)
            Contents.DrawRectangle(PDF_X, PDF_Y - 0.05, PDF2_PageWidth - 2 * PDF_X, 0, PaintOp.Stroke)
            PDF_Y -= 0.15
        ElseIf OutType <> OUT_TYPE.DOCX Then
            Dim SaveTabs As Boolean = USE_TABS
            USE_TABS = False
            F = New String("_"c, LinLen) & "\"
            SendPrn()
            USE_TABS = SaveTabs
        End If
    End Sub

    ''' <summary>
    ''' Sends F as the description column of a price row (PrtPrez): cut at spaces into lines of at
    ''' most DescrWidth characters, the last one followed by a tab to the price columns.
    ''' </summary>
    Private Sub WRAP_TEXT()
        Dim Rest As String = Trim(F)
        Do While Len(Rest) > DescrWidth
            Dim Cut As Integer = InStrRev(Rest, " ", DescrWidth + 1)
            If Cut <= 1 Then Cut = DescrWidth + 1
            F = RTrim(Left(Rest, Cut - 1)) & "\"
            SendPrn()
            Rest = Trim(Mid(Rest, Cut))
        Loop
        F = Rest & vbTab
        SendPrn()
    End Sub

    ''' <summary>
    ''' One row of the technical data table on screen (PrintDatiTec): Text is the caption followed
    ''' by NumOfCols column values, all separated by spaces; the caption goes in the first column.
    ''' </summary>
    Private Sub PRINT_TABLE_ROW(ByVal Text As String, ByVal NumOfCols As Integer)
        Dim Words() As String = Text.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        Dim First As Integer = System.Math.Max(0, Words.Length - NumOfCols)
        F = String.Join(" ", Words, 0, First)
        For k As Integer = First To Words.Length - 1
            F &= vbTab & Words(k)
        Next
        SendPrn()
    End Sub

    ''' <summary>Sets the tab stops of the rich text box, in characters from the left margin.</summary>
    Private Sub SetTabStops_RTFBox(ByVal ParamArray TabPos() As Single)
        If OutType <> OUT_TYPE.rtf_BOX Then Exit Sub
        Dim CharWidth As Single = System.Windows.Forms.TextRenderer.MeasureText("0000000000", TextBox.Font).Width / 10.0F
        RTF_TABS = Array.ConvertAll(TabPos, Function(p) CInt(p * CharWidth))
    End Sub

    Private Sub SelectionFontChangeName()
        If OutType = OUT_TYPE.MS_WORD_VISIB Or OutType = OUT_TYPE.MS_WORD_INVISIB Then
            Selection.Font.Name = SelFontName
        ElseIf OutType = OUT_TYPE.DOCX Then
            DOCX_Current_Formatting.FontFamily = SelFontName
        End If
    End Sub

    ''' <summary>Sets the left indent (Indent, in twips) of the text that follows.</summary>
    Private Sub SelectionIndent()
        If OutType = OUT_TYPE.MS_WORD_VISIB Or OutType = OUT_TYPE.MS_WORD_INVISIB Then
            Selection.ParagraphFormat.LeftIndent = Indent / 20
        ElseIf OutType = OUT_TYPE.PDF2 Then
            PDF2_TEXTBOX_INDENT = Indent / 1440
        End If
    End Sub

    Private Sub SelectionFontBold(ByVal Bold As Boolean)
        Select Case OutType
            Case OUT_TYPE.rtf_BOX
                RTF_BOLD = Bold
            Case OUT_TYPE.MS_WORD_VISIB, OUT_TYPE.MS_WORD_INVISIB
                Selection.Font.Bold = Bold
            Case OUT_TYPE.PDF2
                PDF2_FONT = If(Bold, ArialBold, ArialNormal)
            Case OUT_TYPE.DOCX
                DOCX_Current_Formatting.Bold = Bold
        End Select
    End Sub

    ''' <summary>
    ''' IsCommonDescr is -1 when all positions are of one series and coil count, so the description is
    ''' printed once before the first position; 0 prints it with each position.
    ''' </summary>
    Private Sub FindIfCommonDescr()
        IsCommonDescr = -1
        For p As Integer = 2 To InOff.NumOfPositions
            If inp(p).FanType <> inp(1).FanType OrElse inp(p).NumOfCoils <> inp(1).NumOfCoils Then IsCommonDescr = 0
        Next
    End Sub

    ''' <summary>
    ''' DRAWING_at_Position(p) is True for the first position of each unit drawing
    ''' (Get_Drawing_File_Name) when drawings are to be printed (InOff.StampoDISE).
    ''' </summary>
    Private Sub Find_DRAWING_To_Print()
        Dim SavePos As Short = ActualPos, SaveMd As Short = mdIdx, SaveEsec As Short = Esec
        Dim Seen As New List(Of String)
        For p As Short = 1 To InOff.NumOfPositions
            ActualPos = p
            mdIdx = inp(p).mdIdx
            Esec = inp(p).Esecuz
            Dim Name As String = Get_Drawing_File_Name()
            DRAWING_at_Position(p) = InOff.StampoDISE <> 0 AndAlso Name <> "" AndAlso Not Seen.Contains(Name)
            Seen.Add(Name)
        Next
        ActualPos = SavePos
        mdIdx = SaveMd
        Esec = SaveEsec
    End Sub

    ''' <summary>The user's address block after the positions, when the settings ask for it.</summary>
    Private Sub PrintUserData()
        If Not NotDLL.My_Settings.PrintUserData Then Exit Sub
        If OutType = OUT_TYPE.PDF2 Then PDF2_Commit_TextBox()
        PDF2_SECTION_TYPE = PDF2_SECTION.Simple_Text
        If OutType = OUT_TYPE.DOCX Then DOCX_SECTION_TYPE = DOCX_SECTION.Simple_Text
        USE_TABS = False
        FrameParm(97)
        With NotDLL.My_Settings
            F = "\\" & FramLin() & "\\" & .Nome & " " & .Cognome & "\" & .Societa & "\" & .Indirizzo & "\" &
                .CAP & " " & .Citta & " (" & .Provincia & ")\" & .Stato & "\Tel. " & .Telefono & " - Fax " & .Fax &
                "\e-mail: " & .Email & "\"
        End With
        SendPrn()
    End Sub

    ' ==== Position and speed data ====
    ' A position is inp(ActualPos) with its saved speeds Values_For_Proj_Saving(ActualPos, 1..20)
    ' as SaveSele.SaveSelection leaves them: columns of one speed each, empty model name = unused.
    ' The chosen speed goes to the *_1speed fields (calculation units), the shown speeds to the
    ' H_ arrays from index 1 (output units: l/s, W, kPa), for function Fun.

    ''' <summary>
    ''' Loads position ActualPos for printing: its input into the module fields, the accessory sheet
    ''' of its series, and its speeds: the chosen one, or all saved ones for the ranges of several
    ''' speeds (as XLS_SetDataOfOnePos, which calls this first).
    ''' </summary>
    Private Sub SetDataOfOnePos()
        With inp(ActualPos)
            FanType = .FanType
            Esec = .Esecuz
            QFun = .QualiFun
            NumUnit = .NumUnit
            GlycolConcIdx = .GlycolConcIdx
            ExtPressIdx = .ExtPressIdx
            NumOfCoils = .NumOfCoils
            SelectedUnit = .SelectedUnit
            mdIdx = .mdIdx
            CoilType = .CoilType
            IsAirRh = (.AirDat = 1)
            IsAirTh = (.AirDat = 2)
            Selected_Speed_Range = .speed
        End With
        ' The output unit factors, as AskOperData2 sets them, when no operating data page ran.
        If F3600 = 0 Then
            F860 = 1 : F10 = 1 : F3600 = 1
            If UniMis Then F3600 = 3600 : F10 = 9.81 : F860 = 0.86
        End If
        Def_Params_Of_Speed_Input()
        If SCELTA() Then
            SetDataOfOneSpeed()
        ElseIf Selected_Speed_Range = InpPosSpeed_3Standard Or Selected_Speed_Range = InpPosSpeed_5Standard Or inp(ActualPos).ResaMax = -3 Or Selected_Speed_Range = InpPosSpeed_ALL Or Selected_Speed_Range = InpPosSpeed_1_TO_10V Then
            TRASFDATA()
        Else
            SetDataOfOneSpeed()
        End If
        If IsUser("MELREMEX") Then
            MELREMEX_LOAD_ACCESSORIES()
        ElseIf IsUser("JALRAREL") Then
            JALRAREL_LOAD_ACCESSORIES()
        ElseIf IS_NEW_ACC() Then
            NEW_LOAD_ACCESSORIES()
        End If
    End Sub

    ''' <summary>Only the chosen speed is shown: it is loaded into the *_1speed fields and H_ index 1.</summary>
    Private Sub SetDataOfOneSpeed()
        Dim c As Integer = SELECTED_SPEED_COL()
        LoadSpeed(c, 1)
        Load1Speed(c)
        FIRST_POS_OF_SPEEDS_SAVED = 1
        LAST_POS_OF_SPEEDS_SAVED = 1
        SELECTED_POS_OF_SPEEDS_SAVED = 1
        SELECTED_COLUMN = 1
        NUM_OF_SPEEDS_FILLED = 1
        NumOfSpeeds = 1
        NumOfSpeeds_Full = 1
    End Sub

    ''' <summary>
    ''' All saved speeds are shown: the columns from the first to the last used one go to H_ indexes
    ''' 1, 2, ... (at most 10); the chosen speed also to the *_1speed fields and SELECTED_COLUMN.
    ''' </summary>
    Private Sub TRASFDATA()
        Dim First As Integer = 0, Last As Integer = 0
        NUM_OF_SPEEDS_FILLED = 0
        For c As Integer = 1 To Values_For_Proj_Saving.GetUpperBound(1)
            If SAVED_TEXT(Values_For_Proj_Saving(ActualPos, c).ActualModelName) <> "" Then
                If First = 0 Then First = c
                Last = c
                NUM_OF_SPEEDS_FILLED += 1
            End If
        Next
        If First = 0 Then
            SetDataOfOneSpeed()
            Exit Sub
        End If
        Last = System.Math.Min(Last, First + H_Col.GetUpperBound(0) - 1)
        For c As Integer = First To Last
            LoadSpeed(c, c - First + 1)
        Next
        Dim Sel As Integer = SELECTED_SPEED_COL()
        Load1Speed(Sel)
        FIRST_POS_OF_SPEEDS_SAVED = 1
        LAST_POS_OF_SPEEDS_SAVED = Last - First + 1
        SELECTED_COLUMN = Sel - First + 1
        SELECTED_POS_OF_SPEEDS_SAVED = SELECTED_COLUMN
        NumOfSpeeds = LAST_POS_OF_SPEEDS_SAVED
        NumOfSpeeds_Full = NumOfSpeeds
    End Sub

    ''' <summary>
    ''' The saved column of the chosen speed: the used column whose speed is the position's
    ''' SelectSpeedValue, else SELECTED_SPEED_COLUMN, else the first used column.
    ''' </summary>
    Private Function SELECTED_SPEED_COL() As Integer
        Dim FirstUsed As Integer = 0
        For c As Integer = 1 To Values_For_Proj_Saving.GetUpperBound(1)
            With Values_For_Proj_Saving(ActualPos, c)
                If SAVED_TEXT(.ActualModelName) <> "" Then
                    If If(.RaffSpeed <> 0, .RaffSpeed, .RiscSpeed) = inp(ActualPos).SelectSpeedValue Then Return c
                    If FirstUsed = 0 Then FirstUsed = c
                End If
            End With
        Next
        Dim Col As Integer = inp(ActualPos).SELECTED_SPEED_COLUMN
        If Col >= 1 AndAlso Col <= Values_For_Proj_Saving.GetUpperBound(1) AndAlso SAVED_TEXT(Values_For_Proj_Saving(ActualPos, Col).ActualModelName) <> "" Then Return Col
        Return System.Math.Max(FirstUsed, 1)
    End Function

    ''' <summary>Fixed-length texts read back from a project file are padded: the padding is dropped.</summary>
    Private Function SAVED_TEXT(ByVal s As String) As String
        Return If(s, "").TrimEnd(" "c, ChrW(0))
    End Function

    ''' <summary>
    ''' Saved column c to H_ index h. The function values are those of Fun (cooling for 2, heating
    ''' for 1; before any, the position's first function), the sound levels those of the function saved.
    ''' </summary>
    Private Sub LoadSpeed(ByVal c As Integer, ByVal h As Integer)
        H_Col(h) = c
        Dim Cool As Boolean = If(Fun = FUN_COOLING OrElse Fun = FUN_HEATING, Fun = FUN_COOLING, QFun <> 1)
        With Values_For_Proj_Saving(ActualPos, c)
            H_ActualModelName(h) = SAVED_TEXT(.ActualModelName)
            H_CodiceMagaz(h) = SAVED_TEXT(.CodiceMagaz)
            H_MODEL_DESCR_BY_EXECUTION(h) = SAVED_TEXT(.MODEL_DESCR_BY_EXECUTION)
            H_SPEED_NAME(h) = SAVED_TEXT(.SPEED_NAME)
            H_AirFlowM3h(h) = .AirFlowM3h
            H_md(h) = .md
            H_PREZ(h) = .PREZ
            H_VOLT(h) = .VOLT
            H_MotorW(h) = .MotorW
            H_Condensed_water(h) = .Condensed_water
            If Cool Then
                H_qw(h) = .Raffqw / F3600 : H_TU(h) = .RaffTU : H_dpw(h) = .Raffdpw * F10
                H_Power(h) = .RaffPower / F860 : H_PSE(h) = .RaffPSE / F860 : H_LAT(h) = .RaffLAT
                H_Speed(h) = .RaffSpeed : H_ThrowDistance(h) = .RaffThrowDistance
            Else
                H_qw(h) = .Riscqw / F3600 : H_TU(h) = .RiscTU : H_dpw(h) = .Riscdpw * F10
                H_Power(h) = .RiscPower / F860 : H_PSE(h) = .RiscPSE / F860 : H_LAT(h) = .RiscLAT
                H_Speed(h) = .RiscSpeed : H_ThrowDistance(h) = .RiscThrowDistance
            End If
            If QFun = 1 Then
                H_DBAp(h) = .RiscDBAp : H_DBAp_in(h) = .RiscDBAp_in : H_DBAp_out(h) = .RiscDBAp_out
                H_DBAW(h) = .RiscDBAW : H_DBAW_in(h) = .RiscDBAW_in : H_DBAW_out(h) = .RiscDBAW_out
                H_NoiseCriteria(h) = .RiscNoiseCriteria : H_NoiseR(h) = .RiscNoiseR
            Else
                H_DBAp(h) = .RaffDBAp : H_DBAp_in(h) = .RaffDBAp_in : H_DBAp_out(h) = .RaffDBAp_out
                H_DBAW(h) = .RaffDBAW : H_DBAW_in(h) = .RaffDBAW_in : H_DBAW_out(h) = .RaffDBAW_out
                H_NoiseCriteria(h) = .RaffNoiseCriteria : H_NoiseR(h) = .RaffNoiseR
            End If
            H_DIMENSION = SAVED_TEXT(.DIMENSION)
        End With
    End Sub

    ''' <summary>Saved column c to the *_1speed fields (calculation units).</summary>
    Private Sub Load1Speed(ByVal c As Integer)
        With Values_For_Proj_Saving(ActualPos, c)
            ActualModelName_1speed = SAVED_TEXT(.ActualModelName)
            ActualModelName_1speed_GARREREL = SAVED_TEXT(.ActualModelName_GARREREL)
            CodiceMagaz_1speed = SAVED_TEXT(.CodiceMagaz)
            MODEL_DESCR_BY_EXECUTION_1speed = SAVED_TEXT(.MODEL_DESCR_BY_EXECUTION)
            SPEED_NAME_1speed = SAVED_TEXT(.SPEED_NAME)
            AirFlowM3h_1speed = .AirFlowM3h : md_1speed = .md : PREZ_1speed = .PREZ
            VOLT_1speed = .VOLT : MotorW_1speed = .MotorW : Condensed_water_1speed = .Condensed_water
            Raffdpw_1speed = .Raffdpw : RaffLAT_1speed = .RaffLAT : RaffPower_1speed = .RaffPower
            RaffPSE_1speed = .RaffPSE : Raffqw_1speed = .Raffqw : RaffTU_1speed = .RaffTU
            RaffSpeed_1speed = .RaffSpeed : RaffRows_1speed = .RaffRows : RaffThrowDistance_1speed = .RaffThrowDistance
            RaffNoiseCriteria_1speed = .RaffNoiseCriteria : RaffNoiseR_1speed = .RaffNoiseR
            Riscdpw_1speed = .Riscdpw : RiscLAT_1speed = .RiscLAT : RiscPower_1speed = .RiscPower
            RiscPSE_1speed = .RiscPSE : Riscqw_1speed = .Riscqw : RiscTU_1speed = .RiscTU
            RiscSpeed_1speed = .RiscSpeed : RiscRows_1speed = .RiscRows : RiscThrowDistance_1speed = .RiscThrowDistance
            RiscNoiseCriteria_1speed = .RiscNoiseCriteria : RiscNoiseR_1speed = .RiscNoiseR
            If QFun = 1 Then
                DBAp_1speed = .RiscDBAp : DBAp_in_1speed = .RiscDBAp_in : DBAp_out_1speed = .RiscDBAp_out
                DBAW_1speed = .RiscDBAW : DBAW_in_1speed = .RiscDBAW_in : DBAW_out_1speed = .RiscDBAW_out
            Else
                DBAp_1speed = .RaffDBAp : DBAp_in_1speed = .RaffDBAp_in : DBAp_out_1speed = .RaffDBAp_out
                DBAW_1speed = .RaffDBAW : DBAW_in_1speed = .RaffDBAW_in : DBAW_out_1speed = .RaffDBAW_out
            End If
            H_DIMENSION = SAVED_TEXT(.DIMENSION)
        End With
    End Sub

    ''' <summary>
    ''' TS and TE (air and water inlet, from the input) and TU, QW, Power, PSE, dpw and L_A_T
    ''' (results of the chosen speed, calculation units) of function Fun (2 cooling, else heating).
    ''' </summary>
    Private Sub SetVarOneSpeed()
        If Fun = FUN_COOLING Then
            TS = inp(ActualPos).Raff.TS : TE = inp(ActualPos).Raff.TE
            TU = RaffTU_1speed : QW = Raffqw_1speed : Power = RaffPower_1speed
            PSE = RaffPSE_1speed : dpw = Raffdpw_1speed : L_A_T = RaffLAT_1speed
        Else
            TS = inp(ActualPos).Risc.TS : TE = inp(ActualPos).Risc.TE
            TU = RiscTU_1speed : QW = Riscqw_1speed : Power = RiscPower_1speed
            PSE = RiscPSE_1speed : dpw = Riscdpw_1speed : L_A_T = RiscLAT_1speed
        End If
    End Sub

    ''' <summary>ValToPrint = air flow (m3/h) of speed SpeedIdx.</summary>
    Private Sub GiveAirFlow()
        If NumOfSpeeds_Full = 1 Then ValToPrint = AirFlowM3h_1speed Else ValToPrint = H_AirFlowM3h(SpeedIdx)
    End Sub

    ''' <summary>
    ''' True when the position's unit was chosen by required performance (ResaMax 0, "scelta"):
    ''' then the required data are printed and only the chosen speed is shown.
    ''' </summary>
    Private Function SCELTA() As Boolean
        Return inp(ActualPos).ResaMax = 0
    End Function

    ''' <summary>External static pressure of the position in Pa: typed (EXT_PRESS_BY_TEXT_BOX) or from the series' list.</summary>
    Private Function EXT_PRESS_VAL() As Single
        Dim Idx As Short = inp(ActualPos).ExtPressIdx
        If EXT_PRESS_BY_TEXT_BOX() Then Return Idx
        Dim List() As Single = FC(inp(ActualPos).FanType).ExtPress
        If Idx <= 0 OrElse List Is Nothing OrElse Idx > List.GetUpperBound(0) Then Return 0
        Return List(Idx)
    End Function

    ''' <summary>
    ''' Name of the position's speed range as chosen in the input; with Short_Names and one speed
    ''' shown, the name of that speed.
    ''' </summary>
    Private Function Speed_Range_Names_in_input_2(ByVal Short_Names As Boolean) As String
        Dim Name As String = ""
        If Selected_Speed_Range > 0 AndAlso Selected_Speed_Range <= Shown_Speeds.GetUpperBound(0) Then Name = Trim(Shown_Speeds(Selected_Speed_Range))
        If NumOfSpeeds_Full = 1 AndAlso (Short_Names OrElse Name = "") AndAlso SPEED_NAME_1speed <> "" Then Name = SPEED_NAME_1speed
        Return Name
    End Function

    ''' <summary>
    ''' Water connection lines of the technical data (OEM): the side of the connections, for the
    ''' coil and for the second (heating) coil of 4-pipe units.
    ''' </summary>
    Private Sub Give_Connections(ByRef Caption As String, ByRef Text As String, ByRef Caption_R As String, ByRef Text_R As String)
        Caption = "Water connections"
        Caption_R = "Water connections, heating coil"
        Text = If(inp(ActualPos).Connection_Side = 1, "Right side", "Left side")
        Text_R = Text
    End Sub

    ' ==== Price and technical data tables of PDF2 and DOCX ====

    Private Sub PDF2_PrtPrez()
        TAB_PrtPrez()
    End Sub

    Private Sub DOCX_PrtPrez()
        TAB_PrtPrez()
    End Sub

    Private Sub PDF2_PrintDatiTec()
        TAB_PrintDatiTec()
    End Sub

    Private Sub DOCX_PrintDatiTec()
        TAB_PrintDatiTec()
    End Sub

    ''' <summary>
    ''' The price table of the position as WORD_PrtPrez builds it, from text frame 33: the unit and
    ''' each chosen accessory with unit price, quantity, list total, discount and net total (Sconto),
    ''' then the totals. Gross prices only keep columns 1 to 4, net prices only 1, 3 and 6.
    ''' </summary>
    Private Sub TAB_PrtPrez()
        Dim Gross As Boolean = InOff.StampoPrezGross <> 0, Net As Boolean = InOff.StampoPrezNet <> 0
        Dim W() As Single = {0, 46, 10, 9, 12, 10, 13}
        Dim Keep(6) As Boolean, Widths As New List(Of Single), Align As New List(Of Integer)
        For c As Integer = 1 To 6
            Keep(c) = (Gross = Net) OrElse (Gross AndAlso c <= 4) OrElse (Net AndAlso (c = 1 Or c = 3 Or c = 6))
            If Keep(c) Then
                Widths.Add(If(c = 1 AndAlso Gross <> Net, 70, W(c)))
                Align.Add(If(c = 1, -1, 1))
            End If
        Next
        FrameParm(33)
        Dim Title As String = FramLin() & " " & Valuta
        Dim NetTitle As String = FramLin() & " " & Valuta
        If Net Then Title = NetTitle
        ' The three heading lines give each column a part of its heading; a part ending in "-"
        ' joins the next without a space.
        Dim Head(6) As String
        For j As Integer = 1 To 3
            Dim Parts() As String = Split(If(j = 3, REPLACE_CARRENCY_SYMBOLS(FramLin()), FramLin()), "@")
            For c As Integer = 1 To System.Math.Min(6, Parts.Length)
                Dim s As String = Trim(Parts(c - 1))
                Head(c) &= If(s.EndsWith("-"), s.Substring(0, s.Length - 1), s & " ")
            Next
        Next
        TABLE_START(Title.TrimStart("!"c), Widths.ToArray(), Align.ToArray())
        PRICE_ROW(Keep, Head)
        PREZ_TOT_LIST = 0
        PREZ_TOT_NET = 0
        If Not AccesoriesSelection Then
            Dim Model As String = MODEL_NAME_TO_PREZ()
            GiveModelPrice()
            If Not IsUser("JALRAREL MELREMEX") Then Model &= " (" & CodiceMagaz & ")"
            PRICE_LINE(Model, ValToPrint, NumUnit, Keep)
        End If
        For CodAcc = 1 To GET_Num_Acc()
            If IS_NEW_ACC() Then AcsryRecNum = CodAcc + 2
            If IsAccSelected(CodAcc) Then
                ValToPrint = AcsrPrice(CodAcc)
                ' No price factor for the MTL and CCN families, as in the other outputs.
                If Not IS_MTL() AndAlso Not (IS_CCN() Or IS_CCN_ECM()) Then ValToPrint *= FattPrezzo
                ValToPrint = SetDecimals(Set_CHANGE(ValToPrint))
                PRICE_LINE(accNam(2), ValToPrint, Give_Acc_Pieces(CodAcc), Keep)
            End If
        Next
        Dim Tot(6) As String
        Tot(1) = FramLin()
        If Gross Then Tot(4) = Strings.Format(PREZ_TOT_LIST, "0.00")
        If Net Then Tot(6) = Strings.Format(PREZ_TOT_NET, "0.00")
        PRICE_ROW(Keep, Tot)
        TABLE_END()
    End Sub

    ''' <summary>A priced row; its list and net totals (net rounded by SetDecimals) add to PREZ_TOT_*.</summary>
    Private Sub PRICE_LINE(ByVal Descr As String, ByVal Price As Single, ByVal Qt As Single, ByVal Keep() As Boolean)
        Dim Tot As Single = Price * Qt
        Dim TotNet As Single = SetDecimals(Tot * Sconto)
        PREZ_TOT_LIST += Tot
        PREZ_TOT_NET += TotNet
        PRICE_ROW(Keep, {"", Descr, Strings.Format(Price, "0.00"), Strings.Format(Qt, "0"), Strings.Format(Tot, "0.00"), Strings.Format(100 - Sconto * 100, "0.00"), Strings.Format(TotNet, "0.00")})
    End Sub

    Private Sub PRICE_ROW(ByVal Keep() As Boolean, ByVal Cells() As String)
        Dim Kept As New List(Of String)
        For c As Integer = 1 To 6
            If Keep(c) Then Kept.Add(Trim(Cells(c)))
        Next
        F = String.Join(vbTab, Kept) & "\"
        SendPrn()
    End Sub

    ''' <summary>
    ''' The technical data table as WORD_PrintDatiTec builds it, from text frame 34: speeds, air
    ''' flow, motor power (and current for MELREMEX), sound levels, dimensions, connections (OEM) and
    ''' the closing note.
    ''' </summary>
    Private Sub TAB_PrintDatiTec()
        FrameParm(34)
        Dim Title As String = FramLin().Replace("!", "")
        Dim SpeedCap As String = FramLin()
        ' The speed caption ends with a character that is not printed.
        SpeedCap = Trim(Left(SpeedCap, System.Math.Max(0, Len(SpeedCap) - 1)))
        FramLin()
        Dim VoltCap As String = FramLin()
        TABLE_START(Title, SPEED_WIDTHS(45), SPEED_ALIGN())
        If NumOfSpeeds_Full > 1 Then
            TAB_ROW(SpeedCap, Function(s) H_SPEED_NAME(s))
            If IS_CRS_ECM() Then TAB_ROW(VoltCap, Function(s) Strings.Format(DecP(H_SPEED_NAME(s)), "0.0"))
        Else
            TAB_ROW(SpeedCap, Function(s) Speed_Range_Names_in_input_2(True))
        End If
        TAB_ROW(FramLin(), Function(s)
                               GiveAirFlow()
                               Return Strings.Format(ValToPrint, "0")
                           End Function)
        TAB_ROW(FramLin(), Function(s) Strings.Format(If(NumOfSpeeds_Full = 1, MotorW_1speed, H_MotorW(s)), "0"))
        Dim CurCap As String = FramLin()
        If IsUser("MELREMEX") And (IS_CRSO() Or IS_CRS_ECM() Or IS_CRSL() Or IS_CRSL_ECM() Or IS_MTL() Or IS_MTL_ECM()) Then
            ' Current at 230 V, power factor 0.96 for CRSO, CRSL and MTL and 0.54 for the others.
            Dim Cosf As Single = If(IS_CRSO() Or IS_MTL() Or IS_CRSL(), 0.96F, 0.54F)
            TAB_ROW(CurCap, Function(s) Strings.Format(If(NumOfSpeeds_Full = 1, MotorW_1speed, H_MotorW(s)) / 230 / Cosf, "0.00"))
        End If
        DEFINE_DBA_OUT()
        ' Sound power before sound pressure; each total, then outlet, then inlet.
        For Each WP_IO As Integer In {21, 23, 22, 11, 13, 12}
            Dim WP As Integer = WP_IO \ 10, IO As Integer = WP_IO Mod 10
            If If(IO = 1, DBA_LINE_RQRD, DBA_InOut_LINES_RQRD) Then TAB_ROW(DBA_TEXT(WP, IO), Function(s) Strings.Format(DBA_VALS(WP, IO, s), "0"))
        Next
        Dim DimCap As String = "", DimVal As String = "", DimNote As String = ""
        Give_Dimensions(DimCap, DimVal, DimNote)
        If DimVal <> "" Then
            F = Trim(DimCap & " " & DimNote) & vbTab & DimVal & "\"
            SendPrn()
        End If
        If IsUser("OEM") Then
            Dim C1 As String = "", T1 As String = "", C2 As String = "", T2 As String = ""
            Give_Connections(C1, T1, C2, T2)
            F = C1 & vbTab & T1 & "\"
            If NumOfCoils = 2 Then F &= C2 & vbTab & T2 & "\"
            SendPrn()
        End If
        Dim Note As String = FramLin()
        If Len(Trim(Note)) > 10 Then
            F = Note & "\"
            SendPrn()
        End If
        TABLE_END()
    End Sub

    ' ==== PDF (PdfFileWriter) ====

    ''' <summary>
    ''' Writes the offer as a PDF file ProjArchiv (OfferShow's PDF, PDF view and Print): A4 portrait
    ''' with the customer's logo at the top right, then FaiTestoStampa(PDF2), whose PDF2_END_DOC
    ''' writes the file and shows or prints it as PDFVIEW asks.
    ''' </summary>
    Public Sub PDF2_EXPORT_OFFER()
        Document = New PdfDocument(PaperType.A4, False, UnitOfMeasure.Inch, ProjArchiv)
        Dim Info As PdfInfo = PdfInfo.CreatePdfInfo(Document)
        Info.Title(PROGRAM_VERSION_TO_PRINTER)
        Info.Author(PROG_USER)
        Info.Subject(Trim(InOff.NumOff))
        ArialNormal = PdfFont.CreatePdfFont(Document, "Arial", System.Drawing.FontStyle.Regular, True)
        ArialBold = PdfFont.CreatePdfFont(Document, "Arial", System.Drawing.FontStyle.Bold, True)
        PDF2_FONT = ArialNormal
        PDF2_FONT_SIZE = 10
        PDF2_DrawStyle = DrawStyle.Normal
        PDF2_Landscape = False
        PDF2_PageHeight = A4_PageHeight
        PDF2_PageWidth = A4_PageWidth
        Page = New PdfPage(Document)
        Contents = New PdfContents(Page)
        PDF2_PAGE_NUMBER = 1
        PDF_X = PDF2_MARGIN
        PDF_Y = PDF2_PageHeight - PDF2_MARGIN
        PDF2_TEXTBOX_INDENT = 0
        box2 = Nothing
        PDF2_Table = Nothing
        OUT_LINE = ""
        XLS_Define_Logo()
        Dim Bmp As System.Drawing.Bitmap = RESOURCE_BITMAP(LOGO_FILE_PATH)
        If Bmp IsNot Nothing Then
            Dim W As Double = PDF2_PageWidth * 0.2, H As Double = W * Bmp.Height / Bmp.Width
            Contents.DrawImage(New PdfImage(Document, Bmp, New PdfImageControl()), PDF2_PageWidth - PDF_X - W, PDF_Y - H, W, H)
            PDF_Y -= H
        End If
        PDF_Y_UNDER_HEADER = PDF_Y
        FaiTestoStampa(OUT_TYPE.PDF2)
    End Sub

    ''' <summary>An image embedded in the program (a name starting with "PELNEDOR."), or Nothing.</summary>
    Private Function RESOURCE_BITMAP(ByVal Name As String) As System.Drawing.Bitmap
        If Not Name.StartsWith("PELNEDOR.") Then Return Nothing
        Dim s As IO.Stream = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(Name)
        If s Is Nothing Then Return Nothing
        Return New System.Drawing.Bitmap(s)
    End Function

    ''' <summary>Draws a line of text (OUT_LINE) at PDF_Y; with tabs, its parts at the PDF_X_TABS places.</summary>
    Private Sub PDF2_DRAW_LINE(ByVal T As String)
        Dim LineH As Double = PDF2_FONT.LineSpacing(PDF2_FONT_SIZE)
        If PDF_Y - LineH < PDF2_MARGIN + 0.3 Then PDF2_PAGE_BREAK()
        Dim y As Double = PDF_Y - LineH + PDF2_FONT.Descent(PDF2_FONT_SIZE)
        Dim Parts() As String = {T.Replace(vbTab, "   ")}
        If PDF2_SECTION_TYPE = PDF2_SECTION.Simple_Text_With_Tabs AndAlso PDF_X_TABS IsNot Nothing Then Parts = T.Split(CChar(vbTab))
        For k As Integer = 0 To System.Math.Min(Parts.Length - 1, If(PDF_X_TABS Is Nothing, 0, PDF_X_TABS.Length))
            Dim x As Double = PDF_X + PDF2_TEXTBOX_INDENT
            Dim Just As TextJustify = TextJustify.Left
            If k > 0 Then
                ' Tab places are percent of the width between the margins; align -1 left, 0 centre, 1 right.
                x = PDF_X + (PDF2_PageWidth - 2 * PDF_X) * PDF_X_TABS(k - 1) / 100
                Just = CType(PDF_TABS_ALIGN(k - 1) + 1, TextJustify)
            End If
            If Parts(k) <> "" Then Contents.DrawText(PDF2_FONT, PDF2_FONT_SIZE, x, y, Just, PDF2_DrawStyle, System.Drawing.Color.Black, Parts(k))
        Next
        PDF_Y -= LineH
    End Sub

    Private Sub PDF2_PAGE_BREAK()
        Page = New PdfPage(Document)
        Contents = New PdfContents(Page)
        PDF2_PAGE_NUMBER += 1
        PDF_Y = PDF2_PageHeight - PDF2_MARGIN
    End Sub

    ''' <summary>A text box across the page, filled by SendPrn in the Box_AddText section.</summary>
    Private Sub PDF2_CREATE_TEXTBOX()
        box2 = New PdfFileWriter.TextBox(PDF2_PageWidth - 2 * PDF_X - PDF2_TEXTBOX_INDENT, 0, 0.5)
    End Sub

    ''' <summary>Draws the text box at PDF_Y, going on over new pages as needed, and closes it.</summary>
    Private Sub PDF2_Commit_TextBox()
        If box2 Is Nothing Then Exit Sub
        Dim Line As Integer = 0, NewPage As Boolean = False
        Do
            Dim y As Double = PDF_Y
            Dim NextLine As Integer = Contents.DrawText(PDF_X + PDF2_TEXTBOX_INDENT, y, PDF2_MARGIN + 0.3, Line, 0, 0, TextBoxJustify.Left, box2, Page)
            PDF_Y = y
            ' A line too high for a whole page is left out rather than breaking pages for ever.
            If NextLine >= box2.LineCount OrElse (NewPage AndAlso NextLine = Line) Then Exit Do
            Line = NextLine
            PDF2_PAGE_BREAK()
            NewPage = True
        Loop
        box2 = Nothing
    End Sub

    ''' <summary>Column widths (relative) and alignments (-1 left, 0 centre, 1 right) of the next table, or tab places (percent) of the Simple_Text_With_Tabs lines.</summary>
    Private Sub PDF2_SET_TABLE_COLUMNS(ByVal Cols() As Single, ByVal Align() As Integer)
        PDF_X_TABS = Cols
        PDF_TABS_ALIGN = Align
    End Sub

    ''' <summary>
    ''' A table at PDF_Y with the PDF2_SET_TABLE_COLUMNS columns, between the margins (or up to
    ''' TableAreaRight when PDF2_TABLE_CENTER_PAGE_WIDTH is set); a table near the page end starts on
    ''' a new page.
    ''' </summary>
    Private Sub PDF2_Create_TABLE()
        PDF2_Commit_TextBox()
        If OUT_LINE <> "" Then PDF2_DRAW_LINE(OUT_LINE)
        OUT_LINE = ""
        If PDF_Y < 2 Then PDF2_PAGE_BREAK()
        Dim Right As Double = If(PDF2_TABLE_CENTER_PAGE_WIDTH, TableAreaRight, PDF2_PageWidth - PDF_X)
        PDF2_TABLE_CENTER_PAGE_WIDTH = False
        PDF2_Table = New PdfTable(Page, Contents, ArialNormal, 9)
        PDF2_Table.TableArea = New PdfRectangle(PDF_X, PDF2_MARGIN + 0.3, Right, PDF2_PageHeight - PDF2_MARGIN)
        PDF2_Table.RowTopPosition = PDF_Y - 0.05
        PDF2_Table.SetColumnWidth(Array.ConvertAll(PDF_X_TABS, Function(w) CDbl(w)))
        PDF2_Table.HeaderOnEachPage = True
        PDF2_Table.DefaultHeaderStyle.Font = ArialBold
        PDF2_Table.DefaultHeaderStyle.FontSize = 9
        PDF2_Table.DefaultHeaderStyle.BackgroundColor = System.Drawing.Color.Bisque
        PDF2_Table.DefaultCellStyle.Font = ArialNormal
        PDF2_Table.DefaultCellStyle.FontSize = 9
        Table_Closed = False
    End Sub

    ''' <summary>Draws the row set in PDF2_Table's cells: each column aligned as set, every other row shaded.</summary>
    Private Sub PDF2_Table_Draw_Row()
        For c As Integer = 0 To PDF_X_TABS.Length - 1
            Dim A As Integer = If(PDF_TABS_ALIGN IsNot Nothing AndAlso c < PDF_TABS_ALIGN.Length, PDF_TABS_ALIGN(c), -1)
            With PDF2_Table.Cell(c).Style
                .Alignment = If(A < 0, System.Drawing.ContentAlignment.MiddleLeft, If(A = 0, System.Drawing.ContentAlignment.MiddleCenter, System.Drawing.ContentAlignment.MiddleRight))
                If PDF2_Table.RowNumber Mod 2 = 1 Then .BackgroundColor = System.Drawing.Color.Gainsboro
            End With
        Next
        PDF2_Table.DrawRow()
    End Sub

    Private Sub PDF2_Table_TableStartEvent(ByVal Table As PdfTable, ByVal TableStartPos As Double) Handles PDF2_Table.TableStartEvent
        Table_Closed = False
    End Sub

    ''' <summary>The text goes on under the table, on the page where the table ended.</summary>
    Private Sub PDF2_Table_TableEndEvent(ByVal Table As PdfTable, ByVal TableEndPos As Double) Handles PDF2_Table.TableEndEvent
        Page = Table.Page
        Contents = Table.Contents
        PDF_Y = TableEndPos - 0.1
    End Sub

    ''' <summary>
    ''' The unit drawing of the position (Get_Drawing_File_Name) on a page of its own, fitted to the
    ''' page, when drawings are to be printed (as WORD_Add_Picture).
    ''' </summary>
    Private Sub PDF2_Add_Picture()
        If AccesoriesSelection OrElse InOff.StampoDISE = 0 Then Exit Sub
        Dim Bmp As System.Drawing.Bitmap = RESOURCE_BITMAP(Get_Drawing_File_Name())
        If Bmp Is Nothing Then Exit Sub
        PDF2_Commit_TextBox()
        PDF2_PAGE_BREAK()
        Dim W As Double = PDF2_PageWidth - 2 * PDF_X, H As Double = PDF_Y - PDF2_MARGIN - 0.3
        If W * Bmp.Height / Bmp.Width > H Then W = H * Bmp.Width / Bmp.Height Else H = W * Bmp.Height / Bmp.Width
        Contents.DrawImage(New PdfImage(Document, Bmp, New PdfImageControl()), PDF_X, PDF_Y - H, W, H)
        PDF_Y -= H
    End Sub

    ''' <summary>
    ''' Ends the PDF: the last text, the footer of every page (program and certification, page
    ''' number), then writes ProjArchiv and shows it (SAVE_AND_VIEW) or prints it (PRINT).
    ''' </summary>
    Private Sub PDF2_END_DOC()
        If OUT_LINE <> "" Then PDF2_DRAW_LINE(OUT_LINE)
        OUT_LINE = ""
        PDF2_Commit_TextBox()
        For p As Integer = 0 To Document.PageCount - 1
            Dim C As PdfContents = Document.GetPage(p).GetCurrentContents()
            C.DrawText(ArialNormal, 8, PDF_X, 0.4, TextJustify.Left, DrawStyle.Normal, System.Drawing.Color.Black, Trim(PROGRAM_VERSION_TO_PRINTER & "   " & EUROVENT_CERTIFIED))
            C.DrawText(ArialNormal, 8, PDF2_PageWidth - PDF_X, 0.4, TextJustify.Right, DrawStyle.Normal, System.Drawing.Color.Black, "- " & (p + 1) & " -")
        Next
        Document.CreateFile()
        If PDFVIEW = PDF_VIEW.SAVE_AND_VIEW Then
            XLSX_SHOW_FILE()
        ElseIf PDFVIEW = PDF_VIEW.PRINT Then
            ' As the result grid's print: the "print" verb, waited for 20 seconds at most.
            Try
                Dim Pro As Process = Process.Start(New ProcessStartInfo(ProjArchiv) With {.UseShellExecute = True, .Verb = "print", .WindowStyle = ProcessWindowStyle.Hidden, .CreateNoWindow = True})
                If Pro IsNot Nothing AndAlso Not Pro.WaitForExit(20000) Then Pro.Kill()
            Catch ex As System.ComponentModel.Win32Exception
            End Try
        End If
    End Sub

    ' ==== DOCX (DocX) ====

    ''' <summary>
    ''' Starts the DOCX offer in %TEMP%\PROG_USER_FC_n.DOCX (the first of n = 0..9 not open
    ''' elsewhere, as the xlsx export), Arial 10.
    ''' </summary>
    Private Sub DOCX_START()
        For k As Integer = 0 To 9
            ProjArchiv = My.Computer.FileSystem.SpecialDirectories.Temp & "\" & PROG_USER & "_FC_" & k & ".DOCX"
            If Not FileInUse(ProjArchiv) Then Exit For
        Next
        documentDocX = Novacode.DocX.Create(ProjArchiv)
        DOCX_Formatting_NORMAL = New Novacode.Formatting With {.FontFamily = SelFontNameProp, .Size = 10}
        DOCX_Formatting_BIG = New Novacode.Formatting With {.FontFamily = SelFontNameProp, .Size = 14, .Bold = True}
        DOCX_Current_Formatting = DOCX_Formatting_NORMAL
        DOCX_Current_Paragraph = documentDocX.InsertParagraph()
        DOCX_Current_Table = Nothing
        DOCX_SECTION_TYPE = DOCX_SECTION.Simple_Text
        OUT_LINE = ""
    End Sub

    ''' <summary>Saves the DOCX file and opens it with its program.</summary>
    Private Sub DOCX_END_DOC()
        If OUT_LINE <> "" AndAlso DOCX_Current_Table IsNot Nothing Then DOCX_TypeText(OUT_LINE)
        OUT_LINE = ""
        documentDocX.Save()
        XLSX_SHOW_FILE()
    End Sub

    ''' <summary>
    ''' Writes the tab-separated cells of Text in row DOCX_TABLE_ROW of the current table (added if
    ''' missing), aligned by DOCX_TABS_ALIGN, and moves to the next row.
    ''' </summary>
    Private Sub DOCX_TypeText(ByVal Text As String)
        Do While DOCX_Current_Table.Rows.Count <= DOCX_TABLE_ROW
            DOCX_Current_Table.InsertRow()
        Loop
        Dim Cells As List(Of Novacode.Cell) = DOCX_Current_Table.Rows(DOCX_TABLE_ROW).Cells
        Dim Parts() As String = Text.Split(CChar(vbTab))
        For c As Integer = 0 To System.Math.Min(Parts.Length, Cells.Count) - 1
            Dim P As Novacode.Paragraph = Cells(c).Paragraphs.First()
            P.InsertText(Parts(c), False, DOCX_Current_Formatting)
            Dim A As Integer = If(DOCX_TABS_ALIGN IsNot Nothing AndAlso c < DOCX_TABS_ALIGN.Length, DOCX_TABS_ALIGN(c), -1)
            P.Alignment = If(A < 0, Novacode.Alignment.left, If(A = 0, Novacode.Alignment.center, Novacode.Alignment.right))
        Next
        DOCX_TABLE_ROW += 1
    End Sub

    ''' <summary>Shades every other row of the current table and goes on in a paragraph after it.</summary>
    Private Sub DOCX_REFINE_TABLE()
        Dim Rows As List(Of Novacode.Row) = DOCX_Current_Table.Rows
        For r As Integer = 2 To Rows.Count - 1 Step 2
            For Each C As Novacode.Cell In Rows(r).Cells
                C.FillColor = System.Drawing.Color.Gainsboro
            Next
        Next
        DOCX_Current_Paragraph = DOCX_Current_Table.InsertParagraphAfterSelf("")
        DOCX_Current_Table = Nothing
        DOCX_SECTION_TYPE = DOCX_SECTION.Simple_Text
    End Sub

    Private Sub DOCX_PAGE_BREAK()
        DOCX_Current_Paragraph.InsertPageBreakAfterSelf()
        DOCX_Current_Paragraph = documentDocX.InsertParagraph()
    End Sub

    ''' <summary>The unit drawing of the position on a page of its own, 16 cm wide (as WORD_Add_Picture).</summary>
    Private Sub DOCX_Add_Picture()
        If AccesoriesSelection OrElse InOff.StampoDISE = 0 Then Exit Sub
        Dim Name As String = Get_Drawing_File_Name()
        Dim s As IO.Stream = If(Name = "", Nothing, System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(Name))
        If s Is Nothing Then Exit Sub
        Using Bmp As New System.Drawing.Bitmap(s)
            s.Position = 0
            Dim Img As Novacode.Image = documentDocX.AddImage(s)
            DOCX_PAGE_BREAK()
            DOCX_Current_Paragraph.AppendPicture(Img.CreatePicture(CInt(600 * Bmp.Height / Bmp.Width), 600))
        End Using
        DOCX_Current_Paragraph = documentDocX.InsertParagraph()
    End Sub
End Module
