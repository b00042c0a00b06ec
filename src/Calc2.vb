' Runs the fan-coil selection calculation and fills the result grid (Txts) and Values_From_Calc
' with one row per accepted candidate. ExeCalc runs Calcolo once or twice depending on QualiFun,
' with Fun 1 for heating and Fun 2 for cooling. Each pass loops over model sizes, coil types and
' speeds, asks OneModelCalc whether a candidate passes the input, power-tolerance, availability
' and noise tests, and hands accepted ones to OneModel_OUT. Nearly all state is shared through
' module fields and globals such as mdIdx, CoilType, ActualSpeedIdx_of_Calc2, NumOfRows, PCalc,
' PSE, MotorW and the dBA fields, so the OUT_ routines depend on the order OneModel_OUT calls them
' in. In a two-function run the second pass reuses what the first saved: the size range, the coil
' per size and speed, the water flow and the voltage. ErMesg reports errors and sets
' Parm.PressedKey to 10, which makes ExeCalc stop.
Option Strict Off
Option Explicit On
Module Calc2
    ''' <summary>
    ''' Margin of each grid row, in percent over the requested power. OUT_SAVE_DATA_OF_ONE_MODEL
    ''' stores it at the row's index and ExeCalc scans it to choose the default row. The 0–400 size
    ''' matches the 400-row cutoff that OneModelCalc applies while power checks are on.
    ''' </summary>
    Private Margin(0 To 400) As Single
    Private NoiseCriteria As Single
    Private ThrowDistance As Single
    Private MotorW As Single
    ''' <summary>
    ''' Coil type accepted for each (CoilTypeIdx, mdIdx, ActualSpeedIdx_of_Calc2).
    ''' OUT_SAVE_DATA_OF_ONE_MODEL writes it in the first pass and Coil_Checked reads it in the
    ''' second pass. ExeCalc resets the entries to -1, so a combination that was never accepted
    ''' cannot equal any CoilType.
    ''' </summary>
    Private CoilTypeTab(0 To 10, 0 To 10, 0 To 20) As Short
    Private SPEED_NAME As String
    Private kPaFormatter As String
    Private AirFlowM3h As Single
    Private ActualModelName As String
    Private MODEL_DESCR_BY_EXECUTION As String
    Private ActualModelName_GARREREL As String
    Private WasFirstFunctCertif As Boolean
    ''' <summary>
    ''' Sound levels of the current candidate. The plain DBAp/DBAw pair is shown and filtered for
    ''' most series. The _in/_out/_global values are filled only by the series branches in
    ''' OneModelCalc_dBA that have their own noise tables, and there each p value is the matching w
    ''' value minus 9. OneModelCalc_dBA zeroes the _in/_out/_global values at the start of each
    ''' candidate.
    ''' </summary>
    Private DBAp As Single, DBAp_out As Single, DBAp_global As Single, DBAp_in As Single
    Private DBAw As Single, DBAw_out As Single, DBAw_global As Single, DBAw_in As Single
    ''' <summary>
    ''' Noise rating of the current candidate, set in OneModelCalc_dBA only under one user profile.
    ''' Under that profile it is also the value compared with the requested noise limit.
    ''' </summary>
    Private NoiseR As Single
    '---
    Private FirstPass As Boolean ' Note (1)
    ''' <summary>
    ''' Progress counters. The Full values are the sizes of the speed loop, of speed × coil type,
    ''' and of that × model sizes; they are computed on the first pass only. The Actual values give
    ''' the current position in each of those loops.
    ''' </summary>
    Private FullMedial As Short
    Private FullIntern As Short
    Private FullExtern As Short
    Private ActualMedial As Short
    Private ActualIntern As Short
    Private ActualExtern As Short
    ''' <summary>
    ''' Speed loop index shared by the whole module. Calcolo and CalcoloByVolts set it.
    ''' ControlloDati, Coil_Checked, OneModelCalc_dBA, PROGRESS_STRING and
    ''' OUT_SAVE_DATA_OF_ONE_MODEL read it to index speed tables and to record the row's speed
    ''' position.
    ''' </summary>
    Private ActualSpeedIdx_of_Calc2 As Short
    ''' <summary>
    ''' Copy of the input FanType taken at the start of ExeCalc. Some FC lookups in this module
    ''' index with FanType2 and others with FanType; both hold the same input value here.
    ''' </summary>
    Private FanType2 As Short
    '---
    Private Selection_Not_Possible_Message As String
    Private Error_In_Temperature_Values_Message As String
    ''' <summary>
    ''' Coil loop counter in Calcolo, which copies it into CoilType. It is also the first index of
    ''' CoilTypeTab and the medial position in PROGRESS_STRING.
    ''' </summary>
    Private CoilTypeIdx As Short
    Private k As Short
    Private Fglycol As Single
    Private PRisc As Single 'Potenza di Riscaldamento
    'F32 * SR * ROA * (t1 - t2)* NR
    Private PTot As Single 'Potenza Totale di Raffreddamento  F32 * SR * ROA * (h1 - h2)* NR
    ''' <summary>
    ''' PCalc starts as PRisc or PTot. OneModel_OUT then subtracts motor power from it in cooling,
    ''' and OUT_CERTIF_DATA may replace it with a tabulated value. Whatever remains is saved as the
    ''' row's Power.
    ''' </summary>
    Private PCalc As Single 'Potenza da utilizzare per fare i confronti (') potenza totale o sensibile
    ''' <summary>
    ''' PRef is the value the tolerance tests and CalcoloByVolts compare with PR. It equals PCalc,
    ''' except in cooling when the input asks for sensible power, where it is PSE.
    ''' </summary>
    Private PRef As Single 'cfr. se t1 > TH Ret = PRR Else Ret = PSensEff
    Private Perc As Single
    Private PREZ As Single
    Private CodiceMagaz As String, DIMENSION As String
    ''' <summary>
    ''' Flags in this group use VB's -1 for True and 0 for False. PrintPercen -1 makes OneModel_OUT
    ''' write Perc into the margin column.
    ''' </summary>
    Private PrintPercen As Short 'flag
    ''' <summary>
    ''' -1, set by Calcolo_Prelim, disables the tolerance and row-count tests in OneModelCalc.
    ''' Calcolo_First_Last_Model sets it to 0 only for a single-function run or a first pass, and
    ''' only when ResaMax is not -2.
    ''' </summary>
    Private DontChkPower As Short 'flag
    ''' <summary>
    ''' Reset to 0 at the start of each pass and set to -1 as soon as a candidate gets past the
    ''' power tests. The upper tolerance limit only rejects candidates once it is set, so the first
    ''' candidate that reaches the window is never rejected as over tolerance.
    ''' </summary>
    Private trov As Short 'variabili di servizio: flag
    Private y1 As Short
    Private y0 As Short
    Private b As String
    Private a As String
    Private C As String
    ''' <summary>
    ''' First grid row of the current block. The num column counts from it, so the second block of a
    ''' two-function run starts again at 1.
    ''' </summary>
    Private Y3MIN As Short 'valore minimo di y
    Private v As Single
    Private PrgrsBarIdx As Short
    Private PrgrsBarMax As Short
    Private ExtPress As Short
    ''' <summary>
    ''' Coil column used for airflow lookups in OUT_AIR_DAT. Most series use 1 for CoilType 1 and 2
    ''' otherwise; CRT and SK types override it from NumCoils.
    ''' </summary>
    Private Coil As Short
    Private FanType As Short
    Private NumCoils As Short
    Private NumOfCoilTypes As Short
    ''' <summary>
    ''' dB offset returned by DBA_PARAMETERS. It is subtracted from table levels and later added
    ''' back to form DBAw.
    ''' </summary>
    Private Diff_dB As Short
    ''' <summary>
    ''' Execution index used for the price, model and description lookups in OneModel_OUT. ExeCalc
    ''' forces it to 4 for the MTL and CRS/CRSL series.
    ''' </summary>
    Private Esec As Short
    ''' <summary>
    ''' Copy of the input ResaMax. A value of 0 enables the margin computation and the default row
    ''' choice. A value of -2 keeps the power checks off even in a first pass.
    ''' </summary>
    Private ResaMax As Short
    '-----------------------------------------------------------
    Public Sub ExeCalc()
        ' Entry point of a selection. It prepares per-run state, runs Calcolo once or twice
        ' depending on QualiFun, trims the two result blocks to their common sizes and picks a
        ' default row. An exception anywhere ends the run with error code 54.
        Try
            ResaMax = INP(ActualPos).ResaMax
            FanType = INP(ActualPos).FanType
            FanType2 = FanType
            ' y2min and y2max stay 0 unless a second block is calculated. Only the two-function
            ' branch below reads them.
            y2min = 0
            y2max = 0
            Set_Columns_Order() ' updates HidCols, HeadCols, NumOfCols
            Set_Columns_HEADING()
            NumCoils = INP(ActualPos).NumOfCoils
            FanType = INP(ActualPos).FanType
            Esec = INP(ActualPos).Esecuz
            ' The override covers MTL and the ECM variants as well as the two series named in the
            ' comment. Every Exec and CVP/CFF lookup in OneModel_OUT uses Esec, so the override
            ' changes the prices and model names found.
            If IS_MTL() Or IS_MTL_ECM() Or IS_CRSO() Or IS_CRS_ECM() Or IS_CRSL() Or IS_CRSL_ECM() Then
                Esec = 4 'con funzione staffa per CRSO e CRSL
            End If
            ' FrameParm(46) has to come before the two FramLin reads. The first read becomes the
            ' selection-not-possible text and the second the temperature-error text, so swapping
            ' the reads would swap the messages.
            Wtabelle2.FrameParm(46)
            Selection_Not_Possible_Message = Wtabelle2.FramLin()
            Error_In_Temperature_Values_Message = Wtabelle2.FramLin()

            ' GlycolConcIdx 0 gives a factor of 1. Indices 1–2, 3–4 and anything above each take
            ' their own fixed factor. A negative index matches the first Is <= 2 case.
            Select Case INP(ActualPos).GlycolConcIdx
                Case 0
                    GCP = 1.0F
                Case Is <= 2
                    GCP = 0.9794319F
                Case Is <= 4
                    GCP = 0.9596929F
                Case Else
                    GCP = 0.92250925F
            End Select

            ' Sets every CoilTypeTab entry from index 1 upward in the coil and speed dimensions to
            ' -1. A second pass in Coil_Checked therefore only accepts coils recorded earlier in
            ' this same run. The loops use the shared counters, so those counters are left at
            ' their end values.
            For mdIdx = 0 To UBound(CoilTypeTab, 2)
                For CoilTypeIdx = 1 To UBound(CoilTypeTab, 1)
                    For ActualSpeedIdx_of_Calc2 = 1 To UBound(CoilTypeTab, 3)
                        CoilTypeTab(CoilTypeIdx, mdIdx, ActualSpeedIdx_of_Calc2) = -1
                    Next ActualSpeedIdx_of_Calc2
                Next CoilTypeIdx
            Next mdIdx
            ' Rows are counted from 0, so the first block always starts at row 1. If no row is
            ' added, ymax ends up at 0 and ymax < ymin signals an empty result.
            NumOfRows = 0
            ymin = NumOfRows + 1
            Y3MIN = ymin
            ' FirstPass is True here and becomes False only before the second pass of a
            ' two-function run. It controls only the progress window and progress counter. The
            ' second-pass behaviour of Calcolo_First_Last_Model, Coil_Checked and CalcoloByVolts
            ' is chosen from QualiFun and Fun instead.
            FirstPass = True ' Note (1)
            ' QualiFun 1 runs heating only and 2 runs cooling only. Values 3 and 5 run cooling
            ' then heating, and 4 and 6 run heating then cooling. After every pass, a PressedKey
            ' of 10 left by ErMesg stops the run before results are trimmed or chosen.
            If INP(ActualPos).QualiFun = 1 Then
                Fun = 1
                Call Calcolo()
                ymax = NumOfRows
                If Parm.PressedKey = 10 Then Exit Sub
            End If
            If INP(ActualPos).QualiFun = 2 Then
                Fun = 2
                Call Calcolo()
                ymax = NumOfRows
                If Parm.PressedKey = 10 Then Exit Sub
            End If
            If INP(ActualPos).QualiFun = 3 Or INP(ActualPos).QualiFun = 5 Then
                'prima il raffrescamento
                Fun = 2
                Call Calcolo()
                ymax = NumOfRows
                If Parm.PressedKey = 10 Then Exit Sub
                ' Inserts a blank separator row between the blocks, so the second block starts two
                ' rows after the first ends. For example, with ymax 12 the blank row is 13 and
                ' y2min is 14.
                Call LoadOneLineOfTXTS()
                'adesso il riscaldo
                Fun = 1
                y2min = NumOfRows + 1
                Y3MIN = y2min 'prima del nuovo: y(y2min-1) cooling , y(y2min) heating
                FirstPass = False ' Note (1)
                Call Calcolo()
                y2max = NumOfRows
                If Parm.PressedKey = 10 Then Exit Sub
            End If

            If INP(ActualPos).QualiFun = 4 Or INP(ActualPos).QualiFun = 6 Then
                'prima il riscaldo
                Fun = 1
                Call Calcolo()
                ymax = NumOfRows
                If Parm.PressedKey = 10 Then Exit Sub
                ' Same separator as in the cooling-first branch. Here the first block holds
                ' heating rows and the second holds cooling rows.
                Call LoadOneLineOfTXTS()
                'adesso il raffresc.
                Fun = 2
                y2min = NumOfRows + 1
                Y3MIN = y2min 'prima del nuovo: y(y2min-1) heating , y(y2min) cooling
                FirstPass = False ' Note (1)
                Call Calcolo()
                y2max = NumOfRows
                If Parm.PressedKey = 10 Then Exit Sub
            End If

            ' ymax < ymin means the first block produced no rows. For a two-function run this is
            ' checked before the blocks are compared.
            If ymax < ymin Then
                FANCOIL_SELECTION_ERROR_MESSAGE = Selection_Not_Possible_Message
                Call Unload_PROGRESS_OF_CALC()
                Call ErMesg()
                Exit Sub
            End If

            If (INP(ActualPos).QualiFun <= 2) Then
                If ymax < ymin Then
                    Call Unload_PROGRESS_OF_CALC()
                    FANCOIL_SELECTION_ERROR_MESSAGE = Selection_Not_Possible_Message
                    Call ErMesg()
                    Exit Sub
                End If
            Else
                ' For a two-function run, narrows the first block to the size range of the second.
                ' Leading rows whose md is below the md at y2min are dropped, then trailing rows
                ' whose md is above the md at y2max. For example, first-block sizes 2,2,3,4,5,6
                ' and second-block sizes 3–5 keep the rows with sizes 3, 4 and 5. This relies on
                ' rows being in ascending md order, as the size-outer loop in Calcolo produces.
                y0 = ymin
                For k = y0 To ymax
                    If Values_From_Calc(k).md >= Values_From_Calc(y2min).md Then Exit For
                    ymin = ymin + 1
                Next k
                If ymax < ymin Then
                    Call Unload_PROGRESS_OF_CALC()
                    FANCOIL_SELECTION_ERROR_MESSAGE = Selection_Not_Possible_Message
                    Call ErMesg()
                    Exit Sub
                End If
                y1 = ymax
                ' Walks back from the end so that only trailing rows are cut. Rows in the middle
                ' are never removed even if their size is missing from the second block.
                For k = y1 To ymin Step -1
                    If Values_From_Calc(k).md <= Values_From_Calc(y2max).md Then Exit For
                    ymax = ymax - 1
                Next k
                If ymax < ymin Then
                    Call Unload_PROGRESS_OF_CALC()
                    FANCOIL_SELECTION_ERROR_MESSAGE = Selection_Not_Possible_Message
                    Call ErMesg()
                    Exit Sub
                End If
            End If
            ' Default selection when ResaMax is 0 and nothing is chosen yet. Scelto starts at ymin
            ' and moves to the first row in ymin..ymax with a positive margin. Because Perc_min
            ' starts at 999, any margin below 999 passes and the loop stops at that row. For
            ' margins -3, 0, 4.5 and 2, the third row is chosen.
            Dim Perc_min As Single = 999.0F
            If ResaMax = 0 Then
                If INP(ActualPos).Scelto < 0 Then
                    INP(ActualPos).Scelto = ymin
                    For k = ymin To ymax
                        If Margin(k) > 0 Then
                            If Margin(k) < Perc_min Then
                                INP(ActualPos).Scelto = k
                                Perc_min = Margin(k)
                                Exit For
                            End If
                        End If
                    Next
                    INP(ActualPos).SelectedUnit = INP(ActualPos).Scelto
                End If
            End If
        Catch ex As Exception
            ' Any exception in the run leaves code 54 for the caller and shows the exception text.
            FANCOIL_SELECTION_ERROR_CODE = 54
            DoMsgBox(ex.ToString(), 30000)
        End Try
    End Sub
    ' Note (1)
    '   il controllo per il riscaldamento nel caso di macchina bifunzione avviene 
    '   successivamente al raffrescamento per cui si devono conservare alcune
    '   variabili dal raffrescamento.    
    '   caso di Calc=3 o =5
    Private Sub LoadOneLineOfTXTS()
        ' Appends a grid row. NumOfRows is advanced first, so the new row's index is NumOfRows.
        ' Txts grows in its second dimension only when needed, because ReDim Preserve can resize
        ' only the last dimension. Every column of the row is then blanked, so text left over from
        ' an earlier, longer run never appears.
        NumOfRows = NumOfRows + 1
        Dim us1 As Integer = UBound(Txts, 1) 'nr  colonne visualizzate sulla griglia
        If UBound(Txts, 2) < NumOfRows Then
            ReDim Preserve Txts(us1, NumOfRows)
        End If
        For i As Integer = 0 To us1
            Txts(i, NumOfRows) = ""
        Next
    End Sub

    Private Sub ErMesg()
        ' Shows the pending error text, then sets PressedKey to 10, which ExeCalc checks after
        ' each pass to stop. The message is left as "*" so it is no longer empty. ControlloDati
        ' resets it to "" at the start of the next candidate check.
        Dim ErStr As String = FANCOIL_SELECTION_ERROR_MESSAGE
        DoMsgBox(ErStr, 30000)
        FANCOIL_SELECTION_ERROR_MESSAGE = ErStr
        Parm.PressedKey = 10 'vedi Display.Windows.Forms.Form at tastiera()
        FANCOIL_SELECTION_ERROR_MESSAGE = "*"
    End Sub
    Private Sub ControlloDati()
        ' Checks the inputs for the current candidate. Problems are reported only through
        ' FANCOIL_SELECTION_ERROR_MESSAGE and code 6, and OneModelCalc treats any non-empty
        ' message as failure. The message is cleared first so each candidate starts unflagged.
        Try
            FANCOIL_SELECTION_ERROR_MESSAGE = ""
            ' With AutoWaterFlow on (a single-coil second pass of QualiFun 5, or a single-size
            ' QualiFun 5 run), QW is copied from the first saved row with the same coil, md and
            ' speed index. TU is set 0.1 below TE for Fun 1 and 0.1 above TE for Fun 2, and QW
            ' falls back to 300 when no row matches.
            If AutoWaterFlow Then
                QW = 0
                For j As Integer = ymin To ymax ' è lo stesso coil esaminato con lo stesso Speed
                    If CoilTypeTab1(j) = CoilType And mdIdx = Values_From_Calc(j).md And ActualSpeedIdx_of_Calc2 = Values_From_Calc(j).ForTo_Speed_Value Then
                        QW = Values_From_Calc(j).qw
                        Exit For
                    End If
                Next j
                If Fun = 1 Then
                    TU = CSng(TE - 0.1)
                Else
                    TU = CSng(TE + 0.1)
                End If
                If QW = 0 Then
                    QW = 300
                End If
            ElseIf IsWaterTemp Then
                QW = 0
            End If
            ' For Fun 1 the check needs TE > TS, and with IsWaterTemp also TE > TU > TS. For Fun 2
            ' it needs TE < TS, TE < TU with IsWaterTemp, and TE < TH <= TS with IsAirTh. For
            ' example, Fun 2 with TE 7, TU 12, TS 27 and TH 19 passes all three tests. Every
            ' failure writes the same message.
            If Fun = 1 Then
                If IsWaterTemp And (TE <= TU Or TU <= TS) Then
                    FANCOIL_SELECTION_ERROR_MESSAGE = Error_In_Temperature_Values_Message
                    FANCOIL_SELECTION_ERROR_CODE = 6
                End If
                If TE <= TS Then
                    FANCOIL_SELECTION_ERROR_MESSAGE = Error_In_Temperature_Values_Message
                    FANCOIL_SELECTION_ERROR_CODE = 6
                End If
            ElseIf Fun = 2 Then
                If IsWaterTemp And TE >= TU Then
                    FANCOIL_SELECTION_ERROR_MESSAGE = Error_In_Temperature_Values_Message
                    FANCOIL_SELECTION_ERROR_CODE = 6
                End If
                If TE >= TS Then
                    FANCOIL_SELECTION_ERROR_MESSAGE = Error_In_Temperature_Values_Message
                    FANCOIL_SELECTION_ERROR_CODE = 6
                End If
                If IsAirTh And (INP(ActualPos).TH <= TE Or INP(ActualPos).TH > TS) Then
                    FANCOIL_SELECTION_ERROR_MESSAGE = Error_In_Temperature_Values_Message
                    FANCOIL_SELECTION_ERROR_CODE = 6
                End If
            End If
        Catch ex As Exception
            ' An exception only shows its text; the error message keeps whatever was set before
            ' the exception.
            DoMsgBox(ex.ToString(), 30000)
        End Try
    End Sub

    'to select right parameters for DBA on MELREMEX
    Sub DBA_PARAMETERS(ByVal NumCoils As Short, ByVal CoilType As Short, ByRef i As Short, ByRef Delta_dB As Short)
        ' Returns, through ByRef i, which column of the SP(...).dBa table fits this series and
        ' coil arrangement. It returns, through Delta_dB, how much to subtract from the table
        ' level. When no branch sets i, as for a CoilType outside 1–4 in the generic case, i keeps
        ' the value the caller passed in.
        If IS_CRR() Or IS_CRR_ECM() Or IS_CFR() Or IS_CFF_ECM() Then
            i = 1 'CRR
        ElseIf IS_CVP() Or IS_CVP_ECM() Or IS_CRC() Or IS_CRC_ECM() Or IS_CRSO() Or IS_CRS_ECM() Or IS_CRSL() Or IS_CRSL_ECM() Then
            If NumCoils = 1 Then
                i = 1 'CVP or 1 Coil ;CRS
            Else
                i = 2 'CVP or 1 Coil ;CRS
            End If
        ElseIf IS_SK() Or IS_SKECM() Or IS_SKJECM() Then
            i = 1
        ElseIf IS_CCN() Or IS_CCN_ECM() Or IS_CRT() Or IS_CRTECM() Or IS_MTL() Or IS_MTL_ECM() Then
            i = 1
        Else
            ' Generic series map CoilType 1 to column 1, CoilType 2 to column 3, and CoilTypes 3
            ' and 4 to column 2.
            If CoilType = 1 Then
                i = 1 '=>standard
            ElseIf CoilType = 2 Then
                i = 3 '=>double
            ElseIf CoilType = 3 Then
                i = 2 '=>medium
            ElseIf CoilType = 4 Then
                i = 2 '=>medium
            End If
        End If
        ' Later assignments win. The default of 9 becomes 0 for the alternate program version and
        ' for SK/SKECM. Under one user profile, CRC types get 12 when the return-air-side setting
        ' is 3.
        Delta_dB = 9 'difference between dBi and dBa
        If ATLAS_PROGRAM_VERSION Then
            Delta_dB = 0 'CALC only dBA
        End If
        If IS_SK() Or IS_SKECM() Then
            Delta_dB = 0 ' as MELREMEX prog.
        End If
        If IsUser("MELREMEX") Then
            If IS_CRC() OrElse IS_CRC_ECM() Then
                If Is_Melremex_RETURN_AIR_SIDE = 3 Then
                    Delta_dB = 12
                End If
            End If
        End If
    End Sub

    Private Function OneModelCalc() As Short
        ' Evaluates the current candidate (mdIdx, CoilType, speed, Fun). It returns calc_exit.OK
        ' only when the input check, coil calculation, power window, coil availability and noise
        ' limit all pass; any other value names the first test that failed. On success it leaves
        ' PRisc or PTot, PCalc, PRef, Perc, trov and ActualModelName set for OneModel_OUT.
        Try
            OneModelCalc = calc_exit.OK
            ' Set first so that an early exit never leaves the previous candidate's name in place.
            ActualModelName = "--"
            Dim qual As Short = INP(ActualPos).QualiFun
            Call ControlloDati()
            ' A non-empty message shows the message box through ErMesg, which also sets PressedKey
            ' to 10 and so stops ExeCalc after the pass.
            If FANCOIL_SELECTION_ERROR_MESSAGE <> "" Then
                Call ErMesg()
                OneModelCalc = calc_exit.ControlloDati
                Exit Function
            End If
            ' COIL_PERFORMANCE_CALC reports problems through the error message. A missing model
            ' ends the candidate as CoilCalc with the message kept. An out-of-airflow result is
            ' cleared, so the candidate is dropped without a message box.
            EcoCoilsTypeoutput = 0
            Call COIL_PERFORMANCE_CALC()
            If FANCOIL_SELECTION_ERROR_MESSAGE = MODEL_BY_COIL_NOT_AVAILABLE Then OneModelCalc = calc_exit.CoilCalc : Exit Function
            If FANCOIL_SELECTION_ERROR_MESSAGE = OUT_OF_AIRFLOW_RANGE_ERROR_MESSAGE Then FANCOIL_SELECTION_ERROR_MESSAGE = "" : OneModelCalc = calc_exit.CoilCalc : Exit Function
            If Fun = 1 Then
                PRisc = P
            Else
                PTot = P
            End If
            '22/05/2014 eccez 1 l'AQ per potenze Sensibili a 98% quelle letteratura va a 100%
            If IS_MTL() Then
                If mdIdx <= 5 AndAlso Fun = 2 Then PSE = PSE * 0.98
            End If
            'Selection By Sensible Power:
            ' se Raffrescamento e Power Sensibile e richiesta Sensibile - calcola Sensibile al posto di Totale
            If Fun = 1 Then
                PCalc = PRisc
            Else
                PCalc = PTot
            End If
            PRef = PCalc
            ' Sensible power is used for the comparison only in cooling, only when the input asks
            ' for it, and only when PTot is above 0.1.
            If ((Fun = 2) And INP(ActualPos).IsSensPower And (PTot > 0.1)) Then
                PRef = PSE
            End If
            If PRef <= 0 Then
                'Not open by error
                OneModelCalc = calc_exit.PRef_zero
                Exit Function
            End If
            ' Power window, applied only while checks are on. PRef must be at least PR / TOL, and,
            ' once trov is set, at most PR × TO1. For example, with PR 1000, TOL 1.0562 and TO1
            ' 1.1293, PRef 940 is Under_Toler, 1100 passes, and 1150 is Over_Toler unless it is
            ' the first candidate to pass.
            If DontChkPower = 0 Then
                If PRef < (PR / TOL) Then
                    OneModelCalc = calc_exit.Under_Toler
                    Exit Function
                End If
                If PRef > (PR * TO1) And trov Then
                    OneModelCalc = calc_exit.Over_Toler
                    Exit Function
                End If
                ' Stops adding rows at 400 so row indices stay inside Margin. Without power checks
                ' this limit is not applied.
                If NumOfRows >= 400 Then
                    OneModelCalc = calc_exit.Too_Many_Grid_Rows
                    Exit Function
                End If
            End If
            ' Perc is the percentage by which PRef exceeds PR, computed only when ResaMax is 0 and
            ' PR is positive. For example, PRef 1100 against PR 1000 gives 10.0; otherwise Perc
            ' stays 0.
            Perc = 0
            If ResaMax = 0 Then
                If PR > 0 Then
                    Perc = CSng(((PRef / PR) * 100) - 100)
                End If
            End If
            ' Set before the availability and noise tests. A candidate rejected by those tests
            ' still enables the upper tolerance limit for the rest of the pass.
            trov = -1
            'at this point we have this size and this coil
            '       trasferire i dati in nomim. cfr grid
            'Applico fattore di correzione perchž tutta la tabella di calcolo ha
            'come input un valore di portata e pressione fissati. Per avere i
            'risultati specifici occorre far variare involumem (=portata) e Pression,
            'sia globalmente che il componente.
            a = FC(FanType2).Model
            b = FC(FanType2).SZ(mdIdx).Nam(CoilType) 'coil codification letter
            ' An empty or "-" coil name means this size has no model with this coil. The case is
            ' logged and returned as UnavailableCoilModel with code 7.
            If b = "" Or b = "-" Then
                'Not open by error
                'Add 7/11/2003
                PRef = 0
                FANCOIL_SELECTION_ERROR_MESSAGE = MODEL_BY_COIL_NOT_AVAILABLE
                FANCOIL_SELECTION_ERROR_CODE = 7
                Call AddTo_LOG_MESSAGES(MODEL_BY_COIL_NOT_AVAILABLE & ": FC().SZ().Nam(CoilType) NULL")
                OneModelCalc = calc_exit.UnavailableCoilModel
                Exit Function
            End If
            'Refine SizeName and CoilType Name
            Call RefineSizeName(a, b, mdIdx, CoilType)
            ' The size name a and coil name b are joined according to the user profile. CRC types
            ' under one profile use a hyphen, several profiles and the alternate program version
            ' join them directly, and everything else uses a space.
            If IsUser("SYTANIX") Then
                If (IS_CRC() Or IS_CRC_ECM()) Then
                    a = a & "-" & b 'CRC
                Else
                    a = a & b 'CRT e CRR
                End If
            ElseIf IsUser("WELNOTIA MTA QUAVEVEL GARRINIX") Then
                a = a & b 'CRR and all models
            ElseIf IsUser("MELREMEX") And (IS_CRC() Or IS_CRC_ECM()) Then
                a = a & b 'CRC
            ElseIf ATLAS_PROGRAM_VERSION Then
                a = a & b
            Else
                a = a & " " & b  'Generic
            End If
            ActualModelName = a
            ' The noise test runs last, after the model name is built. A rejection here also
            ' overwrites the error code with 30.
            If OneModelCalc_dBA() Then
                'ok: no error
            Else
                'Not open by error
                FANCOIL_SELECTION_ERROR_CODE = 30
                OneModelCalc = calc_exit.Over_dBA
                Exit Function
            End If
        Catch ex As Exception
            ' Exceptions return CoilCalc, which CalcoloByVolts treats as a reason to stop
            ' searching.
            FANCOIL_SELECTION_ERROR_CODE = 54
            OneModelCalc = calc_exit.CoilCalc
            DoMsgBox(ex.ToString(), 30000)
        End Try
    End Function
    Private Function OneModelCalc_dBA() As Boolean
        ' Computes the candidate's sound levels into the module dBA fields. It returns False only
        ' when a noise limit was entered, the level exceeds it, and the current pass is the first
        ' or only function of QualiFun. Series with their own noise tables fill the
        ' _in/_out/_global values first; the generic path then derives DBAp and DBAw from the FC
        ' speed table.
        Try
            Dim wpdBARow_index_zero_based As Integer
            Dim mBarPress_index_zero_based As Integer
            Dim mBarSpeed_index_zero_based As Integer
            Dim Temp As Single
            Dim TempINT As Integer
            Dim j As Integer
            Dim qual As Integer = INP(ActualPos).QualiFun
            '---LpI_out:
            DBAw_out = 0
            DBAw_global = 0
            DBAw_in = 0
            DBAp_out = 0
            DBAp_global = 0
            DBAp_in = 0
            ExtPress = INP(ActualPos).ExtPressIdx
            'I valori sono stampati in tabella in dBA e dBi
            If IS_CRSO() Then
                ' Table row from the series' pressure value, effectively rounded up to the next
                ' step of 10. Pressures 12 and 20 give row 2, and 21 gives row 3. CInt's banker's
                ' rounding sends exact .5 results to the even row.
                wpdBARow_index_zero_based = CInt((FC(FanType).ExtPress(ExtPress) + 4.9) / 10)
                ' j is the real speed that belongs to the speed loop index. All three tables are
                ' read at the same size, speed and row.
                j = ActualSpeed_From_ActualSpeedIdx(FanType, ActualSpeedIdx_of_Calc2)
                DBAw_out = Speed_Functions.dBA_CRSO_out(mdIdx, j, wpdBARow_index_zero_based)
                DBAw_global = Speed_Functions.dBA_CRSO_global(mdIdx, j, wpdBARow_index_zero_based)
                DBAw_in = Speed_Functions.dBA_CRSO_in(mdIdx, j, wpdBARow_index_zero_based)
                DBAp_out = DBAw_out - 9
                DBAp_global = DBAw_global - 9
                DBAp_in = DBAw_in - 9
            End If
            If IS_CRSL() Then
                wpdBARow_index_zero_based = CInt((FC(FanType).ExtPress(ExtPress) + 4.9) / 10)
                j = ActualSpeed_From_ActualSpeedIdx(FanType, ActualSpeedIdx_of_Calc2)
                DBAw_out = Speed_Functions.dBA_CRSL_out(mdIdx, j, wpdBARow_index_zero_based)
                DBAw_global = Speed_Functions.dBA_CRSL_global(mdIdx, j, wpdBARow_index_zero_based)
                DBAw_in = Speed_Functions.dBA_CRSL_in(mdIdx, j, wpdBARow_index_zero_based)
                DBAp_out = DBAw_out - 9
                DBAp_global = DBAw_global - 9
                DBAp_in = DBAw_in - 9
            End If
            ' Uses the input index ExtPress directly as the pressure to look up, whereas the
            ' CRS_ECM branch first converts it through FC(FanType).ExtPress. The loop stops at the
            ' first table entry at or above it; if none is, the last entry is kept.
            If IS_MTL() Then 'MTL
                Dim EstPress As Integer = ExtPress
                Dim n As Short
                For n = 1 To UBound(Speed_Functions.dBA_MTO_out, 3)
                    mBarPress_index_zero_based = n
                    If EstPress <= Speed_Functions.dBA_MTO_EXT_PRESS(n) Then Exit For
                Next
                ' Linear weight between the two bracketing table pressures. With table pressures
                ' 20 and 40 and an input of 30, Delta_prz is 0.5, so each level is half of each
                ' entry. The cap at 1 keeps inputs above the last entry at the last entry's
                ' values.
                Dim Delta_prz As Single = (EstPress - Speed_Functions.dBA_MTO_EXT_PRESS(mBarPress_index_zero_based - 1)) / (Speed_Functions.dBA_MTO_EXT_PRESS(mBarPress_index_zero_based) - Speed_Functions.dBA_MTO_EXT_PRESS(mBarPress_index_zero_based - 1))
                If Delta_prz > 1 Then Delta_prz = 1
                Dim mBarSpeed As Integer = ActualSpeed_From_ActualSpeedIdx(FanType, ActualSpeedIdx_of_Calc2)
                DBAw_out = Speed_Functions.dBA_MTO_out(mdIdx, mBarSpeed, mBarPress_index_zero_based) * Delta_prz + Speed_Functions.dBA_MTO_out(mdIdx, mBarSpeed, mBarPress_index_zero_based - 1) * (1 - Delta_prz)
                DBAw_global = Speed_Functions.dBA_MTO_global(mdIdx, mBarSpeed, mBarPress_index_zero_based) * Delta_prz + Speed_Functions.dBA_MTO_global(mdIdx, mBarSpeed, mBarPress_index_zero_based - 1) * (1 - Delta_prz)
                DBAw_in = Speed_Functions.dBA_MTO_in(mdIdx, mBarSpeed, mBarPress_index_zero_based) * Delta_prz + Speed_Functions.dBA_MTO_in(mdIdx, mBarSpeed, mBarPress_index_zero_based - 1) * (1 - Delta_prz)
                DBAp_out = DBAw_out - 9
                DBAp_global = DBAw_global - 9
                DBAp_in = DBAw_in - 9
            End If
            ' No interpolation here: ExtPress is used directly as the third table index.
            If IS_MTL_ECM() Then
                mBarSpeed_index_zero_based = ActualSpeed_From_ActualSpeedIdx(FanType, ActualSpeedIdx_of_Calc2)
                DBAw_out = Speed_Functions.dBA_MTL_ECM_out(mdIdx, mBarSpeed_index_zero_based, ExtPress)
                DBAw_in = Speed_Functions.dBA_MTL_ECM_in(mdIdx, mBarSpeed_index_zero_based, ExtPress)
                DBAw_global = Speed_Functions.dBA_MTL_ECM_global(mdIdx, mBarSpeed_index_zero_based, ExtPress)
                DBAp_global = DBAw_global - 9
                DBAp_out = DBAw_out - 9
                DBAp_in = DBAw_in - 9
            End If
            If IS_CRS_ECM() Then
                Dim EstPress As Integer = CInt(FC(FanType).ExtPress(ExtPress))
                Dim m As Short
                For m = 1 To UBound(Speed_Functions.dBA_CRS_ECM_out, 3)
                    mBarPress_index_zero_based = m
                    If EstPress <= Speed_Functions.dBA_CRS_ECM_EXT_PRESS(m) Then Exit For
                Next

                ' Same interpolation as the MTL branch but without the cap at 1. A pressure above
                ' the last table entry therefore extrapolates along the last segment.
                Dim Delta_prz As Single = (EstPress - Speed_Functions.dBA_CRS_ECM_EXT_PRESS(mBarPress_index_zero_based - 1)) / (Speed_Functions.dBA_CRS_ECM_EXT_PRESS(mBarPress_index_zero_based) - Speed_Functions.dBA_CRS_ECM_EXT_PRESS(mBarPress_index_zero_based - 1))
                mBarSpeed_index_zero_based = ActualSpeed_From_ActualSpeedIdx(FanType, ActualSpeedIdx_of_Calc2)
                DBAw_out = Speed_Functions.dBA_CRS_ECM_out(mdIdx, mBarSpeed_index_zero_based, mBarPress_index_zero_based) * Delta_prz + Speed_Functions.dBA_CRS_ECM_out(mdIdx, mBarSpeed_index_zero_based, mBarPress_index_zero_based - 1) * (1 - Delta_prz)
                DBAw_in = Speed_Functions.dBA_CRS_ECM_in(mdIdx, mBarSpeed_index_zero_based, mBarPress_index_zero_based) * Delta_prz + Speed_Functions.dBA_CRS_ECM_in(mdIdx, mBarSpeed_index_zero_based, mBarPress_index_zero_based - 1) * (1 - Delta_prz)
                DBAw_global = Speed_Functions.dBA_CRS_ECM_global(mdIdx, mBarSpeed_index_zero_based, mBarPress_index_zero_based) * Delta_prz + Speed_Functions.dBA_CRS_ECM_global(mdIdx, mBarSpeed_index_zero_based, mBarPress_index_zero_based - 1) * (1 - Delta_prz)
                DBAp_global = DBAw_global - 9
                DBAp_out = DBAw_out - 9
                DBAp_in = DBAw_in - 9
            End If
            If IS_CRSL_ECM() Then
                mBarSpeed_index_zero_based = ActualSpeed_From_ActualSpeedIdx(FanType, ActualSpeedIdx_of_Calc2)
                DBAw_out = Speed_Functions.dBA_CRSL_ECM_out(mdIdx, mBarSpeed_index_zero_based, ExtPress)
                DBAw_in = Speed_Functions.dBA_CRSL_ECM_in(mdIdx, mBarSpeed_index_zero_based, ExtPress)
                DBAw_global = Speed_Functions.dBA_CRSL_ECM_global(mdIdx, mBarSpeed_index_zero_based, ExtPress)
                DBAp_global = DBAw_global - 9
                DBAp_out = DBAw_out - 9
                DBAp_in = DBAw_in - 9
            End If
            ' Set to -1 here, but every branch that reads T1_11 assigns it first.
            Dim T1_11 As Single = -1
            ' Voltage modes blend two adjacent SP rows. SP(index + 1) is weighted by 1 − factor
            ' and SP(index) by factor, so levels 40 and 46 with factor 0.25 give 41.5.
            If (IS_CRC_ECM() Or IS_CVP_ECM() Or IS_CRR_ECM()) And Selected_Speed_Range >= InpPosSpeed_1_TO_10V And InpPosSpeed_1_TO_10V > 0 Then
                'linear interpolation between previous value and next value comparing to "SpeedVoltage" 
                DBA_PARAMETERS(NumCoils, CoilType, TempINT, Diff_dB)
                Temp = FC(FanType2).SZ(mdIdx).SP(VOLT_INTERPOLATION_INDEX + 1).dBa(TempINT) - Diff_dB
                T1_11 = FC(FanType2).SZ(mdIdx).SP(VOLT_INTERPOLATION_INDEX).dBa(TempINT) - Diff_dB
                DBAp = Temp + (T1_11 - Temp) * VOLT_INTERPOLATION_FACTOR
            ElseIf Selected_Speed_Range = InpPosSpeed_VOLTS_From_Performance Then
                DBA_PARAMETERS(NumCoils, CoilType, TempINT, Diff_dB)
                Temp = FC(FanType2).SZ(mdIdx).SP(VOLT_INTERPOLATION_INDEX + 1).dBa(TempINT) - Diff_dB
                T1_11 = FC(FanType2).SZ(mdIdx).SP(VOLT_INTERPOLATION_INDEX).dBa(TempINT) - Diff_dB
                DBAp = Temp + (T1_11 - Temp) * VOLT_INTERPOLATION_FACTOR
            Else
                ' For these series DBAp is replaced by DBAp_global further down, so no table is
                ' read here.
                If IS_CRS_ECM() Or IS_CRSL_ECM() Or IS_MTL_ECM() Then
                    'dBAp already defined above
                Else
                    DBA_PARAMETERS(NumCoils, CoilType, TempINT, Diff_dB)
                    ' The generic path reads the SP row of the real ActualSpeed, not the loop
                    ' index.
                    DBAp = FC(FanType2).SZ(mdIdx).SP(ActualSpeed).dBa(TempINT) - Diff_dB
                End If
                ' Under one user profile, CRC types with the filter option add 1 dB to DBAp before
                ' DBAw is derived.
                If IsUser("MELREMEX") Then
                    If IS_CRC() Then
                        If Is_Melremex_G3_Filter() Then
                            DBAp = DBAp + 1
                        End If
                    End If
                End If
            End If
            If IsUser("MELREMEX") Then
                'Noise Rating
                If (IS_CRC_ECM() Or IS_CVP_ECM()) And Selected_Speed_Range >= InpPosSpeed_1_TO_10V And InpPosSpeed_1_TO_10V > 0 Then
                    'linear interpolation between previous value and next value comparing to "SpeedVoltage" 
                    Temp = FC(FanType2).SZ(mdIdx).SP(VOLT_INTERPOLATION_INDEX + 1).NoiseRating
                    T1_11 = FC(FanType2).SZ(mdIdx).SP(VOLT_INTERPOLATION_INDEX).NoiseRating
                    NoiseR = Temp + (T1_11 - Temp) * VOLT_INTERPOLATION_FACTOR
                ElseIf Selected_Speed_Range = InpPosSpeed_VOLTS_From_Performance Then
                    Temp = FC(FanType2).SZ(mdIdx).SP(VOLT_INTERPOLATION_INDEX + 1).NoiseRating
                    T1_11 = FC(FanType2).SZ(mdIdx).SP(VOLT_INTERPOLATION_INDEX).NoiseRating
                    NoiseR = Temp + (T1_11 - Temp) * VOLT_INTERPOLATION_FACTOR
                ElseIf IS_CRS_ECM() Then
                    Dim ActualSpeed As Short = ActualSpeed_From_ActualSpeedIdx(FanType2, ActualSpeedIdx_of_Calc2)
                    NoiseCriteria = CRS_ECM_NoiseCriteria(mdIdx, ActualSpeed)
                    NoiseR = CRS_ECM_NoiseRating(mdIdx, ActualSpeed)
                Else
                    'If new speeds for icecooler aren't processed by new Atlas
                    If ActualSpeed > FC(FanType2).SZ(mdIdx).SP.GetUpperBound(0) Then
                        NoiseR = 0
                    Else
                        NoiseR = FC(FanType2).SZ(mdIdx).SP(ActualSpeed).NoiseRating
                    End If
                End If
            End If

            ' DBAw is DBAp plus Diff_dB, or plus 9 when Diff_dB is 0, or plus 22 for the alternate
            ' program version. For example, DBAp 38 with Diff_dB 9 gives 47. Diff_dB keeps
            ' whatever DBA_PARAMETERS last returned, because the ECM branches above do not call
            ' it.
            Temp = Diff_dB '(separate dBi and dBa on printout)
            If Diff_dB = 0 Then '1/10/2010
                'minimum diffusion! (SE is inserted)
                'new 19/5/2010
                Temp = 9
            End If
            '12-11-2014
            If ATLAS_PROGRAM_VERSION Then
                Temp = 22
            End If
            DBAw = CSng(DBAp + Temp)

            'Selection By Global dBa:
            If IS_MTL() Or IS_MTL_ECM() Or IS_CRSO() Or IS_CRS_ECM() Or IS_CRSL() Or IS_CRSL_ECM() Then
                DBAp = DBAp_global
                DBAw = DBAw_global
            End If

            'Verif dBa da Input:
            If INP(ActualPos).dBa_Dat > 0 Then
                'riconversione da dBAp in dBAw(Lw) ! (separate dBi and dBa on printout)
                If IsUser("MELREMEX") Then
                    Temp = NoiseR
                Else
                    Temp = DBAw
                End If
                ' Half a decibel of slack: with a limit of 40, a level of 40.5 passes and 40.6
                ' fails. Rejection happens only for heating when QualiFun is 1, 4 or 6, and only
                ' for cooling when QualiFun is 2, 3 or 5. The second pass of a two-function run is
                ' therefore never dropped for noise.
                If Temp > INP(ActualPos).dBA + 0.51 Then
                    If Fun = 1 Then
                        If qual = 1 Or qual = 4 Or qual = 6 Then
                            Return False
                        Else
                            Return True
                        End If
                    ElseIf Fun = 2 Then
                        If qual = 2 Or qual = 3 Or qual = 5 Then
                            Return False
                        Else
                            Return True
                        End If
                    End If
                End If
            End If
            Return True
        Catch ex As Exception
            ' After an exception the function ends without Return, so it yields False.
            ' OneModelCalc then reports Over_dBA and replaces code 54 with 30.
            FANCOIL_SELECTION_ERROR_CODE = 54
            DoMsgBox(ex.ToString(), 30000)
        End Try
    End Function
    Private Sub OUT_WATER_DAT()
        ' Writes the water columns of the current row: TU, QW and the pressure drop. It also picks
        ' kPaFormatter, which DPW_RERATED and OUT_CERTIF_DATA reuse when they rewrite the same
        ' column.
        Try
            Txts(CCols.AcquaTu, NumOfRows) = Format(TU, "###0.0")
            ' In DLL mode, or when Qw_lh is set, QW is shown as is with one decimal. Otherwise QW
            ' / F3600 is shown with four decimals. v is computed only in the DLL branch and the
            ' non-Qw_lh branch, and the DLL copy below depends on it.
            If ISDLL Then 'NOTA
                a = "0.0"
                Txts(CCols.Acquadm3s, NumOfRows) = Format(QW, a)
                v = CSng(QW / F3600)
            Else
                If Qw_lh Then
                    a = "0.0"
                    Txts(CCols.Acquadm3s, NumOfRows) = Format(QW, a)
                Else
                    a = "##0.0000"
                    v = CSng(QW / F3600) : Txts(CCols.Acquadm3s, NumOfRows) = Format(v, a)
                End If
            End If
            ' The "<CoilType>" command-line switch replaces the flow text with zero-based indices
            ' of fan type, Fun, size, coil and speed. For example, FanType2 3, Fun 2, mdIdx 4,
            ' CoilType 1 and ActualSpeed 2 give "2,1,4,0,1".
            If InStr(Command(), "<CoilType>") > 0 Then
                'Simplied Part Number instead of coil KW
                Txts(CCols.Acquadm3s, NumOfRows) = CStr(FanType2 - 1) & "," &
                        CStr(Fun - 1) & "," &
                        CStr(mdIdx) & "," &
                        CStr(CoilType - 1) & "," &
                        CStr(ActualSpeed - 1)
            End If
            ' The DLL flow goes to the cold-water value in cooling and to the hot-water value in
            ' heating.
            If ISDLL Then
                If Fun = 2 Then
                    ColdWaterFlow_ls = v
                Else
                    HotWaterFlow_ls = v
                End If
            End If

            ' da Pa ad kPa
            v = CSng(dpw * F10)
            If ISDLL Then
                a = "0.00" : b = "0.0"
            Else
                a = "##0.00" : b = "###0.0"
            End If
            ' Values below 1 keep two decimals and larger ones keep one, so 0.84 shows as 0.84 and
            ' 12.37 as 12.4. The choice stays in kPaFormatter for later rewrites of this column.
            If v < 1 Then 'Pa
                kPaFormatter = a
            Else 'kPa
                kPaFormatter = b
            End If
            Txts(CCols.AcquakPa, NumOfRows) = Format(v, kPaFormatter)

        Catch ex As Exception
            FANCOIL_SELECTION_ERROR_CODE = 54
            DoMsgBox(ex.ToString(), 30000)
        End Try
    End Sub

    Private Sub OUT_AIR_DAT()
        ' Fills the leaving-air-temperature, airflow and external-pressure columns. It keeps the
        ' airflow in AirFlowM3h for OUT_SAVE_DATA_OF_ONE_MODEL and sets the module field ExtPress,
        ' which OUT_CERTIF_DATA reads afterwards.
        Try
            If CoilType = 1 Then
                Coil = 1
            Else
                Coil = 2
            End If
            ExtPress = INP(ActualPos).ExtPressIdx
            ' The airflow source depends on the series. It is the FC speed table with the coil
            ' column, a nominal airflow for ECM voltage modes, the series' own AirFlow value, or
            ' the table value scaled by an external-pressure factor when ExtPress > 0. The
            ' alternate program version indexes by CoilType directly.
            If ATLAS_PROGRAM_VERSION Then
                v = CSng(FC(FanType).SZ(mdIdx).SP(ActualSpeed).AirFlow(CoilType))
            ElseIf IS_CRR() Or IS_CFR() Or IS_CFF_ECM() Then
                v = CSng(FC(FanType).SZ(mdIdx).SP(ActualSpeed).AirFlow(Coil))
            ElseIf IS_CVP() Then
                v = CSng(FC(FanType).SZ(mdIdx).SP(ActualSpeed).AirFlow(Coil))
            ElseIf IS_CVP_ECM() Or IS_CRR_ECM() Then
                If Selected_Speed_Range = InpPosSpeed_1_TO_10V Then
                    'pre-selection max airflow for Melremex only 10/10 Volt
                    v = AirFlow_Nominal
                ElseIf Selected_Speed_Range >= InpPosSpeed_1_OF_10V And InpPosSpeed_1_OF_10V > 0 Then
                    v = AirFlow_Nominal 'at speed range selected
                Else
                    v = CSng(FC(FanType).SZ(mdIdx).SP(ActualSpeed).AirFlow(Coil))
                End If
            ElseIf IS_CRC() Then
                If IsUser("MELREMEX") Then
                    'Airflow at speed range selected
                    v = AirFlow_Nominal
                Else
                    v = FC(FanType).SZ(mdIdx).SP(ActualSpeed).AirFlow(CoilIdxEcoH2o)
                    If ExtPress > 0 Then
                        ' The pressure factor scales the table airflow; Checked_For_ExtPress has
                        ' already rejected factors below 0.001 for this series.
                        v = v * FattPressEst_CRC_OnMaxM3h(ExtPress, ActualSpeed, mdIdx)
                    End If
                End If
            ElseIf IS_CRC_ECM() Then
                If Selected_Speed_Range = InpPosSpeed_VOLTS_From_Performance Then
                    'pre-selection AirFlow_Nominal  is max airflow
                    v = AirFlow_Nominal
                ElseIf Selected_Speed_Range = InpPosSpeed_1_TO_10V Then
                    'pre-selection max airflow for Melremex only 10/10 Volt
                    v = AirFlow_Nominal
                ElseIf Selected_Speed_Range >= InpPosSpeed_1_OF_10V And InpPosSpeed_1_OF_10V > 0 Then
                    v = AirFlow_Nominal 'at speed range selected
                ElseIf IsUser("MELREMEX") Then
                    'Airflow at speed range selected
                    v = AirFlow_Nominal
                Else
                    v = FC(FanType).SZ(mdIdx).SP(ActualSpeed).AirFlow(Coil_Idx_For_Airflow)
                    If ExtPress > 0 Then
                        v = v * FattPressEst_CRC_ECM_OnMaxM3h(ExtPress, ActualSpeed, mdIdx)
                    End If
                End If
            ElseIf IS_CCN() Or IS_CCN_ECM() Then
                ' Same two-row voltage interpolation as in OneModelCalc_dBA: SP(index + 1)
                ' weighted by 1 − factor and SP(index) by factor.
                If Selected_Speed_Range = InpPosSpeed_VOLTS_From_Performance Then
                    'linear interpolation between previous value and next value comparing to "SpeedVoltage"
                    Dim T0_10 As Single = FC(FanType).SZ(mdIdx).SP(VOLT_INTERPOLATION_INDEX + 1).AirFlow(Coil)
                    v = FC(FanType).SZ(mdIdx).SP(VOLT_INTERPOLATION_INDEX).AirFlow(Coil)
                    v = T0_10 + (v - T0_10) * VOLT_INTERPOLATION_FACTOR
                Else
                    v = FC(FanType).SZ(mdIdx).SP(ActualSpeed).AirFlow(Coil)
                End If
                If IsUser("MELREMEX") Then
                    If Is_Melremex_G3_Filter() Then
                        ' Under one user profile, the filter option reduces CCN airflow by a fixed
                        ' factor.
                        v = v * 0.93
                    End If
                End If
            ElseIf IS_CRSO() Or IS_CRS_ECM() Or IS_CRSL() Or IS_CRSL_ECM() Or IS_MTL() Or IS_MTL_ECM() Then
                v = AirFlow
            ElseIf IS_CRT() Or IS_CRTECM() Then
                If NumCoils = 1 Then Coil = 1
                If NumCoils = 2 Then Coil = 2
                v = CSng(FC(FanType2).SZ(mdIdx).SP(ActualSpeed).AirFlow(Coil))
                If ExtPress > 0 Then
                    v = v * FattPressEst_CRT_OnMaxM3h(ExtPress, ActualSpeed)
                End If
            ElseIf IS_SK() Or IS_SKECM() Or IS_SKJECM() Then
                ' A single coil always uses column 1. With two coils, cooling uses column 2 and
                ' heating column 3.
                If NumCoils = 1 Then Coil = 1
                If NumCoils = 2 And Fun = 2 Then Coil = 2 'Double Only for Fun = 2
                If NumCoils = 2 And Fun = 1 Then Coil = 3
                If Selected_Speed_Range = InpPosSpeed_VOLTS_From_Performance Then
                    'linear interpolation between previous value and next value comparing to "SpeedVoltage"
                    Dim T0_10 As Single = FC(FanType2).SZ(mdIdx).SP(VOLT_INTERPOLATION_INDEX + 1).AirFlow(Coil)
                    v = FC(FanType2).SZ(mdIdx).SP(VOLT_INTERPOLATION_INDEX).AirFlow(Coil)
                    v = T0_10 + (v - T0_10) * VOLT_INTERPOLATION_FACTOR
                Else
                    v = FC(FanType2).SZ(mdIdx).SP(ActualSpeed).AirFlow(Coil)
                End If
            Else
                v = CSng(FC(FanType).SZ(mdIdx).SP(ActualSpeed).AirFlow(Coil))
                If ExtPress > 0 Then
                    ' Series without their own rule scale by the size's external-pressure factor
                    ' when ExtPress > 0.
                    v = v * FC(FanType).SZ(mdIdx).FattPressEstM3(ExtPress)
                End If
            End If
            a = ""
            If IS_SK() Or IS_SKECM() Or IS_SKJECM() Or IS_CCN() Or IS_CCN_ECM() Then
                ' SK and CCN rows whose leaving air temperature exceeds 57.05 get a "*" after the
                ' value.
                If LeavingAirTemp > 57.05 Then
                    a = "*"
                End If
            End If
            AirFlowM3h = v
            Txts(CCols.AirLeavingT, NumOfRows) = Format(LeavingAirTemp, "0.0") & a
            Txts(CCols.Ariam3s, NumOfRows) = Format(AirFlowM3h, "0")
            ' With the Ext_Press column present, it shows Ext_Press_Input_Modified while
            ' calc_with_corrected_ext_press has the adaptation flag on, and the input index
            ' otherwise.
            If CCols.Ext_Press > 0 Then
                If Adapt_Ext_Press_With_Air_Flow Then
                    v = Ext_Press_Input_Modified
                Else
                    v = INP(ActualPos).ExtPressIdx
                End If
                Txts(CCols.Ext_Press, NumOfRows) = Format(v, "0")
            End If
        Catch ex As Exception
            FANCOIL_SELECTION_ERROR_CODE = 54
            DoMsgBox(ex.ToString(), 30000)
        End Try
    End Sub

    Private Sub OUT_CERTIF_DATA()
        Dim CertData As CERTIF_Data
        ' Replaces the computed power, sensible power and pressure drop with values from
        ' CERTIF_VALS. This happens only when the row matches the fixed reference conditions and
        ' the tabulated total is within 5% of the calculated one. Ok gathers all conditions, any
        ' failed test clears it, and with Ok false nothing is replaced.
        Try
            Dim qual As Integer = INP(ActualPos).QualiFun 'modificato il 17/3/2000
            Dim Ok As Boolean = False
            ' Eligible only when all of these hold: no glycol; not a single-coil heating-only run;
            ' no "<CoilType>" switch; IsWaterDrop and IsWaterFlow both 0; a series outside the
            ' excluded list. Under one user profile, the filter option must also be off.
            If INP(ActualPos).GlycolConcIdx <= 0 Then
                If Not (qual = 1 And NumCoils = 1) Then
                    If InStr(Command(), "<CoilType>") <= 0 Then
                        If IsWaterDrop = 0 Then
                            If IsWaterFlow = 0 Then
                                Dim Cond As Boolean = Not (IS_MTL() Or IS_MTL_ECM()) AndAlso Not IS_CRSO() AndAlso Not IS_CRSL() AndAlso Not IS_CRSL_ECM() AndAlso Not IS_SKJECM() AndAlso Not (IS_CFR() Or IS_CFF_ECM()) AndAlso Not (IS_CVP() Or IS_CVP_ECM() Or IS_CRR_ECM())
                                If Cond Then
                                    Dim MelremexUser As String = "MELREMEX"
                                    Cond = Not CLIEN(MelremexUser)
                                    If Not Cond Then Cond = Not Is_Melremex_G3_Filter()
                                    If Cond Then Ok = True
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            If No_Certif_Data Then Ok = False

            ' Reference values the inputs must match within 0.09, or 0.02 for TH. Cooling needs TE
            ' 7, TU 12, TS 27 and TH 19. Heating needs TE 50 and TS 20 for a single coil under
            ' QualiFun 5, or TE 70, TU 60 and TS 20 for two coils under QualiFun 5 or 6.
            Dim DayS_TH As Single = 19
            Dim DayS As Single = 27
            Dim DayW As Single = 20
            Dim NITs As Single = 7
            Dim NITw As Single = 12
            Dim DETs As Single = 50
            Dim DETw As Single = 70
            Dim SE01 As Single = 60
            Dim EstPress As Single = 0
            ' CRS_ECM rows qualify only at a series pressure of 50 (within 0.1). All other series
            ' qualify only with ExtPress 0.
            If IS_CRS_ECM() Then
                EstPress = 50
                If Math.Abs(FC(FanType).ExtPress(ExtPress) - EstPress) > 0.1 Then
                    Ok = False
                End If
            Else
                If ExtPress > 0 Then
                    Ok = False
                End If
            End If
            If Ok Then
                If Fun = 1 Then
                    If qual = 1 Then
                        If NumCoils = 1 Then Ok = False
                        If NumCoils = 2 Then Ok = False
                    End If

                    If qual = 3 Then Ok = False

                    If qual = 5 Then
                        If NumCoils = 1 Then
                            ' QualiFun 5 runs cooling first, and the cooling branch below stores
                            ' each cooling row's result in WasFirstFunctCertif. A single-coil
                            ' heating row therefore qualifies only if the most recent cooling row
                            ' did.
                            If WasFirstFunctCertif = False Then
                                Ok = False 'only if first funct was Reverted by Error Message
                            Else
                                If Math.Abs(TE - DETs) > 0.09 Then Ok = False
                                If Math.Abs(TS - DayW) > 0.09 Then Ok = False
                            End If
                        End If
                        If NumCoils = 2 Then
                            If Math.Abs(TE - DETw) > 0.09 Then Ok = False
                            If Math.Abs(TU - SE01) > 0.09 Then Ok = False
                            If Math.Abs(TS - DayW) > 0.09 Then Ok = False
                        End If
                    End If

                    If qual = 3 Then Ok = False

                    If qual = 6 Then
                        If NumCoils = 1 Then Ok = False
                        If NumCoils = 2 Then
                            If Math.Abs(TE - DETw) > 0.09 Then Ok = False
                            If Math.Abs(TU - SE01) > 0.09 Then Ok = False
                            If Math.Abs(TS - DayW) > 0.09 Then Ok = False
                        End If
                    End If
                ElseIf Fun = 2 Then
                    If Math.Abs(TE - NITs) > 0.09 Then Ok = False
                    If Math.Abs(TU - NITw) > 0.09 Then Ok = False
                    If Math.Abs(TS - DayS) > 0.09 Then Ok = False
                    If Math.Abs(INP(ActualPos).TH - DayS_TH) > 0.02 Then Ok = False
                    If qual = 5 Then WasFirstFunctCertif = Ok 'only if first funct was Reverted by Error Message
                End If
            End If
            '-----
            If Selected_Speed_Range <> InpPosSpeed_VOLTS_From_Performance AndAlso Selected_Speed_Range <> InpPosSpeed_1_TO_10V AndAlso Not (Selected_Speed_Range >= InpPosSpeed_1_OF_10V And InpPosSpeed_1_OF_10V > 0) Then 'Not VOLTS_From_Performance
                If Ok Then
                    Dim col As Integer
                    col = FanType
                    If IS_SKECM() Then col = 12
                    Dim jfc As Integer
                    jfc = ActualSpeed - 1
                    ' CRC_ECM maps real speeds 1, 3, 5, 6 and 8 to table columns 0–4. Any other
                    ' speed becomes 98, which the test below treats as having no table entry.
                    If IS_CRC_ECM() Then
                        'CRC_ECM
                        jfc = 99
                        If ActualSpeed = 8 Then jfc = 5
                        If ActualSpeed = 6 Then jfc = 4
                        If ActualSpeed = 5 Then jfc = 3
                        If ActualSpeed = 3 Then jfc = 2
                        If ActualSpeed = 1 Then jfc = 1
                        jfc = jfc - 1
                    End If
                    'controllo dei dati caricati dalla DLL ----------------------------------
                    Dim relcoilxxx As String = ""
                    If jfc > 90 Then
                        CertData.kWTot = -1
                    Else
                        CertData = CERTIF_VALS(NumCoils - 1, col - 1, Fun - 1, mdIdx, CoilType - 1, jfc)
                    End If
                    With CertData
                        If .kWTot > 0 Then
                            ' The tabulated cooling total is reduced by MotorW, the same amount
                            ' OneModel_OUT already took from PCalc, so like is compared with like.
                            ' For example, 2000 against a calculated 1950 differs by 2.5% and is
                            ' accepted.
                            If Fun = 2 Then .kWTot = .kWTot - MotorW
                            If Math.Abs(.kWTot - (PCalc / F860)) / .kWTot * 100.0F > 5 Then
                                'diff >+/-5%: invalido il dato letto dalla DLL
                            Else
                                'diff <=+/-5%
                                Txts(CCols.TotaleW, NumOfRows) = Format(.kWTot, "######0") & relcoilxxx
                                ' PCalc, PSE and dpw are overwritten so that the saved row carries
                                ' the tabulated values; PSE changes only in cooling.
                                PCalc = .kWTot * F860
                                If Fun = 2 Then
                                    'se totale non abbiamo ancora il sensibile
                                    .kWSens = .kWSens - MotorW
                                    Txts(CCols.SensibW, NumOfRows) = Format(.kWSens, "######0")
                                    PSE = .kWSens * F860
                                End If
                                Txts(CCols.AcquakPa, NumOfRows) = Format(.kPa, kPaFormatter)
                                dpw = .kPa / F10
                            End If
                        End If
                    End With
                End If
                '-------------------
            End If

        Catch ex As Exception
            FANCOIL_SELECTION_ERROR_CODE = 54
            DoMsgBox(ex.ToString(), 30000)
        End Try
    End Sub

    Private Sub OUT_VALS_FOR_MELREMEX()
        ' Fills the noise-criteria, noise-rating and throw-distance columns and fields under one
        ' user profile only. MTL_ECM types, and any external pressure above 0, blank the columns
        ' and zero the fields. Voltage modes interpolate between SP rows, CRS_ECM uses its own
        ' functions, CRSL types write nothing, and the rest read the SP row of ActualSpeed.
        Try
            If IsUser("MELREMEX") Then
                If IS_MTL_ECM() Then
                    Txts(CCols.NoiseCriteria, NumOfRows) = ""
                    Txts(CCols.NoiseRating, NumOfRows) = ""
                    Txts(CCols.ThrowDistance, NumOfRows) = ""
                    ThrowDistance = 0
                    NoiseCriteria = 0
                    Exit Sub
                End If

                If INP(ActualPos).ExtPressIdx > 0 Then
                    Txts(CCols.NoiseCriteria, NumOfRows) = ""
                    Txts(CCols.NoiseRating, NumOfRows) = ""
                    Txts(CCols.ThrowDistance, NumOfRows) = ""
                    ThrowDistance = 0
                    NoiseCriteria = 0
                    Exit Sub
                End If
                If Selected_Speed_Range = InpPosSpeed_VOLTS_From_Performance Or ((IS_CRC_ECM() Or IS_CVP_ECM()) And Selected_Speed_Range >= InpPosSpeed_1_TO_10V And InpPosSpeed_1_TO_10V > 0) Then
                    Txts(CCols.NoiseRating, NumOfRows) = Format(NoiseR, "0")

                    Dim T0_10 As Single = FC(FanType2).SZ(mdIdx).SP(VOLT_INTERPOLATION_INDEX + 1).NoiseCriteria
                    v = FC(FanType2).SZ(mdIdx).SP(VOLT_INTERPOLATION_INDEX).NoiseCriteria
                    ' Two-row interpolation as elsewhere: SP(index) is weighted by the factor and
                    ' SP(index + 1) by the rest, so 30 and 36 with factor 0.5 give 33.
                    NoiseCriteria = T0_10 + (v - T0_10) * VOLT_INTERPOLATION_FACTOR
                    Txts(CCols.NoiseCriteria, NumOfRows) = Format(NoiseCriteria, "0")

                    If Fun = 2 Then
                        'Cooling
                        T0_10 = FC(FanType2).SZ(mdIdx).SP(VOLT_INTERPOLATION_INDEX + 1).ThrowDistanceCooling
                        v = FC(FanType2).SZ(mdIdx).SP(VOLT_INTERPOLATION_INDEX).ThrowDistanceCooling
                        ThrowDistance = T0_10 + (v - T0_10) * VOLT_INTERPOLATION_FACTOR
                        Txts(CCols.ThrowDistance, NumOfRows) = Format(ThrowDistance, "0.0")
                    Else
                        'Heating
                        T0_10 = FC(FanType2).SZ(mdIdx).SP(VOLT_INTERPOLATION_INDEX + 1).ThrowDistanceHeating
                        v = FC(FanType2).SZ(mdIdx).SP(VOLT_INTERPOLATION_INDEX).ThrowDistanceHeating
                        ThrowDistance = T0_10 + (v - T0_10) * VOLT_INTERPOLATION_FACTOR
                        Txts(CCols.ThrowDistance, NumOfRows) = Format(ThrowDistance, "0.0")
                    End If
                ElseIf IS_CRS_ECM() Then
                    ' This local ActualSpeed hides the global one inside the branch only.
                    Dim ActualSpeed As Short = ActualSpeed_From_ActualSpeedIdx(FanType2, ActualSpeedIdx_of_Calc2)
                    NoiseCriteria = CRS_ECM_NoiseCriteria(mdIdx, ActualSpeed)
                    Txts(CCols.NoiseCriteria, NumOfRows) = Format(NoiseCriteria, "0")

                    'The Comfort Sound doesn't show the "Noise Rating" (NR)
                    'for CRSL and CRSO. Only the CRS shows the "Noise Rating" value.
                    Txts(CCols.NoiseRating, NumOfRows) = Format(NoiseR, "0")
                Else
                    If IS_CRSL() OrElse IS_CRSL_ECM() Then
                        Exit Sub
                    End If
                    Txts(CCols.NoiseRating, NumOfRows) = Format(NoiseR, "0")
                    NoiseCriteria = FC(FanType2).SZ(mdIdx).SP(ActualSpeed).NoiseCriteria
                    Txts(CCols.NoiseCriteria, NumOfRows) = Format(NoiseCriteria, "0")

                    ' Throw distance is written only for series outside this list. Cooling reads
                    ' the cooling value and heating the heating value.
                    If IS_CRSO() Or IS_CRS_ECM() Or IS_CRSL() Or IS_CRSL_ECM() Or IS_MTL() Then
                        '25-2-2015
                    Else
                        If Fun = 2 Then
                            'Cooling
                            ThrowDistance = FC(FanType2).SZ(mdIdx).SP(ActualSpeed).ThrowDistanceCooling
                            Txts(CCols.ThrowDistance, NumOfRows) = Format(ThrowDistance, "0.0")
                        Else
                            'Heating
                            ThrowDistance = FC(FanType2).SZ(mdIdx).SP(ActualSpeed).ThrowDistanceHeating
                            Txts(CCols.ThrowDistance, NumOfRows) = Format(ThrowDistance, "0.0")
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            FANCOIL_SELECTION_ERROR_CODE = 54
            DoMsgBox(ex.ToString(), 30000)
        End Try
    End Sub

    Private Sub OUT_dBA()
        ' Series with their own noise tables also get separate inlet and outlet levels, and their
        ' global levels fill the main columns. All other series show DBAp and DBAw.
        If IS_MTL() Or IS_MTL_ECM() Or IS_CRSO() Or IS_CRS_ECM() Or IS_CRSL() Or IS_CRSL_ECM() Then
            '19-5-2015
            Txts(CCols.LpdBA_in, NumOfRows) = Format(DBAp_in, "0")
            Txts(CCols.LpdBA_out, NumOfRows) = Format(DBAp_out, "0")
            Txts(CCols.LWdBA_in, NumOfRows) = Format(DBAw_in, "0")
            Txts(CCols.LWdBA_out, NumOfRows) = Format(DBAw_out, "0")
        End If
        If IS_CRSO() Or IS_MTL() Or IS_MTL_ECM() Or IS_CRS_ECM() Or IS_CRSL() Or IS_CRSL_ECM() Then
            Txts(CCols.LpdBA, NumOfRows) = Format(DBAp_global, "0")
            Txts(CCols.LWdBA, NumOfRows) = Format(DBAw_global, "0")
        Else
            Txts(CCols.LpdBA, NumOfRows) = Format(DBAp, "0")
            Txts(CCols.LWdBA, NumOfRows) = Format(DBAw, "0")
        End If
    End Sub

    Private Sub OneModel_OUT()
        ' Writes one accepted candidate as a new grid row and saves it. The order matters.
        ' OUT_MotorW must set MotorW before cooling power is reduced by it. OUT_WATER_DAT sets
        ' kPaFormatter before DPW_RERATED and OUT_CERTIF_DATA rewrite the pressure column.
        ' OUT_CERTIF_DATA may change PCalc and PSE after they are first written.
        Try
            LoadOneLineOfTXTS()
            '---
            SPEED_NAME = GiveSpeedNameToCalcGrid(FanType, ActualSpeedIdx_of_Calc2)
            Txts(CCols.Speed, NumOfRows) = SPEED_NAME
            If PrintPercen Then Txts(CCols.Marg, NumOfRows) = Format(Perc, "###0.0")
            Call OUT_WATER_DAT()
            Call OUT_AIR_DAT()
            Call OUT_MotorW() 'carica anche MotorW
            ' In cooling, F860 × MotorW is removed from PCalc and PSE before they are shown, so
            ' both displayed values are net of the motor.
            If Fun = 2 Then
                PCalc = PCalc - (F860 * MotorW)
            End If
            Txts(CCols.TotaleW, NumOfRows) = Format(PCalc / F860, "######0")
            If Fun = 2 Then
                PSE = PSE - (F860 * MotorW)
            End If
            If Fun = 2 Then Txts(CCols.SensibW, NumOfRows) = Format(PSE / F860, "######0")
            Call DPW_RERATED()
            Call OUT_CERTIF_DATA()
            Call OUT_dBA()
            Call OUT_VALS_FOR_MELREMEX()
            Txts(CCols.mgm3, NumOfRows) = "" '(già spostato)
            ' For SK types the price and model tables use their own coil index: 1 for a single
            ' coil, 2 for CoilType 3, and 3 for any other CoilType.
            Dim TempCoilType As Integer = CoilType
            '---
            If IS_SK() Or IS_SKECM() Or IS_SKJECM() Then
                If NumCoils = 1 Then
                    TempCoilType = 1
                ElseIf CoilType = 3 Then
                    TempCoilType = 2
                Else
                    TempCoilType = 3
                End If
            End If
            '----PREZZO--------------------------------------------------------------
            Dim UsrIdx As Integer = UserIdx()
            If IsUser("FAIR") And (IS_SK() Or IS_SKECM()) Then
                Dim mb_or_elvira_idx As Integer
                Dim Esecuz_idx As Integer
                Dim ELVIRA_EXT_dBvalue As Integer
                Dim mb_or_elvira_idx_available As Integer
                ' With Option Strict Off, IIf's Object result is converted to Integer on
                ' assignment: 0 for SK and 1 for SKECM.
                mb_or_elvira_idx = IIf(IS_SK(), 0, 1)
                Esecuz_idx = INP(ActualPos).Esecuz - 1
                ELVIRA_EXT_dBvalue = 1 - INP(ActualPos).SK_Version_ELVIRA
                mb_or_elvira_idx_available = FAIR_SK_PIPE_E() 'Selection_Idx_of_mb_or_elvira_with_E_vailable
                PREZ = CSng(Trim(FAIR_SK_PRICES(mb_or_elvira_idx_available, mdIdx, CoilType - 1, mb_or_elvira_idx, Esecuz_idx, ELVIRA_EXT_dBvalue)))
            ElseIf IsUser("MELREMEX") And (IS_CRSO() Or IS_CRS_ECM()) Then
                Dim Filter_idx As Integer = INP(ActualPos).Filter
                Dim CRS_VERSION_idx As Integer
                If IS_CRSO() Then
                    CRS_VERSION_idx = 0
                Else
                    CRS_VERSION_idx = 1
                End If
                PREZ = MELREMEX_CRS_PRICES(CRS_VERSION_idx, mdIdx - 1, CoilType - 1, Filter_idx)
            ElseIf IsUser("MELREMEX") And (IS_CRSL() Or IS_CRSL_ECM()) Then
                Dim Filter_idx As Integer = INP(ActualPos).Filter
                Dim CRSL_VERSION_idx As Integer
                If IS_CRSL() Then
                    CRSL_VERSION_idx = 0
                Else
                    CRSL_VERSION_idx = 1
                End If
                PREZ = MELREMEX_CRSL_PRICES(CRSL_VERSION_idx, mdIdx - 1, CoilType - 1, Filter_idx)
            ElseIf IsUser("MELREMEX") And (IS_CVP() Or IS_CVP_ECM()) Then
                '-------------------
                Dim Esecuz_idx As Integer = CInt(IIf(IS_CVP(), 0, 1))
                Dim Esecuz As Short = INP(ActualPos).Esecuz
                Dim CVP_RemoteControl As Integer
                CVP_RemoteControl = 0
                ' Esecuz is a bit set, and a later test overrides an earlier one. A value with
                ' both the remote-control and board bits gives 2, and one with both valve bits
                ' gives 2 (three-way).
                If (Esecuz And CVP_CodeOf(CVP_indexof_RemoteControl)) Then CVP_RemoteControl = 1
                If (Esecuz And CVP_CodeOf(CVP_indexof_MBelectronicBoard)) Then CVP_RemoteControl = 2
                Dim CVP_ElectricHeater As Integer = CInt(IIf((Esecuz And CVP_CodeOf(CVP_indexof_ElectricHeater)), 1, 0))
                Dim CVP_Valve_idx As Integer
                CVP_Valve_idx = 0
                If (Esecuz And CVP_CodeOf(CVP_indexof_TwoWayValve)) Then CVP_Valve_idx = 1
                If (Esecuz And CVP_CodeOf(CVP_indexof_ThreeWayValve)) Then CVP_Valve_idx = 2
                PREZ = MELREMEX_CVP_PRICES(Esecuz_idx, mdIdx - 1, CVP_Valve_idx, CVP_RemoteControl, CVP_ElectricHeater)
                '---------------------
            ElseIf IsUser("MELREMEX") And IS_CFF_ECM() Then
                Dim CFF_version_idx As Integer = 0
                Dim CFF_Valve_idx As Integer = 0
                Dim CFF_Control_idx As Integer = 0
                Dim CFF_side_idx As Integer = 0
                DECODE_CFF_MELREMEX_ESECUZ(CFF_version_idx, CFF_Valve_idx, CFF_Control_idx, CFF_side_idx)
                PREZ = MELREMEX_CFF_PRICES(CFF_version_idx, mdIdx - 1, CFF_Valve_idx, CFF_Control_idx, CFF_side_idx)
            ElseIf IsUser("MELREMEX") And (IS_CCN() Or IS_CCN_ECM()) Then
                Dim Filter_idx As Integer = INP(ActualPos).Filter
                Dim Connections_Side_idx As Integer = INP(ActualPos).Connection_Side
                Dim CCN_VERSION_idx As Integer
                If IS_CCN() Then
                    CCN_VERSION_idx = 0
                Else
                    CCN_VERSION_idx = 1
                End If
                Dim Height_idx As Integer = INP(ActualPos).Height
                Dim SpeedRange_idx As Integer = INP(ActualPos).SpeedRange
                PREZ = MELREMEX_CCN_PRICES(CCN_VERSION_idx, mdIdx - 1, CoilType - 1, Filter_idx, Height_idx, SpeedRange_idx)
            ElseIf IsUser("MELREMEX") And (IS_SK() Or IS_SKECM()) Then
                Dim mb_or_elvira_idx As Integer
                Dim SK_Version_MB As Integer
                Dim SK_Version_ELVIRA As Integer
                mb_or_elvira_idx = IIf(IS_SK(), 0, 1)
                SK_Version_MB = INP(ActualPos).SK_Version_MB
                SK_Version_ELVIRA = INP(ActualPos).SK_Version_Eectric_Res
                PREZ = MELREMEX_SK_PRICES(mdIdx, CoilType - 1, mb_or_elvira_idx, SK_Version_MB, SK_Version_ELVIRA)
            ElseIf IsUser("MELREMEX") And IS_SKJECM() Then
                Dim SK_Version_MB As Integer
                Dim SK_Version_ELVIRA As Integer
                SK_Version_MB = INP(ActualPos).SK_Version_MB
                SK_Version_ELVIRA = INP(ActualPos).SK_Version_Eectric_Res
                PREZ = MELREMEX_SKJ_PRICES(mdIdx - 1, CoilType - 1, SK_Version_MB, SK_Version_ELVIRA)
            ElseIf IsUser("MELREMEX") And IS_MTL() Then
                PREZ = MELREMEX_MT_PRICES(mdIdx - 1, CoilType - 1)
            ElseIf IsUser("MELREMEX") And IS_MTL_ECM() Then
                PREZ = MELREMEX_MTLECM_PRICES(mdIdx - 1, CoilType - 1)
            ElseIf IsUser("MELREMEX") And (IS_CRC() Or IS_CRC_ECM()) Then
                Dim esecuz_idx As Integer = INP(ActualPos).Esecuz - 1
                Dim Filter_idx As Integer = INP(ActualPos).Filter - 2 'la prima è per le CRR
                Dim Connections_Side_idx As Integer = INP(ActualPos).Connection_Side
                Dim SpeedRange_idx As Integer = INP(ActualPos).SpeedRange
                If IS_CRC() Then PREZ = MELREMEX_CRC_PRICES(esecuz_idx, mdIdx - 1, CoilType - 1, Filter_idx, SpeedRange_idx)
                If IS_CRC_ECM() Then PREZ = MELREMEX_CRC_ECM_PRICES(esecuz_idx, mdIdx - 1, CoilType - 1, Filter_idx)
            ElseIf IsUser("JALRAREL") And (IS_CRC() Or IS_CRC_ECM()) Then
                Dim esecuz_idx As Integer = INP(ActualPos).Esecuz - 1
                If IS_CRC() Then PREZ = JALRAREL_CRC_PRICES(esecuz_idx, mdIdx - 1, CoilType - 1)
                If IS_CRC_ECM() Then PREZ = JALRAREL_CRC_ECM_PRICES(esecuz_idx, mdIdx - 1, CoilType - 1)
            ElseIf IsUser("JALRAREL") And IS_CCN() Then
                PREZ = JALRAREL_CCN_PRICES(mdIdx - 1, CoilType - 1)
            ElseIf IsUser("JALRAREL") And IS_CCN_ECM() Then
                PREZ = JALRAREL_CCN_ECM_PRICES(mdIdx - 1, CoilType - 1)
            ElseIf IsUser("JALRAREL") And (IS_SK() Or IS_SKECM()) Then
                PREZ = JALRAREL_SK_PRICES(mdIdx, CoilType - 1, INP(ActualPos).Esecuz - 1, IIf(IS_SK(), 0, 1))
            ElseIf IsUser("JALRAREL") And IS_SKJECM() Then
                PREZ = JALRAREL_SKJ_PRICES(mdIdx - 1, CoilType - 1, INP(ActualPos).Esecuz - 1)
            ElseIf IsUser("JALRAREL") And (IS_CRSL() Or IS_CRSL_ECM()) Then
                PREZ = JALRAREL_CRSL_PRICES(IIf(IS_CRSL(), 0, 1), mdIdx - 1, CoilType - 1)
            ElseIf IsUser("JALRAREL") And (IS_MTL() Or IS_MTL_ECM()) Then
                PREZ = JALRAREL_MT_PRICES(IIf(IS_MTL(), 0, 1), mdIdx - 1, CoilType - 1)
            ElseIf IsUser("JALRAREL") And (IS_CVP() Or IS_CVP_ECM()) Then
                Dim Esecuz_idx As Integer = CInt(IIf(IS_CVP(), 0, 1))
                Dim Esecuz As Short = INP(ActualPos).Esecuz
                Dim CVP_RemoteControl As Integer
                CVP_RemoteControl = 0
                If (Esecuz And CVP_CodeOf(CVP_indexof_RemoteControl)) Then CVP_RemoteControl = 1
                If (Esecuz And CVP_CodeOf(CVP_indexof_MBelectronicBoard)) Then CVP_RemoteControl = 2
                Dim CVP_ElectricHeater As Integer = CInt(IIf((Esecuz And CVP_CodeOf(CVP_indexof_ElectricHeater)), 1, 0))
                Dim CVP_Valve_idx As Integer
                CVP_Valve_idx = 0
                If (Esecuz And CVP_CodeOf(CVP_indexof_TwoWayValve)) Then CVP_Valve_idx = 1
                If (Esecuz And CVP_CodeOf(CVP_indexof_ThreeWayValve)) Then CVP_Valve_idx = 2
                PREZ = JALRAREL_CVP_PRICES(Esecuz_idx, mdIdx - 1, CVP_Valve_idx, CVP_RemoteControl, CVP_ElectricHeater)
            ElseIf IS_CVP() Or IS_CVP_ECM() Then
                Dim CVP_ECM As Short = 0
                If IS_CVP_ECM() Then CVP_ECM = 1
                PREZ = CVP_Price(CVP_ECM, mdIdx, Esec, 0)
                ' Under one user profile, CURRENCY_CODE 1 re-reads the price from the second price
                ' column.
                If IsUser("SYROTOR") AndAlso CURRENCY_CODE = 1 Then PREZ = CVP_Price(CVP_ECM, mdIdx, Esec, 1)
                CodiceMagaz = CVP_CodiceMagaz(CVP_ECM, mdIdx, Esec)
                DIMENSION = CVP_DIMENSION(CVP_ECM, mdIdx, Esec)
                '------------
                a = CVP_MODEL_DESCR_BY_EXECUTION(CVP_ECM, Esec)
                Dim ModelDescr As String = ""
                ' A description holding "|" carries two texts: the part before it is used for
                ' language code "RU" and the part after it otherwise. For example, "A|B" gives B
                ' for any other language.
                If a <> Nothing Then
                    If a.Contains("|") Then
                        Dim arr() As String = a.Split("|"c)
                        If Lang_Name_Code = "RU" Then
                            ModelDescr = arr(0)
                        Else
                            ModelDescr = arr(1)
                        End If
                    Else
                        ModelDescr = a
                    End If
                End If
                MODEL_DESCR_BY_EXECUTION = ModelDescr
                '------------
            ElseIf IS_CFF_ECM() Then
                PREZ = CFF_Price(mdIdx, Esec)
                CodiceMagaz = CFF_CodiceMagaz(mdIdx, Esec)
                DIMENSION = ""
            Else
                '8/5/2018
                If ATLAS_PROGRAM_VERSION Then
                    '12-11-2014
                    PREZ = 0
                    CodiceMagaz = ""
                    DIMENSION = ""
                Else
                    ' SK ECM types take their execution index from GET_SK_VERSION for the current
                    ' size instead of Esec.
                    Dim ext_esecuz As Integer = Esec
                    If IS_SKJECM() Or IS_SKECM() Then
                        ext_esecuz = GET_SK_VERSION(mdIdx)
                    End If
                    PREZ = Exec(ext_esecuz).Price(TempCoilType, mdIdx, FanType, UsrIdx)
                    CodiceMagaz = Exec(ext_esecuz).CodiceMagaz(TempCoilType, mdIdx, FanType)
                    DIMENSION = Exec(ext_esecuz).DIMENSION_OEM(TempCoilType, mdIdx, FanType)
                    MODEL_DESCR_BY_EXECUTION = GET_MODEL_DESCR_BY_EXECUTION(ext_esecuz, TempCoilType, FanType)
                End If
            End If
            ' Several user profiles replace the model name that OneModelCalc built with a name
            ' from their own tables. The other profiles keep the OneModelCalc name.
            If IsUser("SYROTOR MILAZO CARRIER") Then 'VentArea
                If IS_CVP() Or IS_CVP_ECM() Then
                    Dim CVP_ECM As Short = 0
                    If IS_CVP_ECM() Then CVP_ECM = 1
                    ActualModelName = CVP_MODEL(CVP_ECM, mdIdx, Esec)
                Else
                    ActualModelName = Exec(Esec).MODEL(TempCoilType, mdIdx, FanType)
                End If
            ElseIf IsUser("TALTAVIO") Then
                If IS_CVP_ECM() Then
                    'per il momento è un solo modello ECM
                    ActualModelName = CVP_MODEL(1, mdIdx, Esec)
                Else
                    Dim ext_esecuz As Short = Esec
                    ' Under this profile, SK ECM types with SK_ECM_VERSION_MB 2 and Esec 2 look up
                    ' execution 3 instead.
                    If (IS_SKECM() Or IS_SKJECM()) AndAlso SK_ECM_VERSION_MB = 2 And Esec = 2 Then
                        ext_esecuz = 3
                    End If
                    Dim Num_Coils As Integer = INP(ActualPos).NumOfCoils
                    ActualModelName = Exec(ext_esecuz).MODEL(Num_Coils, mdIdx, FanType)
                End If
            ElseIf IsUser("FAIR") And (IS_SK() Or IS_SKECM()) Then
                Dim mb_or_elvira_idx As Integer
                Dim Esecuz_idx As Integer
                Dim ELVIRA_EXT_dBvalue As Integer
                Dim mb_or_elvira_idx_available As Integer
                mb_or_elvira_idx = IIf(IS_SK(), 0, 1)
                Esecuz_idx = INP(ActualPos).Esecuz - 1
                ELVIRA_EXT_dBvalue = 1 - INP(ActualPos).SK_Version_ELVIRA
                mb_or_elvira_idx_available = FAIR_SK_PIPE_E() 'Selection_Idx_of_mb_or_elvira_with_E_vailable
                ActualModelName = Trim(FAIR_SK_MODELS(mb_or_elvira_idx_available, mdIdx, CoilType - 1, mb_or_elvira_idx, Esecuz_idx, ELVIRA_EXT_dBvalue))
                CodiceMagaz = Trim(FAIR_SK_PART_CODES(mb_or_elvira_idx_available, mdIdx, CoilType - 1, mb_or_elvira_idx, Esecuz_idx, ELVIRA_EXT_dBvalue))
            ElseIf IsUser("MELREMEX") Then
                If IS_CRSO() Or IS_CRS_ECM() Then
                    Dim Filter_idx As Integer = INP(ActualPos).Filter
                    Dim Connection_Side_idx As Integer = INP(ActualPos).Connection_Side
                    Dim CRS_VERSION_idx As Integer
                    If IS_CRSO() Then
                        CRS_VERSION_idx = 0
                    Else
                        CRS_VERSION_idx = 1
                    End If
                    ActualModelName = MELREMEX_CRS_MODELS(CRS_VERSION_idx, mdIdx - 1, CoilType - 1, Filter_idx, Connection_Side_idx)
                    CodiceMagaz = MELREMEX_CRS_PART_CODES(CRS_VERSION_idx, mdIdx - 1, CoilType - 1, Filter_idx, Connection_Side_idx)
                End If
                If IS_CRSL() Or IS_CRSL_ECM() Then
                    Dim Filter_idx As Integer = INP(ActualPos).Filter
                    Dim Connection_Side_idx As Integer = INP(ActualPos).Connection_Side
                    Dim CRSL_VERSION_idx As Integer
                    If IS_CRSL() Then
                        CRSL_VERSION_idx = 0
                    Else
                        CRSL_VERSION_idx = 1
                    End If
                    ActualModelName = MELREMEX_CRSL_MODELS(CRSL_VERSION_idx, mdIdx - 1, CoilType - 1, Filter_idx, Connection_Side_idx)
                    CodiceMagaz = MELREMEX_CRSL_PART_CODES(CRSL_VERSION_idx, mdIdx - 1, CoilType - 1, Filter_idx, Connection_Side_idx)
                End If
                If IS_CVP() Or IS_CVP_ECM() Then
                    Dim Esecuz_idx As Integer = CInt(IIf(IS_CVP(), 0, 1))
                    Dim Esecuz As Short = INP(ActualPos).Esecuz
                    Dim CVP_RemoteControl As Integer
                    CVP_RemoteControl = 0
                    If (Esecuz And CVP_CodeOf(CVP_indexof_RemoteControl)) Then CVP_RemoteControl = 1
                    If (Esecuz And CVP_CodeOf(CVP_indexof_MBelectronicBoard)) Then CVP_RemoteControl = 2
                    Dim CVP_ElectricHeater As Integer = CInt(IIf((Esecuz And CVP_CodeOf(CVP_indexof_ElectricHeater)), 1, 0))
                    Dim CVP_Valve_idx As Integer
                    CVP_Valve_idx = 0
                    If (Esecuz And CVP_CodeOf(CVP_indexof_TwoWayValve)) Then CVP_Valve_idx = 1
                    If (Esecuz And CVP_CodeOf(CVP_indexof_ThreeWayValve)) Then CVP_Valve_idx = 2
                    ActualModelName = MELREMEX_CVP_MODELS(Esecuz_idx, mdIdx - 1, CVP_Valve_idx, CVP_RemoteControl, CVP_ElectricHeater)
                    CodiceMagaz = MELREMEX_CVP_PART_CODES(Esecuz_idx, mdIdx - 1, CVP_Valve_idx, CVP_RemoteControl, CVP_ElectricHeater)
                End If
                If IS_CFF_ECM() Then
                    Dim CFF_version_idx As Integer = 0
                    Dim CFF_Valve_idx As Integer = 0
                    Dim CFF_Control_idx As Integer = 0
                    Dim CFF_side_idx As Integer = 0
                    DECODE_CFF_MELREMEX_ESECUZ(CFF_version_idx, CFF_Valve_idx, CFF_Control_idx, CFF_side_idx)
                    CodiceMagaz = MELREMEX_CFF_PART_CODES(CFF_version_idx, mdIdx - 1, CFF_Valve_idx, CFF_Control_idx, CFF_side_idx)
                    ActualModelName = MELREMEX_CFF_MODELS(CFF_version_idx, mdIdx - 1, CFF_Valve_idx, CFF_Control_idx, CFF_side_idx)
                End If
                If IS_CCN() Or IS_CCN_ECM() Then
                    Dim Filter_idx As Integer = INP(ActualPos).Filter
                    Dim Connection_Side_idx As Integer = INP(ActualPos).Connection_Side
                    Dim CCN_VERSION_idx As Integer
                    If IS_CCN() Then
                        CCN_VERSION_idx = 0
                    Else
                        CCN_VERSION_idx = 1
                    End If
                    Dim Height_idx As Integer = INP(ActualPos).Height
                    Dim SpeedRange_idx As Integer = INP(ActualPos).SpeedRange
                    ActualModelName = MELREMEX_CCN_MODELS(CCN_VERSION_idx, mdIdx - 1, CoilType - 1, Filter_idx, Height_idx, SpeedRange_idx, Connection_Side_idx)
                    CodiceMagaz = MELREMEX_CCN_PART_CODES(CCN_VERSION_idx, mdIdx - 1, CoilType - 1, Filter_idx, Height_idx, SpeedRange_idx, Connection_Side_idx)
                    DIMENSION = MELREMEX_CCN_DIMENSIONS(Height_idx, mdIdx - 1)
                End If
                If IS_SK() Or IS_SKECM() Then
                    Dim mb_or_elvira_idx As Integer
                    Dim SK_Version_MB As Integer
                    Dim SK_Version_ELVIRA As Integer
                    mb_or_elvira_idx = IIf(IS_SK(), 0, 1)
                    SK_Version_MB = INP(ActualPos).SK_Version_MB
                    SK_Version_ELVIRA = INP(ActualPos).SK_Version_Eectric_Res
                    ActualModelName = MELREMEX_SK_MODELS(mdIdx, CoilType - 1, mb_or_elvira_idx, SK_Version_MB, SK_Version_ELVIRA)
                    CodiceMagaz = MELREMEX_SK_PART_CODES(mdIdx, CoilType - 1, mb_or_elvira_idx, SK_Version_MB, SK_Version_ELVIRA)
                    DIMENSION = MELREMEX_SK_DIMENSIONS(mdIdx)
                End If
                If IS_SKJECM() Then
                    Dim SK_Version_MB As Integer
                    Dim SK_Version_ELVIRA As Integer
                    SK_Version_MB = INP(ActualPos).SK_Version_MB
                    SK_Version_ELVIRA = INP(ActualPos).SK_Version_Eectric_Res
                    ActualModelName = MELREMEX_SKJ_MODELS(mdIdx - 1, CoilType - 1, SK_Version_MB, SK_Version_ELVIRA)
                    CodiceMagaz = MELREMEX_SKJ_PART_CODES(mdIdx - 1, CoilType - 1, SK_Version_MB, SK_Version_ELVIRA)
                End If
                If IS_MTL() Then
                    Dim MT_Version_MB As Integer = INP(ActualPos).Connection_Side
                    ActualModelName = MELREMEX_MT_MODELS(mdIdx - 1, CoilType - 1, MT_Version_MB)
                    CodiceMagaz = MELREMEX_MT_PART_CODES(mdIdx - 1, CoilType - 1, MT_Version_MB)
                End If
                If IS_MTL_ECM() Then
                    Dim MTL_ECM_Version_MB As Integer = INP(ActualPos).Connection_Side
                    ActualModelName = MELREMEX_MTLECM_MODELS(mdIdx - 1, CoilType - 1, MTL_ECM_Version_MB)
                    CodiceMagaz = MELREMEX_MTLECM_PART_CODES(mdIdx - 1, CoilType - 1, MTL_ECM_Version_MB)
                End If
                If IS_CRC() Or IS_CRC_ECM() Then
                    Dim esecuz_idx As Integer = INP(ActualPos).Esecuz - 1
                    Dim Filter_idx As Integer = INP(ActualPos).Filter - 2
                    Dim Connections_Side_idx As Integer = INP(ActualPos).Connection_Side
                    Dim SpeedRange_idx As Integer = INP(ActualPos).SpeedRange
                    If IS_CRC() Then
                        ActualModelName = MELREMEX_CRC_MODELS(esecuz_idx, mdIdx - 1, CoilType - 1, Filter_idx, Connections_Side_idx, SpeedRange_idx)
                        CodiceMagaz = MELREMEX_CRC_PART_CODES(esecuz_idx, mdIdx - 1, CoilType - 1, Filter_idx, Connections_Side_idx, SpeedRange_idx)
                    End If
                    If IS_CRC_ECM() Then
                        ActualModelName = MELREMEX_CRC_ECM_MODELS(esecuz_idx, mdIdx - 1, CoilType - 1, Filter_idx, Connections_Side_idx)
                        CodiceMagaz = MELREMEX_CRC_ECM_PART_CODES(esecuz_idx, mdIdx - 1, CoilType - 1, Filter_idx, Connections_Side_idx)
                    End If
                    DIMENSION = MELREMEX_CRC_DIMENSIONS(esecuz_idx, mdIdx - 1)
                End If
            ElseIf IsUser("JALRAREL") Then
                Dim esecuz_idx As Integer = INP(ActualPos).Esecuz - 1
                If IS_CRC() Then
                    ActualModelName = JALRAREL_CRC_MODELS(esecuz_idx, mdIdx - 1, CoilType - 1)
                    CodiceMagaz = JALRAREL_CRC_PART_CODES(esecuz_idx, mdIdx - 1, CoilType - 1)
                End If
                If IS_CRC_ECM() Then
                    ActualModelName = JALRAREL_CRC_ECM_MODELS(esecuz_idx, mdIdx - 1, CoilType - 1)
                    CodiceMagaz = JALRAREL_CRC_ECM_PART_CODES(esecuz_idx, mdIdx - 1, CoilType - 1)
                End If
                If IS_CCN() Then
                    ActualModelName = JALRAREL_CCN_MODELS(mdIdx - 1, CoilType - 1)
                    CodiceMagaz = JALRAREL_CCN_PART_CODES(mdIdx - 1, CoilType - 1)
                End If
                If IS_CCN_ECM() Then
                    ActualModelName = JALRAREL_CCN_ECM_MODELS(mdIdx - 1, CoilType - 1)
                    CodiceMagaz = JALRAREL_CCN_ECM_PART_CODES(mdIdx - 1, CoilType - 1)
                End If
                If IS_SK() Or IS_SKECM() Then
                    ActualModelName = JALRAREL_SK_MODELS(mdIdx, CoilType - 1, esecuz_idx, IIf(IS_SK(), 0, 1))
                    CodiceMagaz = JALRAREL_SK_PART_CODES(mdIdx, CoilType - 1, esecuz_idx, IIf(IS_SK(), 0, 1))
                End If
                If IS_SKJECM() Then
                    ActualModelName = JALRAREL_SKJ_MODELS(mdIdx - 1, CoilType - 1, esecuz_idx)
                    CodiceMagaz = JALRAREL_SKJ_PART_CODES(mdIdx - 1, CoilType - 1, esecuz_idx)
                End If
                If IS_CRSL() Or IS_CRSL_ECM() Then
                    ActualModelName = JALRAREL_CRSL_MODELS(IIf(IS_CRSL(), 0, 1), mdIdx - 1, CoilType - 1)
                    CodiceMagaz = JALRAREL_CRSL_PART_CODES(IIf(IS_CRSL(), 0, 1), mdIdx - 1, CoilType - 1)
                End If
                If IS_MTL() Or IS_MTL_ECM() Then
                    ActualModelName = JALRAREL_MT_MODELS(IIf(IS_MTL(), 0, 1), mdIdx - 1, CoilType - 1)
                    CodiceMagaz = JALRAREL_MT_PART_CODES(IIf(IS_MTL(), 0, 1), mdIdx - 1, CoilType - 1)
                End If
                If IS_CVP() Or IS_CVP_ECM() Then
                    Dim Version_idx As Integer = CInt(IIf(IS_CVP(), 0, 1))
                    Dim Esecuz As Short = INP(ActualPos).Esecuz
                    Dim CVP_RemoteControl As Integer
                    CVP_RemoteControl = 0
                    If (Esecuz And CVP_CodeOf(CVP_indexof_RemoteControl)) Then CVP_RemoteControl = 1
                    If (Esecuz And CVP_CodeOf(CVP_indexof_MBelectronicBoard)) Then CVP_RemoteControl = 2
                    Dim CVP_ElectricHeater As Integer = CInt(IIf((Esecuz And CVP_CodeOf(CVP_indexof_ElectricHeater)), 1, 0))
                    Dim CVP_Valve_idx As Integer
                    CVP_Valve_idx = 0
                    If (Esecuz And CVP_CodeOf(CVP_indexof_TwoWayValve)) Then CVP_Valve_idx = 1
                    If (Esecuz And CVP_CodeOf(CVP_indexof_ThreeWayValve)) Then CVP_Valve_idx = 2
                    ActualModelName = JALRAREL_CVP_MODELS(Version_idx, mdIdx - 1, CVP_Valve_idx, CVP_RemoteControl, CVP_ElectricHeater)
                    CodiceMagaz = JALRAREL_CVP_PART_CODES(Version_idx, mdIdx - 1, CVP_Valve_idx, CVP_RemoteControl, CVP_ElectricHeater)
                End If
            End If
            ' Fills the alternate model name saved with the row, using the same execution index
            ' rules as the price lookup.
            If IS_CVP() Or IS_CVP_ECM() Then
                Dim CVP_ECM As Short = 0
                If IS_CVP_ECM() Then CVP_ECM = 1
                ActualModelName_GARREREL = CVP_MODEL_GARREREL(CVP_ECM, mdIdx, Esec)
            ElseIf IS_CFF_ECM() Then
                Dim EXEC_CFF_ECM As Integer = Esec
                ' Under one user profile, only the low six bits of Esec are kept for the CFF
                ' lookup.
                If IsUser("MELREMEX") Then EXEC_CFF_ECM = EXEC_CFF_ECM And &H3F
                ActualModelName_GARREREL = CFF_MODEL_GARREREL(mdIdx, EXEC_CFF_ECM)
            ElseIf ATLAS_PROGRAM_VERSION Then
                '12-11-2014
                ActualModelName_GARREREL = ""
            Else
                Dim ext_esecuz As Integer = Esec
                If IS_SKJECM() Then
                    ext_esecuz = GET_SK_VERSION(mdIdx)
                End If
                ActualModelName_GARREREL = Exec(ext_esecuz).MODEL_GARREREL(TempCoilType, mdIdx, FanType)
            End If
            ' MTL sizes 5 and up get "**" in the grid only; the saved ActualModelName has no
            ' suffix.
            If IS_MTL() AndAlso mdIdx >= 5 Then
                Txts(CCols.Modello, NumOfRows) = ActualModelName & "**"
            Else
                Txts(CCols.Modello, NumOfRows) = ActualModelName
            End If
            ' FattPrezzo scales every price except MTL, CVP and CCN types.
            If Not (IS_MTL() Or IS_MTL_ECM() Or IS_CVP() Or IS_CVP_ECM()) AndAlso Not (IS_CCN() Or IS_CCN_ECM()) Then
                PREZ = PREZ * FattPrezzo
            End If
            ' Listed profiles show prices with two decimals; all others round to whole units.
            If IsUser("MELREMEX JALRAREL DRAVIRIA SYROTOR MILAZO") Then
                a = "#####0.00" 'completa di centesimi
            Else
                a = "########0" 'Tutto in lire
            End If
            Dim PREZ_temp As Single = PREZ
            ' Under one user profile with CURRENCY_CODE 1, the price is multiplied by
            ' RATIO_EUR_CHF and shown with decimals. That profile then replaces the text with the
            ' SorteList_PRICES entry for CodiceMagaz, or with an empty string when the code is
            ' missing.
            If IsUser("GARREREL") AndAlso CURRENCY_CODE = 1 Then
                PREZ_temp = PREZ_temp * RATIO_EUR_CHF
                a = "#####0.00" 'completa di centesimi
            End If
            b = Format(PREZ_temp, a)
            If IsUser("GARREREL") Then
                Dim cod As String = ""
                If SorteList_PRICES.ContainsKey(CodiceMagaz) Then cod = SorteList_PRICES(CodiceMagaz)
                b = cod
            End If
            Txts(CCols.Listino, NumOfRows) = b
            Txts(CCols.DIMENSION, NumOfRows) = DIMENSION 'not used
            Dim Y As Integer = NumOfRows
            ' Row numbers count from the block start. With Y3MIN 14, row 16 shows 3.
            Txts(CCols.num, NumOfRows) = Str(Y - Y3MIN + 1)
            Txts(CCols.Selection, NumOfRows) = "-"
            Call OUT_SAVE_DATA_OF_ONE_MODEL(Y)
            '------------------------------------------------------------------------
        Catch ex As Exception
            FANCOIL_SELECTION_ERROR_CODE = 54
            DoMsgBox(ex.ToString(), 30000)
        End Try
    End Sub
    Public Sub DECODE_CFF_MELREMEX_ESECUZ(ByRef version As Integer, ByRef valve As Integer, ByRef control As Integer, ByRef side As Integer)
        ' Decodes the execution bits into table indices. Each index stays 0 when its bits are
        ' absent, and a later test overrides an earlier one, so both valve bits give valve 2 and
        ' both command bits give control 2.
        Dim EXEC_CFF_ECM As Short = INP(ActualPos).Esecuz
        version = 0
        valve = 0
        control = 0
        side = 0
        If (EXEC_CFF_ECM And CFF_CodeOf(CFF_indexof_IV)) Then version = 1
        If (EXEC_CFF_ECM And CFF_CodeOf(CFF_indexof_TwoWayValve)) Then valve = 1
        If (EXEC_CFF_ECM And CFF_CodeOf(CFF_indexof_ThreeWayValve)) Then valve = 2
        If (EXEC_CFF_ECM And CFF_CodeOf(CFF_indexof_Command_ECO)) Then control = 1
        If (EXEC_CFF_ECM And CFF_CodeOf(CFF_indexof_Command_TOUCH)) Then control = 2
        If (EXEC_CFF_ECM And CFF_CodeOf(CFF_indexof_Rightside)) Then side = 1
    End Sub
    Private Sub OUT_SAVE_DATA_OF_ONE_MODEL(ByVal RowNumber As Integer)
        ' Copies the current candidate's state into Values_From_Calc(RowNumber) and the
        ' row-indexed arrays; rows beyond Values_From_Calc's upper bound are not saved. Later
        ' steps read these copies: ExeCalc reads md and Margin, ControlloDati reads qw, md and
        ' ForTo_Speed_Value, CalcoloByVolts reads VOLT, Calcolo_First_Last_Model reads md, and
        ' Coil_Checked reads CoilTypeTab.
        Try
            If RowNumber > UBound(Values_From_Calc) Then Exit Sub
            Values_From_Calc(RowNumber).ActualModelName = ActualModelName
            Values_From_Calc(RowNumber).ActualModelName_GARREREL = ActualModelName_GARREREL
            Values_From_Calc(RowNumber).SPEED_NAME = SPEED_NAME
            Values_From_Calc(RowNumber).PREZ = PREZ
            Values_From_Calc(RowNumber).CodiceMagaz = CodiceMagaz
            Values_From_Calc(RowNumber).MODEL_DESCR_BY_EXECUTION = MODEL_DESCR_BY_EXECUTION
            Values_From_Calc(RowNumber).DIMENSION = DIMENSION
            Values_From_Calc(RowNumber).AirFlowM3h = AirFlowM3h
            Values_From_Calc(RowNumber).AirFlowReal = AirFlow 'only in case of IS_MTL()
            ' These series save their global levels as DBAp/DBAW, matching what OneModelCalc_dBA
            ' filtered on and OUT_dBA showed.
            If IS_CRSO() Or IS_MTL() Or IS_MTL_ECM() Or IS_CRS_ECM() Or IS_CRSL() Or IS_CRSL_ECM() Then
                Values_From_Calc(RowNumber).DBAp = DBAp_global
                Values_From_Calc(RowNumber).DBAW = DBAw_global
            Else
                Values_From_Calc(RowNumber).DBAp = DBAp
                Values_From_Calc(RowNumber).DBAW = DBAw
            End If
            Values_From_Calc(RowNumber).DBAp_in = DBAp_in
            Values_From_Calc(RowNumber).DBAp_out = DBAp_out
            Values_From_Calc(RowNumber).DBAW_in = DBAw_in
            Values_From_Calc(RowNumber).DBAW_out = DBAw_out
            Values_From_Calc(RowNumber).NoiseR = NoiseR
            Values_From_Calc(RowNumber).NoiseCriteria = NoiseCriteria
            Values_From_Calc(RowNumber).ThrowDistance = ThrowDistance
            Values_From_Calc(RowNumber).md = mdIdx
            ' The raw loop index is kept here; ControlloDati matches on it when looking up a
            ' previous water flow.
            Values_From_Calc(RowNumber).ForTo_Speed_Value = ActualSpeedIdx_of_Calc2
            Values_From_Calc(RowNumber).VOLT = ActualVolt
            Values_From_Calc(RowNumber).qw = QW
            Values_From_Calc(RowNumber).Nr = NR
            Values_From_Calc(RowNumber).TU = TU
            Values_From_Calc(RowNumber).dpw = dpw
            Values_From_Calc(RowNumber).LAT = LeavingAirTemp

            Values_From_Calc(RowNumber).Power = PCalc
            Values_From_Calc(RowNumber).PSE = PSE
            Values_From_Calc(RowNumber).MotorW = MotorW
            '-
            Values_From_Calc(RowNumber).FirstSpeed = FirstSpeed
            Values_From_Calc(RowNumber).LastSpeed = LastSpeed
            ' Position within the speed range, counted from 1. For example, FirstSpeed 3 and loop
            ' index 5 give 3. The same position is also stored as ActualSpeedIdx_of_Calc2.
            Values_From_Calc(RowNumber).Progressive_of_Speed = CShort(ActualSpeedIdx_of_Calc2 - FirstSpeed) + 1
            '---
            Values_From_Calc(RowNumber).ActualSpeedIdx_of_Calc2 = CShort(ActualSpeedIdx_of_Calc2 - FirstSpeed) + 1
            Values_From_Calc(RowNumber).Condensed_water = Condensed_water
            CoilTypeTab1(RowNumber) = CoilType
            Margin(RowNumber) = Perc
            ' Records the accepted coil for this coil slot, size and speed, so that Coil_Checked
            ' can require it in the second pass.
            CoilTypeTab(CoilTypeIdx, mdIdx, ActualSpeedIdx_of_Calc2) = CoilType
        Catch ex As Exception
            FANCOIL_SELECTION_ERROR_CODE = 54
            DoMsgBox(ex.ToString(), 30000)
        End Try
    End Sub
    Private Sub OUT_MotorW()
        ' Sets MotorW, which OneModel_OUT subtracts in cooling and OUT_CERTIF_DATA uses, and
        ' writes it to the grid. Voltage modes interpolate between two SP rows. CRS_ECM, CRSL_ECM
        ' and MTL_ECM use their series functions, MTL, CRSO and CRSL use MotorWatt, and the rest
        ' read the SP row of ActualSpeed.
        Try
            If (IS_CRC_ECM() Or IS_CVP_ECM() Or IS_CRR_ECM()) And Selected_Speed_Range >= InpPosSpeed_1_TO_10V And InpPosSpeed_1_TO_10V > 0 Then
                'linear interpolation between previous value and next value comparing to "SpeedVoltage" 
                Dim T0_10 As Single = FC(FanType2).SZ(mdIdx).SP(VOLT_INTERPOLATION_INDEX + 1).MotorW
                v = FC(FanType2).SZ(mdIdx).SP(VOLT_INTERPOLATION_INDEX).MotorW
                v = T0_10 + (v - T0_10) * VOLT_INTERPOLATION_FACTOR
                MotorW = v
            ElseIf Selected_Speed_Range = InpPosSpeed_VOLTS_From_Performance Then
                Dim T0_10 As Single = FC(FanType2).SZ(mdIdx).SP(VOLT_INTERPOLATION_INDEX + 1).MotorW
                v = FC(FanType2).SZ(mdIdx).SP(VOLT_INTERPOLATION_INDEX).MotorW
                v = T0_10 + (v - T0_10) * VOLT_INTERPOLATION_FACTOR
                MotorW = v
            ElseIf IS_CRS_ECM() Then
                MotorW = CRS_ECM_Motor_W(ActualSpeed)
            ElseIf IS_CRSL_ECM() Then
                MotorW = CRSL_ECM_Motor_W(ActualSpeed)
            ElseIf IS_MTL_ECM() Then
                MotorW = MTL_ECM_Motor_W(ActualSpeed)
            ElseIf IS_MTL() Or IS_CRSO() Or IS_CRSL() Then
                MotorW = MotorWatt
            Else
                MotorW = FC(FanType2).SZ(mdIdx).SP(ActualSpeed).MotorW
            End If
            'motorW exception:
            If IS_SKECM() And mdIdx = 1 And Fun = 2 Then
                MotorW = CSng(MotorW_SKECM14(ActualSpeed))
            End If
            Txts(CCols.motorW, NumOfRows) = Format(MotorW, "0")
        Catch ex As Exception
            FANCOIL_SELECTION_ERROR_CODE = 54
            DoMsgBox(ex.ToString(), 30000)
        End Try
    End Sub

    Private Function Checked_For_ExtPress() As Boolean
        ' Returns False when this series has no airflow at the chosen external pressure or speed,
        ' meaning a factor or airflow below 0.001; Calcolo records that as code 5. An exception
        ' sets code 15 and returns True, and Calcolo checks for code 15 immediately and ends the
        ' pass.
        Try
            'Check if these input' numbers are allowed
            If IS_CRC() And Not IsUser("MELREMEX") Then
                ExtPress = INP(ActualPos).ExtPressIdx
                If ExtPress > 0 Then
                    If FattPressEst_CRC_OnMaxM3h(ExtPress, ActualSpeed, mdIdx) < 0.001 Then
                        'not avail
                        Return False
                    End If
                End If
            ElseIf IS_CRC_ECM() And Not IsUser("MELREMEX") Then
                ExtPress = INP(ActualPos).ExtPressIdx
                If ExtPress > 0 Then
                    If FattPressEst_CRC_ECM_OnMaxM3h(ExtPress, ActualSpeed, mdIdx) < 0.001 Then
                        'not avail
                        Return False
                    End If
                End If
            ElseIf IS_CRT() Then
                ExtPress = INP(ActualPos).ExtPressIdx
                If ExtPress > 0 Then
                    If FattPressEst_CRT_OnMaxM3h(ExtPress, ActualSpeed) < 0.001 Then
                        'Not avail
                        Return False
                    End If
                End If
            ElseIf IS_CRTECM() Then
                ExtPress = INP(ActualPos).ExtPressIdx
                If ExtPress > 0 Then
                    If FattPressEst_CRT_ECM_OnMaxM3h(ExtPress, ActualSpeed) < 0.001 Then
                        'Not avail
                        Return False
                    End If
                End If
            ElseIf IS_CRS_ECM() Then
                If CRS_ECM_AirFlow(ActualSpeed) < 0.001 Then
                    'Not avail
                    Return False
                End If
            ElseIf IS_CRSL_ECM() Then
                If CRSL_ECM_AirFlow(ActualSpeed) < 0.001 Then
                    'Not avail
                    Return False
                End If
            ElseIf IS_MTL_ECM() Then
                If MTL_ECM_AirFlow(ActualSpeed) < 0.001 Then
                    'Not avail
                    Return False
                End If
            End If

            Return True
        Catch ex As Exception
            FANCOIL_SELECTION_ERROR_CODE = 15
            Return True
        End Try
    End Function
    Private Function Coil_Checked() As Boolean
        ' Decides whether the current CoilType may be calculated. In the second pass of a
        ' two-function run, it must equal the coil recorded for the same slot, size and speed in
        ' the first pass. A model must exist for the coil, and a positive CoilOption must name
        ' this coil in ThisSizeCoilTypes. An exception ends without Return, so the result is
        ' False.
        Try
            '17/3/2000
            'we can't use the same coiltype for cool and heating
            'unless they had the same return temp
            If (INP(ActualPos).QualiFun = 3 Or INP(ActualPos).QualiFun = 5) And Fun = 1 Then
                'only for RC
                'this is the conditions under which we use the same
                'coil for cooling and heating: but not for pipe fitter or Jeans Pand
                If CoilType = CoilTypeTab(CoilTypeIdx, mdIdx, ActualSpeedIdx_of_Calc2) Then
                    'this code (is in heating) and was done before into cooling
                Else
                    Return False
                End If
            ElseIf (INP(ActualPos).QualiFun = 4 Or INP(ActualPos).QualiFun = 6) And Fun = 2 Then
                'only for CR
                'this is the condition under which we use the same
                'coil for cooling and heating: but not for pipe fitter or Jeans Pand
                If CoilType = CoilTypeTab(CoilTypeIdx, mdIdx, ActualSpeedIdx_of_Calc2) Then
                    'this code (is in heating) and was done before into cooling
                Else
                    Return False
                End If
            End If
            If Not ThereIsModelByCoil(CoilType) Then Return False 'NEW: 26/06/2007
            If INP(ActualPos).CoilOption > 0 Then
                Dim n As Integer = INP(ActualPos).CoilOption
                ' An option index beyond ThisSizeCoilTypes sets code 7 and the missing-model
                ' message, and refuses the coil.
                If n < 0 Or n > UBound(ThisSizeCoilTypes) Then
                    FANCOIL_SELECTION_ERROR_CODE = 7
                    FANCOIL_SELECTION_ERROR_MESSAGE = MODEL_BY_COIL_NOT_AVAILABLE
                    Return False
                End If
                If CoilType = ThisSizeCoilTypes(n) Then
                Else
                    Return False
                End If
            End If
            Return True
        Catch ex As Exception
            FANCOIL_SELECTION_ERROR_CODE = 54
            DoMsgBox(ex.ToString(), 30000)
        End Try
    End Function
    Private Function verif_Strict_Coil_Checked() As Boolean
        ' Refuses a coil whose XLS coil class differs from the requested one. MainCoilClass is
        ' used for single-coil units (SK types excepted) and for two-coil cooling;
        ' AdditionalCoilClass for two-coil heating. Class values other than 1 or 2 accept any
        ' class. For two-coil MTL types, CoilType 3 and 5 are refused when AdditionalCoilClass is
        ' 2, and 4 and 6 when it is 1.
        Try
            'add 20-08-2019 - new function: no mix of different power coils in 2/2* coils models 
            Dim Temp As Short = CoilType
            Temp = GiveXLS_COIL_IDX(FanType, Fun, Temp)
            Dim CoilClass As XLS_SINGLE_CoilClass = CoilClassInXLS(FanType2, Temp)
            If NumCoils = 1 Then
                If (IS_SK() Or IS_SKECM() Or IS_SKJECM()) Then
                    'exception for SK singles only models (electric coils based)
                Else
                    If MainCoilClass = 1 Then 'standard coil power
                        If CoilClass = XLS_SINGLE_CoilClass.StandardPower Then
                            'nothing to do
                        Else
                            Return False
                        End If
                    ElseIf MainCoilClass = 2 Then 'high coil power
                        If CoilClass = XLS_SINGLE_CoilClass.HighPower Then
                            'nothing to do
                        Else
                            Return False
                        End If
                    End If
                End If
            ElseIf NumCoils = 2 Then
                If Fun = 2 Then 'COOLING  MAIN COIL AND ADDITIONALCOILS   sections ''
                    If MainCoilClass = 1 Then 'standard coil power
                        If CoilClass = XLS_SINGLE_CoilClass.StandardPower Then
                            'nothing to do
                        Else
                            Return False
                        End If
                    ElseIf MainCoilClass = 2 Then 'high coil power
                        If CoilClass = XLS_SINGLE_CoilClass.HighPower Then
                            'nothing to do
                        Else
                            Return False
                        End If
                    End If
                ElseIf Fun = 1 Then  ''' HEATING  ADDITIONALCOILS sections '''
                    If AdditionalCoilClass = 1 Then 'standard coil power
                        If CoilClass = XLS_SINGLE_CoilClass.AdditionalStandardPower Then
                            'nothing to do
                        Else
                            Return False
                        End If
                    ElseIf AdditionalCoilClass = 2 Then 'high coil power
                        If CoilClass = XLS_SINGLE_CoilClass.AdditionalHighPower Then
                            'nothing to do
                        Else
                            Return False
                        End If
                    End If
                End If

                If IS_MTL() Or IS_MTL_ECM() Then 'verify multiomega
                    'high power coils excluded for additional coil
                    If AdditionalCoilClass = 2 Then 'high coil power
                        If CoilType = 3 Or CoilType = 5 Then Return False
                    ElseIf AdditionalCoilClass = 1 Then 'standard coil power
                        If CoilType = 4 Or CoilType = 6 Then Return False
                    End If
                End If

            End If
            Return True
        Catch ex As Exception
            FANCOIL_SELECTION_ERROR_CODE = 54
            DoMsgBox(ex.ToString(), 30000)
        End Try
    End Function

    Private Sub Calcolo_Prelim()
        ' Resets per-pass state before Calcolo_First_Last_Model: trov 0, power checks off,
        ' AutoWaterFlow off and the margin column off. In cooling, UR1 is derived from TH when
        ' IsAirTh is set, and TH from UR1 otherwise, so the two agree before any candidate is
        ' evaluated.
        trov = 0

        If Fun = 1 Then 'riscaldamento
            Call SetRiscVar()
            SE = 1
        Else
            Call SetRaffVar()
            SE = -1
            '15-09-09
            If IsAirTh Then
                INP(ActualPos).UR1 = RelUmFromWB(TS, INP(ActualPos).TH)
            Else
                INP(ActualPos).TH = ThFromRelUm(TS, INP(ActualPos).UR1)
            End If
            '---
        End If
        ' t1 takes TS once per pass, after the heating or cooling variables have been set.
        t1 = TS
        DontChkPower = -1
        AutoWaterFlow = False
        PrintPercen = 0
    End Sub

    Private Sub Calcolo_First_Last_Model()
        ' Chooses FirstMd..LastMd for the pass. A single-size run uses ResaMaxModel for both ends.
        ' The second pass of a two-function run uses the sizes of the first block. Every other
        ' pass tries GiveFirstMod() to NumModel(FanType2) and, unless ResaMax is -2, turns on the
        ' power checks and the margin column.
        Try
            If OnlyOneSize() Then
                FirstMd = INP(ActualPos).ResaMaxModel
                LastMd = INP(ActualPos).ResaMaxModel
                If INP(ActualPos).QualiFun = 5 And Fun = 1 Then
                    ' Bifunz con un solo modello
                    If NumCoils = 1 Then
                        AutoWaterFlow = True
                    End If
                End If
            Else
                If (INP(ActualPos).QualiFun = 3 Or INP(ActualPos).QualiFun = 5) And Fun = 1 Then
                    ' Row 1 is the first row of the first block, because ExeCalc starts NumOfRows
                    ' at 0. Raising FirstMd to GiveFirstMod() keeps it at or above the series
                    ' minimum.
                    FirstMd = CShort(Values_From_Calc(1).md) 'value of md minus 1
                    Dim FirstMdBySeries As Integer = GiveFirstMod()
                    If FirstMd < FirstMdBySeries Then FirstMd = CShort(FirstMdBySeries) ' limit for CVP, CRT, ...
                    If ymax > ymin Then LastMd = CShort(Values_From_Calc(ymax).md) 'cooling speed num
                    If ymax = ymin Then LastMd = FirstMd
                    ' An empty first block gives LastMd 0, so the size loop runs once if FirstMd
                    ' is 0 and not at all otherwise.
                    If ymax < ymin Then LastMd = 0
                    If INP(ActualPos).QualiFun = 5 Then
                        If NumCoils = 1 Then AutoWaterFlow = True
                    End If
                ElseIf (INP(ActualPos).QualiFun = 4 Or INP(ActualPos).QualiFun = 6) And Fun = 2 Then
                    FirstMd = CShort(Values_From_Calc(1).md) 'value of md minus 1
                    Dim FirstMdBySeries As Integer = GiveFirstMod()
                    If FirstMd < FirstMdBySeries Then FirstMd = CShort(FirstMdBySeries) ' limit for CVP, CRT, ...
                    LastMd = CShort(Values_From_Calc(ymax).md) 'value of md minus 1
                Else
                    FirstMd = GiveFirstMod() 'first md is one coll. is smaller than minimal size
                    LastMd = NumModel(FanType2)
                    If ResaMax <> -2 Then
                        PrintPercen = -1
                        DontChkPower = 0 'use check with Toller and show warning messag se user guidato
                    End If
                End If
            End If
        Catch ex As Exception
            FANCOIL_SELECTION_ERROR_CODE = 54
            DoMsgBox(ex.ToString(), 30000)
        End Try
    End Sub
    Private Sub Calcolo_Define_Toler()
        ' Base factors are 1 + step × 20 and 1 + step × 50, with a step of 0.02, 0.01 or 0.006
        ' depending on the series. They are raised to k from TOLERANCE_INDEX, and again to 0.5
        ' when ResaMax is 0 and all speeds are selected. For example, CRC with index 0 gives
        ' 1.2^0.3 ≈ 1.0562 and 1.5^0.3 ≈ 1.1293, and with all speeds about 1.0277 and 1.0627.
        Try
            DownToler = 20
            UpToler = 50
            If IS_CVP() Or IS_CVP_ECM() Or IS_CRR_ECM() Or IS_CRT() Or IS_CRTECM() Or IS_CRR() Or IS_CFR() Or IS_CFF_ECM() Or IS_MTL() Or IS_MTL_ECM() Then
                TOL = CSng(1.0 + (0.02 * DownToler))
                TO1 = CSng(1.0 + (0.02 * UpToler))
            ElseIf IS_CCN() Or IS_CCN_ECM() Or IS_CRSO() Or IS_CRS_ECM() Or IS_CRSL() Or IS_CRSL_ECM() Or (IS_SK() Or IS_SKECM() Or IS_SKJECM()) Or ATLAS_PROGRAM_VERSION Then
                TOL = CSng(1.0 + (0.02 * DownToler))
                TO1 = CSng(1.0 + (0.02 * UpToler))
            ElseIf IS_CRC() Or IS_CRC_ECM() Then
                TOL = CSng(1.0 + (0.01 * DownToler))
                TO1 = CSng(1.0 + (0.01 * UpToler))
            Else
                TOL = CSng(1.0 + (0.006 * DownToler))
                TO1 = CSng(1.0 + (0.006 * UpToler))
            End If
            ' This local k hides the module field k inside this method. Any TOLERANCE_INDEX not
            ' listed leaves k at 1.
            Dim k As Single = 1.0F
            If TOLERANCE_INDEX = 2 Then
                k = 0.7F
            ElseIf TOLERANCE_INDEX = 1 Then
                k = 0.5F
            ElseIf TOLERANCE_INDEX = 0 Then '+/-2% (default)
                k = 0.3F
            ElseIf TOLERANCE_INDEX = 3 Then '+/-4% 
                k = 1.0F
            ElseIf TOLERANCE_INDEX = 4 Then '+/-6% 
                k = 1.3F
            End If
            TOL = CSng(TOL ^ k)
            TO1 = CSng(TO1 ^ k)

            If ResaMax = 0 And Selected_Speed_Range = InpPosSpeed_ALL Then
                k = 0.5F
                TOL = CSng(TOL ^ k)
                TO1 = CSng(TO1 ^ k)
            End If
        Catch ex As Exception
            FANCOIL_SELECTION_ERROR_CODE = 54
            DoMsgBox(ex.ToString(), 30000)
        End Try
    End Sub

    Private Function PROGRESS_STRING() As String
        ' Builds the "index/total Heating|Cooling" progress text. For example, speeds 1–3, 2 coil
        ' types and sizes 1–4 give FullIntern 3, FullMedial 6 and FullExtern 24, doubled to 48 for
        ' QualiFun 3–6. Speed 2, coil 2, size 3 then gives 2 + 3 + 12 = 17, and 41 in the second
        ' pass.
        If FirstPass Then
            FullIntern = CShort(LastSpeed - FirstSpeed) + 1
            FullMedial = (FullIntern * NumOfCoilTypes)
            FullExtern = FullMedial * ((LastMd - FirstMd) + 1)
            PrgrsBarMax = FullExtern 'At the end
            If INP(ActualPos).QualiFun = 3 Or INP(ActualPos).QualiFun = 4 _
                Or INP(ActualPos).QualiFun = 5 Or INP(ActualPos).QualiFun = 6 Then
                PrgrsBarMax = PrgrsBarMax * 2
            End If
        End If
        ActualIntern = CShort(ActualSpeedIdx_of_Calc2 - FirstSpeed) + 1
        ActualMedial = CoilTypeIdx
        ActualExtern = (mdIdx - FirstMd) + 1
        PrgrsBarIdx = ActualIntern + (FullIntern * (ActualMedial - 1)) + (FullMedial * (ActualExtern - 1))
        If FirstPass = False Then PrgrsBarIdx = PrgrsBarIdx + FullExtern

        a = Format(PrgrsBarIdx, "") & "/" & Format(PrgrsBarMax, "")
        If Fun = 1 Then
            a = a & " Heating"
        Else
            a = a & " Cooling"
        End If
        Return a
    End Function

    'Selected_Speed_Range < 0 is InpPosSpeed_ALL - InpPosSpeed_5Standard
    'Selected_Speed_Range = InpPosSpeed_ALL : ALL For Speeds
    'Selected_Speed_Range = InpPosSpeed_3Standard : 3 For Speeds
    'Selected_Speed_Range = InpPosSpeed_5Standard : 5 For Speeds
    'Selected_Speed_Range = >0 : eg = 10 One Speed only : Speed = 10 
    Private Sub Calcolo_First_Last_Speed()
        ' Sets FirstSpeed..LastSpeed from Selected_Speed_Range. The two modes tested first always
        ' use 1–2. ALL uses 1 to Last_Speed_ALL(). A specific speed value gives just that speed,
        ' and the 3- and 5-speed settings give 1–3 and 1–5. ECM voltage modes give 1–10, or the
        ' single position counted from InpPosSpeed_1_OF_10V, so that code + 3 gives speed 4.
        Try
            If IS_ATLAS() Or IS_EXPORT() Then
                FirstSpeed = 1
                LastSpeed = 2
            ElseIf Selected_Speed_Range = InpPosSpeed_ALL Then
                FirstSpeed = 1
                LastSpeed = Last_Speed_ALL()
            Else
                FirstSpeed = Selected_Speed_Range
                LastSpeed = Selected_Speed_Range
                If Selected_Speed_Range = InpPosSpeed_3Standard Then FirstSpeed = 1 : LastSpeed = 3
                If Selected_Speed_Range = InpPosSpeed_5Standard Then FirstSpeed = 1 : LastSpeed = 5
                If IS_CRS_ECM() Or IS_CRSL_ECM() Or IS_MTL_ECM() Or IS_CRC_ECM() Or IS_CVP_ECM() Or IS_CRR_ECM() Then
                    If Selected_Speed_Range = InpPosSpeed_1_TO_10V Then
                        FirstSpeed = 1
                        LastSpeed = 10
                    ElseIf Selected_Speed_Range >= InpPosSpeed_1_OF_10V And InpPosSpeed_1_OF_10V > 0 Then
                        FirstSpeed = CShort(Selected_Speed_Range - InpPosSpeed_1_OF_10V) + 1
                        LastSpeed = FirstSpeed
                    End If
                End If
                If Selected_Speed_Range = InpPosSpeed_VOLTS_From_Performance Then
                    FirstSpeed = 1
                    LastSpeed = 1
                End If
            End If
        Catch ex As Exception
            FANCOIL_SELECTION_ERROR_CODE = 54
            DoMsgBox(ex.ToString(), 30000)
        End Try
    End Sub
    Private Sub Calcolo()
        ' Runs one pass for the current Fun. The alternate program version loops speed, size,
        ' coil. Otherwise the order is size, coil, optional pressure-drop chart values, speed,
        ' with the speed range recomputed for every size. Each candidate goes through Coil_Checked
        ' and OneModelCalc, and OneModel_OUT adds a row when the result is OK. An exception only
        ' shows its text.
        Try
            Call Calcolo_Prelim()
            Call Calcolo_First_Last_Model()
            Call Calcolo_Define_Toler()
            NumOfCoilTypes = GiveNumOfCoilTypes()
            ' The progress window is loaded only on the first pass, so a two-function run keeps
            ' one window for both passes.
            If FirstPass Then ' Note (1)
                Call Load_PROGRESS_OF_CALC(False)
                Dim PROGRESS As String = "....."
                Call Update_PROGRESS_OF_CALC(PROGRESS)
                Application.DoEvents()
            End If
            If ATLAS_PROGRAM_VERSION Then
                Call Calcolo_First_Last_Speed()
                For ActualSpeedIdx_of_Calc2 = FirstSpeed To LastSpeed
                    For mdIdx = FirstMd To LastMd
                        Call GiveThisSizeModels(mdIdx)
                        For CoilTypeIdx = 1 To NumOfCoilTypes
                            CoilType = CoilTypeIdx
                            ActualSpeed = ActualSpeed_From_ActualSpeedIdx(FanType, ActualSpeedIdx_of_Calc2)
                            If ActualSpeed >= 0 Then
                                If Coil_Checked() Then
                                    If OneModelCalc() = calc_exit.OK Then
                                        Call OneModel_OUT()
                                    End If
                                End If
                            End If
                        Next CoilTypeIdx
                    Next mdIdx
                Next ActualSpeedIdx_of_Calc2
            Else
                '20-11-2017 - Last Speed can increase by OnlySpeed of md if LastMd is decreasing from md>0
                For mdIdx = FirstMd To LastMd 'Loop on model sizes
                    Call Calcolo_First_Last_Speed()
                    Call GiveThisSizeModels(mdIdx)
                    For CoilTypeIdx = 1 To NumOfCoilTypes 'Loop on coil typesy
                        CoilType = CoilTypeIdx
                        ' ECM series compute their airflows per coil before any speed is
                        ' evaluated; the later airflow, noise and availability lookups for these
                        ' series read them.
                        If IS_CRS_ECM() Then AirFlows_SLIM_ECM()
                        If IS_CRSL_ECM() Then AirFlows_CRSL_ECM()
                        If IS_MTL_ECM() Then AirFlows_MTL_ECM()
                        ' The voltage-from-performance mode skips the speed loop entirely and lets
                        ' CalcoloByVolts search the voltage for each coil.
                        If Selected_Speed_Range = InpPosSpeed_VOLTS_From_Performance Then
                            If Coil_Checked() Then Call CalcoloByVolts()
                        Else
                            Dim minDP As Integer = 0
                            Dim maxDP As Integer = 0, DP_RANGE(0 To 6) As Single
                            DP_RANGE(0) = 1
                            DP_RANGE(1) = 2
                            DP_RANGE(2) = 4
                            DP_RANGE(3) = 8
                            DP_RANGE(4) = 16
                            DP_RANGE(5) = 32
                            DP_RANGE(6) = 64 'max("dp range" in DpW)
                            ' With DPW_CHART the speed loop repeats for seven IDPW values, each
                            ' table entry divided by 9.81, so 8 gives about 0.8155. Without
                            ' DPW_CHART the loop runs once and IDPW is left unchanged.
                            If DPW_CHART Then maxDP = DP_RANGE.GetUpperBound(0)
                            For IdxDP As Short = minDP To maxDP
                                If DPW_CHART Then
                                    'conversion for calculation only in kgf/cm2
                                    IDPW = CSng(DP_RANGE(IdxDP) / 9.81)
                                End If

                                For ActualSpeedIdx_of_Calc2 = FirstSpeed To LastSpeed
                                    'finora non è stata incorporata la coil selection:
                                    'inserire anche il ciclo sugli idx della coil e richiamare
                                    'Coil_Checked per tener conto delle nuove impostazioni
                                    ' che limitano un solo coil
                                    If Coil_Checked() Then
                                        ' ECM voltage modes turn the loop index into a voltage:
                                        ' index 1 gives ActualVolt 10 and index 10 gives 1.
                                        ' ActualSpeed is the index itself, and the usual
                                        ' availability check is skipped.
                                        If IS_CRC_ECM() Or IS_CVP_ECM() Or IS_CRR_ECM() Then
                                            If Selected_Speed_Range = InpPosSpeed_1_TO_10V Then
                                                ActualVolt = 11 - ActualSpeedIdx_of_Calc2
                                                ActualSpeed = ActualSpeedIdx_of_Calc2
                                                Call CalcoloByVolts_Simple()
                                                Continue For
                                            ElseIf Selected_Speed_Range >= InpPosSpeed_1_OF_10V And InpPosSpeed_1_OF_10V > 0 Then
                                                ActualVolt = 11 - ActualSpeedIdx_of_Calc2
                                                ActualSpeed = ActualSpeedIdx_of_Calc2
                                                Call CalcoloByVolts_Simple()
                                                Continue For
                                            End If
                                        End If
                                        'pre-selection  Selected_Speed_Range<0 means one speed
                                        ActualSpeed = ActualSpeed_From_ActualSpeedIdx(FanType, ActualSpeedIdx_of_Calc2)
                                        ' A negative ActualSpeed means this index has no real
                                        ' speed for the fan type, and the candidate is skipped.
                                        If ActualSpeed >= 0 Then
                                            If Checked_For_ExtPress() Then
                                                'add 26-11-2017
                                                If FANCOIL_SELECTION_ERROR_CODE = 15 Then Exit Sub
                                                '---
                                                If OneModelCalc() = calc_exit.OK Then
                                                    Call OneModel_OUT()
                                                End If
                                            Else
                                                ' An unavailable pressure or speed is recorded as
                                                ' code 5, but the loop goes on with the next speed.
                                                FANCOIL_SELECTION_ERROR_CODE = 5
                                            End If
                                        End If
                                    End If
                                Next ActualSpeedIdx_of_Calc2
                            Next IdxDP
                        End If
                    Next CoilTypeIdx
                Next mdIdx
            End If
        Catch ex As Exception
            DoMsgBox(ex.ToString(), 30000)
        End Try
    End Sub
    Private Sub CalcoloByVolts()
        ' Searches the MinVoltage..MaxVoltage range of the current size and coil for the voltage
        ' at which PRef first rises above PR / 1.003, then writes that row. The search runs only
        ' if the minimum voltage does not exceed PR × 1.01 and the maximum is not below PR / 1.01.
        Dim OverTolerationLimit As Single = 1.01F
        Dim Volt_Max_1V As Single
        Dim Volt_Min_2V As Single
        Dim Volt_Step_Amp_for_Hemisection As Single
        Dim CalcResult As calc_exit
        Dim I, J As Integer

        'OneModel: calcolo ad un livello di Esecuz,  FanType, md e CoilType
        Dim Hemisections As Integer = 3
        Dim Steps As Integer = 5
        ActualSpeedIdx_of_Calc2 = 1
        SetVoltToAirflowParms()

        Dim IsVoltRegulated As Boolean = False
        'modificato da riscaldo a raffresc. per le bifunzione
        If (INP(ActualPos).QualiFun = 3 Or INP(ActualPos).QualiFun = 5) And Fun = 1 Then
            IsVoltRegulated = True
        ElseIf (INP(ActualPos).QualiFun = 4 Or INP(ActualPos).QualiFun = 6) And Fun = 2 Then
            IsVoltRegulated = True
        End If

        ' In the second pass of a two-function run there is no search. The voltage of the first
        ' matching first-block row is reused, or the previous ActualVolt if none matches, and the
        ' row is written whatever OneModelCalc returns.
        If IsVoltRegulated Then
            'get airflow at speed selected by user 
            Dim y As Integer
            For y = ymin To ymax
                If (CoilTypeTab1(y) = CoilType) And (mdIdx = Values_From_Calc(y).md) Then
                    ActualVolt = Values_From_Calc(y).VOLT
                    Exit For
                End If
            Next
            CalcResult = OneModelCalc()
            Call OneModel_OUT()
            Exit Sub
        End If

        'MELREMEX Requirements: 1) Speed at MINIMUM DP  2) Speed at MINIMUM DP or 8Volt...
        Volt_Max_1V = MaxVoltage
        Volt_Min_2V = MinVoltage
        Dim MinSpeedAvailable_ALL As Integer = 1
        ' With external pressure, a rise in min_avail_speed raises the minimum voltage through the
        ' CRC_ECM speed table and retries. The loop ends when min_avail_speed stops growing, and
        ' the whole search ends when it passes the top speed.
        Do
            ActualVolt = Volt_Min_2V
            CalcResult = OneModelCalc()
            If INP(ActualPos).ExtPressIdx > 0 AndAlso (min_avail_speed > MinSpeedAvailable_ALL) Then
                MinSpeedAvailable_ALL = min_avail_speed
                Dim MaxSpeedAvailable_ALL As Integer = Speed_Functions.NumOfSpeeds_for_Speed_Range_ALL(INP(ActualPos).FanType, -11)
                If MinSpeedAvailable_ALL <= MaxSpeedAvailable_ALL Then
                    'only CRC_ECM at the moment
                    If IS_CRC_ECM() Then Volt_Min_2V = CRC_ECM_8SPEEDS_VOLTS(MaxSpeedAvailable_ALL - MinSpeedAvailable_ALL + 1)
                Else
                    Exit Sub
                End If
            Else
                Exit Do
            End If
        Loop

        ' The search only starts when the candidate at minimum voltage did not end with a hard
        ' error and its PRef is not above PR × 1.01.
        If CalcResult <> calc_exit.CoilCalc AndAlso
            CalcResult <> calc_exit.ControlloDati AndAlso
            CalcResult <> calc_exit.PRef_zero AndAlso
            CalcResult <> calc_exit.Too_Many_Grid_Rows AndAlso
            CalcResult <> calc_exit.UnavailableCoilModel AndAlso
            Not PRef > (PR * OverTolerationLimit) Then
            'Condition for module regulation 1: At least the first step is OK
            'The first step is made by model under calculation
            ActualVolt = Volt_Max_1V
            CalcResult = OneModelCalc()
            'Condition for module regulation 2: At least the first step is OK
            'The first step is made by model under calculation
            If CalcResult <> calc_exit.CoilCalc AndAlso
                CalcResult <> calc_exit.ControlloDati AndAlso
                CalcResult <> calc_exit.PRef_zero AndAlso
                CalcResult <> calc_exit.Too_Many_Grid_Rows AndAlso
                CalcResult <> calc_exit.UnavailableCoilModel AndAlso
                Not PRef < (PR / OverTolerationLimit) Then
                'Calculation part starts
                Volt_Step_Amp_for_Hemisection = Volt_Max_1V - Volt_Min_2V
                ' Three rounds of up to five steps, each round dividing the step by 5. From 2 to
                ' 10 V the steps are 1.6, 0.32 and 0.064. Each round stops at the first PRef above
                ' PR / 1.003 and steps back one, so the next round refines from below. Example:
                ' 3.6, 5.2, 6.8 exceeds, back to 5.2; 5.52, 5.84, 6.16 exceeds, back to 5.84.
                ActualVolt = Volt_Min_2V
                For I = 1 To Hemisections
                    Volt_Step_Amp_for_Hemisection = Volt_Step_Amp_for_Hemisection / Steps
                    For J = 1 To Steps
                        ActualVolt = ActualVolt + Volt_Step_Amp_for_Hemisection
                        ' PRef is cleared before each call so that an early exit inside
                        ' OneModelCalc cannot leave an old value for the comparison.
                        PRef = 0
                        'PRef_zero: not valid: 0 
                        CalcResult = OneModelCalc()
                        If CalcResult = calc_exit.ControlloDati OrElse CalcResult = calc_exit.CoilCalc OrElse CalcResult = calc_exit.PRef_zero OrElse CalcResult = calc_exit.Too_Many_Grid_Rows OrElse CalcResult = calc_exit.UnavailableCoilModel Then
                            Exit Sub
                        End If
                        If PRef > PR / 1.003 Then Exit For
                    Next J
                    ActualVolt = ActualVolt - Volt_Step_Amp_for_Hemisection
                Next I
                'regulation
                ActualVolt = ActualVolt + Volt_Step_Amp_for_Hemisection
                ' Adding the step back returns to the last voltage that was evaluated. The row is
                ' written from the state that call left, unless it failed the noise limit.
                If CalcResult = calc_exit.Over_dBA Then
                    'skip
                Else
                    Call OneModel_OUT()
                End If
            End If
        End If
    End Sub
    Private Sub CalcoloByVolts_Simple()
        ' Each ECM speed position is one voltage, evaluated once. Only candidates that pass every
        ' OneModelCalc test become rows.
        SetVoltToAirflowParms()
        If OneModelCalc() = calc_exit.OK Then
            Call OneModel_OUT()
        End If
    End Sub
    Private Sub DPW_RERATED()
        ' Multiplies dpw by a fixed ratio for specific combinations of series, size, number of
        ' coils, coil class and Fun, then rewrites the pressure column with kPaFormatter. All
        ' other combinations leave dpw and the column unchanged. OUT_CERTIF_DATA, which runs after
        ' this, may still replace both.
        Dim j As Short
        Dim dpw_ratio As Single = 0.0F
        j = GiveXLS_COIL_IDX(FanType, Fun, CoilType)
        Dim CoilClass As XLS_SINGLE_CoilClass
        CoilClass = CoilClassInXLS(FanType2, j)
        If IS_CRC() And mdIdx = 8 And NumCoils = 1 And CoilClass = XLS_SINGLE_CoilClass.HighPower Then
            If Fun = 2 Then dpw_ratio = 1.774F
            If Fun = 1 Then dpw_ratio = 2.112F
        End If
        If IS_SK() And mdIdx = 2 And NumCoils = 1 And CoilClass = XLS_SINGLE_CoilClass.StandardPower Then
            If Fun = 2 Then dpw_ratio = 1.713F
        End If
        If IS_SK() And mdIdx = 3 And NumCoils = 2 AndAlso Fun = 1 And CoilClass = XLS_SINGLE_CoilClass.AdditionalStandardPower Then
            '12/6/2006
            'data provided due the diverted flow
            dpw_ratio = 2.547F
        End If
        If IS_SK() And (mdIdx = 5 Or mdIdx = 6) And NumCoils = 2 AndAlso Fun = 1 And CoilClass = XLS_SINGLE_CoilClass.AdditionalStandardPower Then
            '12/6/2006
            'data provided due the diverted flow
            dpw_ratio = 1.32F
        End If
        If IS_CRSO() And mdIdx = 2 And NumCoils = 1 And CoilClass = XLS_SINGLE_CoilClass.StandardPower Then
            If Fun = 2 Then dpw_ratio = 1.27F
            If Fun = 1 Then dpw_ratio = 1.53F
        End If
        'Aggiunta del check su Coil_Class
        If IS_CCN() And mdIdx = 1 And NumCoils = 2 AndAlso CoilClass = XLS_SINGLE_CoilClass.StandardPower And Fun = 2 Then dpw_ratio = 1.532F
        If IS_CCN() And mdIdx = 2 And NumCoils = 1 AndAlso CoilClass = XLS_SINGLE_CoilClass.StandardPower And Fun = 2 Then dpw_ratio = 1.358F
        If dpw_ratio <> 0 Then
            dpw = CSng(dpw * dpw_ratio)
            Txts(CCols.AcquakPa, NumOfRows) = Format(dpw * F10, kPaFormatter)
        End If
    End Sub
    Private Enum calc_exit
        ''' <summary>
        ''' Outcomes of OneModelCalc. Only OK leads to a row in Calcolo and CalcoloByVolts_Simple.
        ''' CalcoloByVolts stops its search on ControlloDati, CoilCalc, PRef_zero,
        ''' Too_Many_Grid_Rows and UnavailableCoilModel.
        ''' </summary>
        OK
        ControlloDati
        CoilCalc
        PRef_zero
        Under_Toler
        Over_Toler
        Too_Many_Grid_Rows
        Over_dBA
        UnavailableCoilModel
    End Enum
    ''' <summary>
    ''' Verification at the medium fan speed with the external pressure of the other speeds adapted
    ''' to their air flow (ResaMax = -3, MainProg phase 64): the air flow of the medium-speed row,
    ''' the middle of the three standard speeds, is the selection point, and the calculation is
    ''' repeated with the entered pressure scaled to each speed's air flow (Speed_Functions).
    ''' </summary>
    Public Sub calc_with_corrected_ext_press()
        ' Nothing to do when the previous run produced no rows.
        If ymax < ymin Then Exit Sub
        ' Takes the middle row of the first block by integer division, so ymin 3 and ymax 8 give
        ' row 5.
        AirFlowAtSelectionPoint = Values_From_Calc((ymin + ymax) \ 2).AirFlowReal
        ' The flag is on only for the duration of this ExeCalc call, so OUT_AIR_DAT shows the
        ' adapted pressure in this run and the input index in any other run.
        Adapt_Ext_Press_With_Air_Flow = True
        ExeCalc()
        Adapt_Ext_Press_With_Air_Flow = False
    End Sub
End Module
