' Produces the price table and the technical data table for the current selection, plus accessory
' lookup and fixed message blocks. For Word, PDF2 and DOCX output the work passes to separate
' renderers; otherwise text goes out through shared module state. Text is placed in F, the number
' format in u, numeric cells in ValToPrint, and each piece is emitted by SendPrn or Print2.
' Captions come in sequence from Wtabelle2.FramLin after a FrameParm call, so the order of FramLin
' calls must stay as written. Accessory rows are loaded once per sheet into
' Accessory_Strings_From_Sheet and then looked up by accessory number or position.
Imports System.Math
Imports SpreadsheetLight

Partial Module vbvar


    ''' <summary>
    ''' Prints a price table with up to six columns: description, unit price, quantity, list total,
    ''' discount percent and net total. It prints header rows, a model row unless only accessories
    ''' are selected, one row per selected accessory, then the list and net totals.
    ''' InOff.StampoPrezGross and InOff.StampoPrezNet decide which columns appear.
    ''' </summary>
    Private Sub PrtPrez()

        ' Word, PDF2 and DOCX output each have their own renderer, so the rest of this method
        ' serves only the remaining output types.
        If OutType = vbvar.OUT_TYPE.MS_WORD_VISIB Or OutType = vbvar.OUT_TYPE.MS_WORD_INVISIB Then
            WORD_PrtPrez()
            Exit Sub
        End If

        If OutType = vbvar.OUT_TYPE.PDF2 Then
            PDF2_PrtPrez()
            Exit Sub
        End If

        If OutType = vbvar.OUT_TYPE.DOCX Then
            DOCX_PrtPrez()
            Exit Sub
        End If

        Try

            '----------------------------

            tb = vbTab

            ' The FramLin calls below read captions for the block selected here, in sequence, so
            ' adding or removing a FramLin call shifts every later caption.
            Wtabelle2.FrameParm(33)

            ' A lone backslash sent through SendPrn is used throughout as the break between
            ' printed rows.
            F = "\"
            SendPrn()

            Paragraf = -1         '...per centrare i tre elementi... 
            ' u is the shared number pattern. It keeps the one-decimal comma pattern only when
            ' Valuta contains "LIT" in any case. For example, Valuta "Euro" makes InStr return 0,
            ' which is below 1, so two decimals are used.
            u = "########0,0"

            If InStr(UCase(Valuta), "LIT") < 1 Then
                u = "#######0.00"  '...per centrare i tre elementi...
            End If

            Dim F9() As Single
            Dim F8() As Single
            Dim F7() As Single
            Dim TabPosArray() As Single

            Dim Elem As Short

            ' F9 holds five tab stops for all six columns. F8 holds three stops for the four
            ' gross-only columns (1 to 4). F7 holds two stops for the three net-only columns (1, 3
            ' and 6).
            F9 = New Single() {50, 58, 63, 71, 78}
            F8 = New Single() {60, 68, 73}
            F7 = New Single() {60, 65}

            Dim TabCoulNum As Short = 6

            TabPosArray = F9
            DescrWidth = 50  ' Larghezza (x mm downloadata dal text. box) di prima colonna (quella della descrizione in tabella) 

            ' The flags are combined with a bitwise And. A zero result is treated as at most one
            ' flag being set. In that case the matching narrower layout and a 60 mm description
            ' column apply; if neither flag is set, F9 stays.
            If (InOff.StampoPrezNet And InOff.StampoPrezGross) = 0 Then

                If InOff.StampoPrezGross <> 0 Then
                    TabPosArray = F8
                    DescrWidth = 60  ' Larghezza (x mm downloadata dal text. box) di prima colonna (quella della descrizione in tabella) 
                ElseIf InOff.StampoPrezNet <> 0 Then
                    TabPosArray = F7
                    DescrWidth = 60  ' Larghezza (x mm downloadata dal text. box) di prima colonna (quella della descrizione in tabella) 
                End If

            End If

            ' The tab stops must be in place before any row that separates its cells with tb.
            SetTabStops_RTFBox(TabPosArray)

            USE_TABS = True

            F = Wtabelle2.FramLin() & " " & Valuta

            Dim lr As String
            lr = Wtabelle2.FramLin() & " " & Valuta

            If InOff.StampoPrezNet <> 0 Then
                F = lr
            End If

            SendPrn()

            F = "\"
            SendPrn()

            ' Three header rows follow. Each is a "@"-separated list of column captions, and only
            ' the third has its currency symbols replaced. Captions of hidden columns are dropped,
            ' so the remaining ones line up with the tab stops chosen above.
            For i As Short = 1 To 3

                F = Wtabelle2.FramLin()

                If i = 3 Then
                    F = REPLACE_CARRENCY_SYMBOLS(F)
                End If

                ' A limit of -1 keeps every part, and column q, counted from 1, reads part q - 1.
                Dim FORRET() As String = Split(F, "@", -1, CompareMethod.Binary)

                F = ""

                For q As Short = 1 To TabCoulNum

                    Dim CAN_PRINT_FIELD As Boolean = True

                    ' The same column rule is repeated for the headers, the model row and the
                    ' accessory rows, and all three must change together. With gross only, columns
                    ' 1 to 4 are kept; with net only, columns 1, 3 and 6 are kept.
                    If (InOff.StampoPrezNet And InOff.StampoPrezGross) <> 0 Then
                        'True o False Si possono usare i risultati normalmente.
                    Else

                        If InOff.StampoPrezGross <> 0 Then

                            If q > 4 Then '...... Esempio se TabPosArray() ha 5 Elementi

                                CAN_PRINT_FIELD = False
                            Else

                                'True o False Si possono usare i risultati normalmente.
                            End If

                        ElseIf InOff.StampoPrezNet <> 0 Then

                            If q = 2 Then

                                CAN_PRINT_FIELD = False

                            ElseIf q = 4 Then

                                CAN_PRINT_FIELD = False

                            ElseIf q = 5 Then

                                CAN_PRINT_FIELD = False
                            Else

                                'True o False Si possono usare i risultati normalmente.
                            End If
                        End If
                    End If

                    If CAN_PRINT_FIELD Then
                        F = F & Trim(FORRET(q - 1))

                        ' A tab follows each printed field except column 6. A net-only header is
                        ' therefore "descr" tb "qty" tb "net", which is three fields across two
                        ' tab stops.
                        If q < TabCoulNum Then
                            F = F & tb
                        End If
                    End If

                Next

                SendPrn()
                F = "\"
                SendPrn()

            Next

            F = "\"
            SendPrn()

            Dim FORMATTO As String

            FORMATTO = "0.00"

            ' When only accessories are selected, the model row is skipped and both totals start
            ' at zero, so only the accessory rows add to them.
            If AccesoriesSelection = True Then
                PREZ_TOT_LIST = 0
                PREZ_TOT_NET = 0
                GoTo SALTA_PZ
            End If

            F = MODEL_NAME_TO_PREZ()

            ' ValToPrint is read only after GiveModelPrice and WRAP_TEXT have run, so the unit
            ' price is taken from the state those calls leave.
            GiveModelPrice()

            ' The stock code in parentheses is added for every user except the one named in this
            ' check.
            If IsUser("JALRAREL MELREMEX") = False Then
                F = F & " (" & CodiceMagaz & ")"
            End If

            WRAP_TEXT()

            Dim X_Pz As Single = ValToPrint

            Dim Qt As Single = NumUnit

            Dim Sub_totLST As Single = X_Pz * Qt

            ' Sconto is a multiplier, and the discount column shows 100 - Sconto * 100. For
            ' example, unit price 120.00, quantity 2 and Sconto 0.85 give a list total of 240.00,
            ' a net of 204.00 and a discount of 15.00.
            Dim Sub_Totale As Single = SetDecimals(Sub_totLST * Sconto)

            PREZ_TOT_LIST = Sub_totLST
            PREZ_TOT_NET = Sub_Totale

            ' The loop starts at column 2 because the description was handled above. Each cell is
            ' formatted into F and sent on its own, and a trailing tab moves output to the next
            ' stop.
            For Elem = 2 To TabCoulNum

                If Elem = 2 Then
                    F = Format(X_Pz, FORMATTO)
                End If

                If Elem = 3 Then
                    F = Format(Qt, "0")
                End If

                If Elem = 4 Then
                    F = Format(Sub_totLST, FORMATTO)
                End If


                If Elem = 5 Then
                    F = Format(100 - Sconto * 100, FORMATTO)
                End If


                If Elem = 6 Then
                    F = Format(Sub_Totale, FORMATTO)
                End If


                Dim CAN_PRINT_FIELD As Boolean = True

                If (InOff.StampoPrezNet And InOff.StampoPrezGross) <> 0 Then
                    'True o False Si possono usare i risultati normalmente.
                Else

                    If InOff.StampoPrezGross <> 0 Then

                        If Elem > 4 Then '...... Esempio se TabPosArray() ha 5 Elementi
                            CAN_PRINT_FIELD = False
                        Else
                            'True o False Si possono usare i risultati normalmente.
                        End If

                    ElseIf InOff.StampoPrezNet <> 0 Then

                        If Elem = 2 Then

                            CAN_PRINT_FIELD = False

                        ElseIf Elem = 4 Then

                            CAN_PRINT_FIELD = False

                        ElseIf Elem = 5 Then

                            CAN_PRINT_FIELD = False
                        Else
                            'True o False Si possono usare i risultati normalmente.
                        End If
                    End If
                End If

                If CAN_PRINT_FIELD Then

                    If Elem < TabCoulNum Then
                        F = F & tb
                    End If

                    SendPrn()
                End If

            Next

            F = "\"
            SendPrn()

SALTA_PZ:
            ' Accessories are checked from 1 up to GET_Num_Acc. Only those that pass IsAccSelected
            ' are printed and added to the totals.
            Dim CntPPP As Short = GET_Num_Acc()
            For CodAcc = 1 To CntPPP

                If IS_NEW_ACC() Then
                    ' For new-style accessories the record number is the counter plus 2;
                    ' GetFileAcsry_NEW for GARRINIX subtracts 3, so counter 1 reads sheet row 0.
                    AcsryRecNum = CodAcc + 2
                End If

                If IsAccSelected(CodAcc) Then

                    ' The price is multiplied by FattPrezzo except for MTL, CCN and CCN_ECM
                    ' models. It then goes through Set_CHANGE and finally SetDecimals, in that
                    ' order.
                    ValToPrint = CSng(AcsrPrice(CodAcc))

                    If IS_MTL() = False Then

                        If IS_CCN() = False And IS_CCN_ECM() = False Then
                            ValToPrint = ValToPrint * FattPrezzo
                        End If
                    End If

                    ValToPrint = Set_CHANGE(ValToPrint)
                    ValToPrint = SetDecimals(ValToPrint)

                    F = "\"
                    SendPrn()

                    F = accNam(2)

                    WRAP_TEXT()

                    Dim Pz As Single = ValToPrint

                    ' Qt is reused from the model row and overwritten here with the accessory's
                    ' piece count.
                    Qt = Give_Acc_Pieces(CodAcc)

                    Dim totLST As Single = Pz * Qt

                    ' Each net row is rounded before it is added to the total, while list rows are
                    ' added unrounded. The net total is therefore the sum of rounded rows.
                    Dim Tot As Single = SetDecimals(totLST * Sconto)

                    PREZ_TOT_LIST = PREZ_TOT_LIST + totLST
                    PREZ_TOT_NET = PREZ_TOT_NET + Tot

                    For Elem = 2 To TabCoulNum

                        If Elem = 2 Then
                            F = Format(Pz, FORMATTO)
                        End If

                        If Elem = 3 Then
                            F = Format(Qt, "0")
                        End If

                        If Elem = 4 Then
                            F = Format(totLST, FORMATTO)
                        End If


                        If Elem = 5 Then
                            F = Format(100 - Sconto * 100, FORMATTO)
                        End If

                        If Elem = 6 Then
                            F = Format(Tot, FORMATTO)
                        End If


                        Dim CAN_PRINT_FIELD As Boolean = True

                        If (InOff.StampoPrezNet And InOff.StampoPrezGross) <> 0 Then
                            'True o False Si possono usare i risultati normalmente.
                        Else

                            If InOff.StampoPrezGross <> 0 Then

                                If Elem > 4 Then

                                    CAN_PRINT_FIELD = False
                                Else

                                    'True o False Si possono usare i risultati normalmente.
                                End If

                            ElseIf InOff.StampoPrezNet <> 0 Then

                                If Elem = 2 Then
                                    CAN_PRINT_FIELD = False
                                ElseIf Elem = 4 Then
                                    CAN_PRINT_FIELD = False
                                ElseIf Elem = 5 Then
                                    CAN_PRINT_FIELD = False
                                Else

                                    'True o False Si possono usare i risultati normalmente.
                                End If
                            End If
                        End If

                        If CAN_PRINT_FIELD Then

                            If Elem < TabCoulNum Then
                                F = F & tb
                            End If

                            SendPrn()
                        End If

                    Next

                    F = "\"
                    SendPrn()
                End If

            Next

            F = "\"
            SendPrn()

            ' In the totals row, three tabs place the list total under column 4. The two tabs
            ' before the net total then reach column 6 when both are printed. With net only, two
            ' tabs reach the third stop of the F7 layout, which is the net column.
            F = Wtabelle2.FramLin()

            SendPrn()

            F = Format(PREZ_TOT_LIST, FORMATTO)

            lr = F
            If (InOff.StampoPrezNet And InOff.StampoPrezGross) <> 0 Then
                F = tb & tb & tb & F
            ElseIf InOff.StampoPrezGross <> 0 Then
                F = tb & tb & tb & F
            End If

            ' The list total is printed only when gross prices are shown, and the net total only
            ' when net prices are shown.
            If InOff.StampoPrezGross <> 0 Then
                SendPrn()
            End If

            F = Format(PREZ_TOT_NET, FORMATTO)

            lr = F

            If (InOff.StampoPrezNet And InOff.StampoPrezGross) <> 0 Then
                F = tb & tb & F
            ElseIf InOff.StampoPrezNet <> 0 Then
                F = tb & tb & F
            End If

            If InOff.StampoPrezNet <> 0 Then
                SendPrn()
            End If

            F = "\"
            SendPrn()

        Catch ex As Exception
            ' Any exception ends the table at that point and shows its full text in a message box.
            MsgBox(ex.ToString)
        End Try


    End Sub


    ''' <summary>
    ''' The parameter hides the module-level AcsryRecNum. GARRINIX looks up by position (record number
    ''' minus 3); an out-of-range number leaves AccLin_NEW holding the previously loaded row. Other
    ''' users search the accessory number column, where the first match wins and no match falls back
    ''' to row 0.
    ''' </summary>
    Sub GetFileAcsry_NEW(ByVal AcsryRecNum As Integer)
        'legge dati accessorio 

        If IsUser("GARRINIX") Then

            If Accessory_Strings_From_Sheet.GetUpperBound(0) >= AcsryRecNum - 3 Then
                AccLin_NEW = Accessory_Strings_From_Sheet(AcsryRecNum - 3)
            End If

        Else

            Dim EXIST_ACC_CODE As Boolean = False
            Dim PartNum As Integer

            For i = 0 To Accessory_Strings_From_Sheet.GetUpperBound(0)

                PartNum = Accessory_Strings_From_Sheet(i)(A_NEW_ACC._Col_ACC_NUM)

                If AcsryRecNum = PartNum Then

                    AccLin_NEW = Accessory_Strings_From_Sheet(i)
                    EXIST_ACC_CODE = True

                    Exit For

                End If
            Next

            If EXIST_ACC_CODE = False Then

                AccLin_NEW = Accessory_Strings_From_Sheet(0)


            End If

        End If

    End Sub

    Private Function AcsrPrice_New(ByVal CodAcc As Integer) As Double

        ' Each row is checked in order, and the first one whose accessory number equals CodAcc is
        ' used. If none matches, the result is 0.
        Dim Accessory_Strings_From_Sheet_UBOUND As Integer = Accessory_Strings_From_Sheet.GetUpperBound(0)

        Dim PartNum As Integer
        Dim STR_Price As Single
        Dim CODE_SAB As String

        For i = 0 To Accessory_Strings_From_Sheet_UBOUND

            PartNum = Accessory_Strings_From_Sheet(i)(A_NEW_ACC._Col_ACC_NUM)

            If CodAcc = PartNum Then

                ' The module-level AcsryRecNum and the AccLin_NEW loaded by GetFileAcsry stay set
                ' to this accessory after the call returns.
                AcsryRecNum = CodAcc
                GetFileAcsry()

                CODE_SAB = AccLin_NEW(A_NEW_ACC._Col_MAG_CODE_SAB)

                ' Val reads the leading numeric part of the cell, so text that is not numeric
                ' gives 0. The Double result is narrowed to Single.
                STR_Price = Val(AccLin_NEW(A_NEW_ACC._Col_Price))

                ' For GARREREL the sheet price is replaced by the SorteList_PRICES price keyed by
                ' stock code; a missing code yields 0, not the sheet price.
                If IsUser("GARREREL") Then

                    Dim SORTELIST_PRICE_STR As String = ""

                    If WTAB_DATITEC2.SorteList_PRICES.ContainsKey(CODE_SAB) Then
                        SORTELIST_PRICE_STR = WTAB_DATITEC2.SorteList_PRICES(CODE_SAB)
                    End If

                    STR_Price = Val(SORTELIST_PRICE_STR)

                End If

                Return STR_Price

            End If

        Next

        Return 0

    End Function
    ''' <summary>
    ''' Builds the accessory name from the row already in AccLin_NEW, so that row must be loaded
    ''' first. When CodeAlso is positive and the code cell is not blank, the code is added in
    ''' parentheses. For example, "Filter" with code "F1" becomes "Filter (F1)".
    ''' </summary>
    Public Function accNam_NEW(ByVal CodeAlso As Short) As String  'sigla accessorio
        'Ricava nome accessorio

        Dim NOME1 As String
        Dim NOME2 As String


        Dim Sigla As String

        Dim allin As String


        ' For SYROTOR CRSL models the name joins up to three description columns with ", ",
        ' skipping blank second and third parts.
        If IsUser("SYROTOR") And (IS_CRSL() Or IS_CRSL_ECM()) Then

            NOME1 = Trim(AccLin_NEW(A_NEW_ACC._Col_DESCR))
            NOME2 = Trim(AccLin_NEW(A_NEW_ACC._Col_DESCR + 1))
            Dim NOME3 As String = Trim(AccLin_NEW(A_NEW_ACC._Col_DESCR + 2))

            If NOME2 = "" Then
            Else
                NOME1 = NOME1 & ", " & NOME2
            End If

            If NOME3 = "" Then
            Else
                NOME1 = NOME1 & ", " & NOME3
            End If

            allin = NOME1

        Else
            allin = Trim(AccLin_NEW(A_NEW_ACC._Col_DESCR))

        End If


        If CodeAlso > 0 Then

            Sigla = Trim(AccLin_NEW(A_NEW_ACC._Col_ALFA_SIGLA_SAB))

            If Sigla = "" Then
            Else
                allin = allin & " (" & Sigla & ")"
            End If


        End If


        accNam_NEW = allin

    End Function
    ''' <summary>
    ''' Maps a key to a cell of the loaded row. "SIGLA" and "SIGLA_USER" read the same column, and
    ''' any other key returns an empty string.
    ''' </summary>
    Private Function Get_AccLin_NEW(ByVal a As String) As String

        If a = "SIGLA" Then
            Get_AccLin_NEW = AccLin_NEW(A_NEW_ACC._Col_ALFA_SIGLA_SAB)
        ElseIf a = "PARTE" Then
            Get_AccLin_NEW = AccLin_NEW(A_NEW_ACC._Col_MAG_CODE_SAB)
        ElseIf a = "SIGLA_USER" Then
            Get_AccLin_NEW = AccLin_NEW(A_NEW_ACC._Col_ALFA_SIGLA_SAB)
        Else
            Get_AccLin_NEW = ""
        End If

    End Function
    ''' <summary>
    ''' Rebuilds the accessory table only when the sheet name differs from the one loaded last time;
    ''' otherwise the cached rows are kept. AcsoryRecno(i) receives the accessory number of row i,
    ''' in sheet order.
    ''' </summary>
    Private Sub NEW_LOAD_ACCESSORIES()

        ' This call must run first so that NEW_ACC_XLS_SHEET_NAME holds the current sheet name
        ' before the comparison.
        A_NEW_ACC.NEW_ACC_XLSX_ACC_SHEET_PARMS()

        If PREVIOUS_XLS_SHEET_NAME <> A_NEW_ACC.NEW_ACC_XLS_SHEET_NAME Then

            Accessory_Strings_From_Sheet = A_NEW_ACC.NEW_ACC_CreateTable(A_NEW_ACC.NEW_ACC_XLS_SHEET_NAME)

            PREVIOUS_XLS_SHEET_NAME = A_NEW_ACC.NEW_ACC_XLS_SHEET_NAME

            For i = 0 To Accessory_Strings_From_Sheet.GetUpperBound(0)

                Dim PartNum As Integer = Accessory_Strings_From_Sheet(i)(A_NEW_ACC._Col_ACC_NUM)
                AccessoriesCalcs.AcsoryRecno(i) = PartNum

            Next

        End If

    End Sub

    ''' <summary>
    ''' Prints the technical data table with one column per saved speed, from
    ''' FIRST_POS_OF_SPEEDS_SAVED to LAST_POS_OF_SPEEDS_SAVED. It covers speed captions, airflow,
    ''' motor power, an optional current row, sound levels, dimensions, connections and a closing
    ''' speed-range line.
    ''' </summary>
    Private Sub PrintDatiTec()

        If OutType = vbvar.OUT_TYPE.MS_WORD_INVISIB Or OutType = vbvar.OUT_TYPE.MS_WORD_VISIB Then
            WORD_PrintDatiTec()
            Exit Sub
        End If

        If OutType = vbvar.OUT_TYPE.PDF2 Then
            PDF2_PrintDatiTec()
            Exit Sub
        End If

        If OutType = vbvar.OUT_TYPE.DOCX Then
            DOCX_PrintDatiTec()
            Exit Sub
        End If

        Dim Idx As Integer
        Dim TitleLine As String
        Dim SpeedLine As String

        ' All captions below come in order from block 34, so the FramLin calls must keep their
        ' order even where a row is skipped.
        Wtabelle2.FrameParm(34)

        TabCharPitch = 6

        TitleLine = Wtabelle2.FramLin()

        F = "\"
        SendPrn()

        Paragraf = -1         '...per centrare i tre elementi...

        F = TitleLine

        SendPrn()

        F = "\"
        SendPrn()

        '...........Add Lines with ", Motore: Resa"

        TitleLine = Wtabelle2.FramLin()

        ' The last character of the caption is dropped before speed names or the range name are
        ' appended to it.
        TitleLine = Left(TitleLine, Len(TitleLine) - 1)

        ' F holds the label used by the three-speed layout. SpeedLine is the caption of the ECM
        ' speed-value row.
        F = Wtabelle2.FramLin()
        SpeedLine = Wtabelle2.FramLin()

        Dim fstr As String = " ####0"

        ' The multi-column layout applies to the 1–10 V, all-speeds and five-speed ranges, and
        ' only when SCELTA() is False. Stops start at 32 mm and are spaced 10 mm apart, cut down
        ' to NumOfSpeeds; for example, 5 speeds give {32, 42, 52, 62, 72}.
        If (Selected_Speed_Range = InpPosSpeed_1_TO_10V Or Selected_Speed_Range = InpPosSpeed_ALL Or Selected_Speed_Range = InpPosSpeed_5Standard) And SCELTA() = False Then

            Dim TabPosArray() As Single = New Single() {32, 42, 52, 62, 72, 82, 92, 102, 112, 122}

            ReDim Preserve TabPosArray(NumOfSpeeds - 1)

            SetTabStops_RTFBox(TabPosArray)

            USE_TABS = True

            u = fstr

            F = Trim(TitleLine)

            For SpeedIdx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
                F = F & " " & H_SPEED_NAME(SpeedIdx)
            Next

            PRINT_TABLE_ROW(F, NUM_OF_SPEEDS_FILLED)

            F = "\"
            SendPrn()

            If IS_CRS_ECM() Then

                F = SpeedLine
                SendPrn()

                u = " ###.0"

                For SpeedIdx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED

                    ' For ECM models, each speed name is turned into a number by DecP and printed
                    ' with one decimal.
                    ValToPrint = DecP(H_SPEED_NAME(SpeedIdx))

                    ' Bold is switched on just before Print2 and off just after, so only the
                    ' selected speed's cell is emphasised. Every switch-on must be matched by a
                    ' switch-off.
                    If SpeedIdx = SELECTED_COLUMN And SCELTA() = False Then
                        SelectionFontBold(True)
                    End If

                    LefPack = 0

                    Print2()

                    If SpeedIdx = SELECTED_COLUMN And SCELTA() = False Then
                        SelectionFontBold(False)
                    End If

                Next

                F = "\"
                SendPrn()

            End If

        Else

            ' And binds tighter than Or, so this reads as (three-speed range And SCELTA() is
            ' False) Or ResaMax = -3. ResaMax = -3 alone is enough to choose this layout.
            If (Selected_Speed_Range = InpPosSpeed_3Standard) And SCELTA() = False Or inp(ActualPos).ResaMax = -3 Then
                SetTabStops_RTFBox(New Single() {38, 50, 62})

                USE_TABS = True

                PRINT_TABLE_ROW(F, NUM_OF_SPEEDS_FILLED)

                F = "\"
                SendPrn()

                If IS_CRS_ECM() Then

                    F = SpeedLine

                    For i = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
                        F = F & "  " & H_SPEED_NAME(i)
                    Next

                    PRINT_TABLE_ROW(F, NUM_OF_SPEEDS_FILLED)

                End If

                F = "\"
                SendPrn()

            Else

                ' In the fallback layout there is one stop at 40 mm. The spaces in the range name
                ' become Chr(160) non-breaking spaces, so the name stays together as one cell of a
                ' row that is printed with count 1.
                SetTabStops_RTFBox(New Single() {40})

                USE_TABS = True

                F = Speed_Range_Names_in_input_2(True)
                F = Replace(F, " ", Chr(160), 1, -1, CompareMethod.Binary)
                F = TitleLine & F

                PRINT_TABLE_ROW(F, 1)

                F = "\"
                SendPrn()

            End If

        End If

        F = Wtabelle2.FramLin()
        SendPrn()

        u = "#######0"

        ' Coil is set to 1 or 2 from CoilType before the airflow values are produced, and CCN and
        ' CCN_ECM models always use 1.
        If CoilType = 1 Then
            Coil = 1
        Else
            Coil = 2
        End If

        If IS_CCN() Or IS_CCN_ECM() Then
            Coil = 1
        End If

        If (Selected_Speed_Range = InpPosSpeed_1_TO_10V Or Selected_Speed_Range = InpPosSpeed_ALL Or Selected_Speed_Range = InpPosSpeed_5Standard) And SCELTA() = False Then

            u = fstr

            ' SpeedIdx is the module-level index read by GiveAirFlow. Each pass produces one value
            ' and prints it as one cell.
            For SpeedIdx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED

                GiveAirFlow()

                LefPack = 0

                If SpeedIdx = SELECTED_COLUMN Then
                    SelectionFontBold(True)
                End If

                Print2()

                If SpeedIdx = SELECTED_COLUMN Then
                    SelectionFontBold(False)
                End If

            Next

        Else

            ' Idx is copied into SpeedIdx because GiveAirFlow and the printing code read SpeedIdx,
            ' not the loop variable.
            For Idx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
                SpeedIdx = Idx

                GiveAirFlow()

                LefPack = 0

                Print2()
            Next

        End If

        F = "\"
        SendPrn()

        F = Wtabelle2.FramLin()
        SendPrn()

        For Idx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED

            SpeedIdx = Idx

            ' For single-speed units, MotorW_1speed fills every column.
            If NumOfSpeeds_Full = 1 Then
                ValToPrint = MotorW_1speed
            Else
                ValToPrint = H_MotorW(SpeedIdx)
            End If

            LefPack = 0

            If Selected_Speed_Range = InpPosSpeed_ALL And SCELTA() = False Then

                If SpeedIdx = SELECTED_COLUMN Then
                    SelectionFontBold(True)
                End If

            End If

            Print2()

            If Selected_Speed_Range = InpPosSpeed_ALL And SCELTA() = False Then

                If SpeedIdx = SELECTED_COLUMN Then
                    SelectionFontBold(False)
                End If

            End If

        Next

        F = "\"
        SendPrn()

        ' The caption is read even when the current row is skipped, so later FramLin calls stay in
        ' step.
        f1 = Wtabelle2.FramLin()
        u = "##0.00"

        ' The current row prints only for MELREMEX and these model families.
        If IsUser("MELREMEX") And (IS_CRSO() Or IS_CRS_ECM() Or IS_CRSL() Or IS_CRSL_ECM() Or IS_MTL() Or IS_CRSL() Or IS_CRSL_ECM() Or IS_MTL_ECM()) Then


            F = "\"
            SendPrn()

            F = f1

            SendPrn()

            For Idx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED

                SpeedIdx = Idx

                Dim MOTW As Single

                If NumOfSpeeds_Full = 1 Then
                    MOTW = CSng(MotorW_1speed)
                Else
                    MOTW = CSng(H_MotorW(SpeedIdx))
                End If

                Dim COS As Single

                If IS_CRSO() Or IS_MTL() Or IS_CRSL() Then
                    COS = 0.96
                Else
                    COS = 0.54
                End If

                Dim Amp As Single

                ' The value is MOTW / 230 / COS. For example, 110.4 / 230 / 0.96 = 0.50 and 62.1 /
                ' 230 / 0.54 = 0.50, both printed with the "##0.00" pattern.
                Amp = CSng(MOTW / 230 / COS)

                ValToPrint = Amp

                LefPack = 0

                If Selected_Speed_Range = InpPosSpeed_ALL And SCELTA() = False Then

                    If SpeedIdx = SELECTED_COLUMN Then
                        SelectionFontBold(True)
                    End If

                End If

                Print2()

                If Selected_Speed_Range = InpPosSpeed_ALL And SCELTA() = False Then

                    If SpeedIdx = SELECTED_COLUMN Then
                        SelectionFontBold(False)
                    End If

                End If

            Next

        End If

        '............... DBA.........................

        DEFINE_DBA_OUT()

        ' DEFINE_DBA_OUT must run first. The order is then the w total, out and in rows, followed
        ' by the p total, out and in rows. The in and out rows appear only when DEFINE_DBA_OUT
        ' found a positive inlet value.
        If DBA_LINE_RQRD Then PrintDBA(2, 1)
        If DBA_InOut_LINES_RQRD Then PrintDBA(2, 3)
        If DBA_InOut_LINES_RQRD Then PrintDBA(2, 2)
        If DBA_LINE_RQRD Then PrintDBA(1, 1)
        If DBA_InOut_LINES_RQRD Then PrintDBA(1, 3)
        If DBA_InOut_LINES_RQRD Then PrintDBA(1, 2)
        '.... End stampa dBA.....

        '..... Dimensions......
        Dim PLK As String = ""
        Dim A1 As String = ""
        ' Give_Dimensions fills A1, f1 and PLK by reference. The block is printed only when f1 is
        ' not empty, with PLK appended to the A1 line when present.
        Give_Dimensions(A1, f1, PLK)

        If f1 <> "" Then
            F = "\"
            SendPrn()

            F = A1

            If PLK <> "" Then
                F = F & " " & PLK
            End If

            SendPrn()


            F = f1
            SendPrn()
        End If


        '...... End Dimensions ...................

        '..... Connections....................

        If IsUser("OEM") Then

            Dim F8 As String = ""
            Dim A2 As String = ""
            Dim F9 As String = ""
            Dim A3 As String = ""

            ' Give_Connections fills four strings by reference. The second pair is printed only
            ' when NumOfCoils is 2.
            Give_Connections(F9, F8, A3, A2)


            F = "\"
            SendPrn()

            F = F9
            SendPrn()

            F = F8
            SendPrn()

            If NumOfCoils = 2 Then

                F = "\"
                SendPrn()

                F = A3
                SendPrn()

                F = A2
                SendPrn()

            End If

        End If

        '....... End Connections ...............

        '...... Speed Range....................

        TitleLine = Wtabelle2.FramLin()

        ' The closing line prints only when its trimmed text is longer than 10 characters.
        If Len(Trim(TitleLine)) > 10 Then
            F = "\"
            SendPrn()

            F = TitleLine
            SendPrn()

        End If

        F = "\"

        SendPrn()

        F = "\"
        SendPrn()

        ' Tabs are switched off so that output after this table is not laid out on its tab stops.
        USE_TABS = False

    End Sub
    ''' <summary>
    ''' Reads six captions and fills DBA_VALS for each saved speed. The first index is 2 for the w
    ''' rows and 1 for the p rows. The second index is 1 for the total, 2 for inlet and 3 for
    ''' outlet. For single-speed units, every column gets the same values.
    ''' </summary>
    Private Sub DEFINE_DBA_OUT()

        Dim MotorW_in As Single

        DBA_TEXT(2, 1) = Wtabelle2.FramLin()
        DBA_TEXT(2, 2) = Wtabelle2.FramLin()  '"dBA-w,in"
        DBA_TEXT(2, 3) = Wtabelle2.FramLin()  '"dBA-w,out"
        DBA_TEXT(1, 1) = Wtabelle2.FramLin()
        DBA_TEXT(1, 2) = Wtabelle2.FramLin() '"dBA-p,in"
        DBA_TEXT(1, 3) = Wtabelle2.FramLin() '"dBA-p,out"

        DBA_LINE_RQRD = True
        DBA_InOut_LINES_RQRD = False

        For Idx As Short = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED

            If NumOfSpeeds_Full = 1 Then
                MotorW_in = DBAW_in_1speed
                DBA_VALS(2, 1, Idx) = DBAW_1speed
                DBA_VALS(2, 2, Idx) = DBAW_in_1speed
                DBA_VALS(2, 3, Idx) = DBAW_out_1speed

                DBA_VALS(1, 1, Idx) = DBAp_1speed
                DBA_VALS(1, 2, Idx) = DBAp_in_1speed
                DBA_VALS(1, 3, Idx) = DBAp_out_1speed

            Else
                MotorW_in = H_DBAW_in(Idx)

                DBA_VALS(2, 1, Idx) = H_DBAW(Idx)
                DBA_VALS(2, 2, Idx) = H_DBAW_in(Idx)
                DBA_VALS(2, 3, Idx) = H_DBAW_out(Idx)
                DBA_VALS(1, 1, Idx) = H_DBAp(Idx)
                DBA_VALS(1, 2, Idx) = H_DBAp_in(Idx)
                DBA_VALS(1, 3, Idx) = H_DBAp_out(Idx)
            End If

            ' A positive w inlet value at any speed turns on the inlet and outlet rows, and the
            ' flag is never cleared again within the loop. DBA_LINE_RQRD is always set to True.
            If MotorW_in > 0 Then
                DBA_InOut_LINES_RQRD = True
            End If

        Next

    End Sub
    ''' <summary>
    ''' Prints the caption stored in DBA_TEXT and then one cell per saved speed. Under the
    ''' all-speeds range the selected column is bold, and the row ends with a row break.
    ''' </summary>
    Private Sub PrintDBA(ByVal W_P_idx As Integer, ByVal in_out_idx As Integer)

        F = DBA_TEXT(W_P_idx, in_out_idx)
        SendPrn()

        For i = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED

            LefPack = 0
            ValToPrint = DBA_VALS(W_P_idx, in_out_idx, i)

            If Selected_Speed_Range = InpPosSpeed_ALL And SCELTA() = False Then

                If i = SELECTED_COLUMN Then
                    SelectionFontBold(True)
                End If

            End If

            Print2()

            If Selected_Speed_Range = InpPosSpeed_ALL And SCELTA() = False Then

                If i = SELECTED_COLUMN Then
                    SelectionFontBold(False)
                End If

            End If

        Next

        F = "\"
        SendPrn()

    End Sub
    ''' <summary>
    ''' Each message is chosen by setting X before PrintAll. MTL_ECM models print 85, 71, 7, 87 and
    ''' 88 in that order, while other models print 85 through 88.
    ''' </summary>
    Private Sub PrtDescrMT()
        '..Print messages selected in the selected language or paragraph

        If IS_MTL_ECM() Then

            X = 85
            Paragraf = -1 - 0
            PrintAll()

            X = 71
            Paragraf = -1 - 0
            PrintAll()


            X = 7
            Paragraf = -1 - 0
            PrintAll()


            X = 87
            Paragraf = -1 - 0
            PrintAll()

            X = 88
            Paragraf = -1 - 0
            PrintAll()

            Exit Sub

        End If


        For X = 85 To 88

            Paragraf = -1 - 0
            PrintAll()
        Next


    End Sub

    ''' <summary>
    ''' Prints messages 98 to 105. For CCN_ECM models, message 9 takes the place of 102. X is set on
    ''' each pass because PrintAll reads it.
    ''' </summary>
    Private Sub PrtDescrCCN()
        For i = 98 To 105

            X = i

            If IS_CCN_ECM() AndAlso X = 102 Then
                X = 9
            End If

            Paragraf = -1 - 0
            PrintAll()
        Next

    End Sub
End Module
