' Psychrometric helpers cover saturation vapour pressure, relative humidity from wet bulb or from
' enthalpy, and wet bulb from relative humidity. They sit beside the coil rating entry point
' COIL_PERFORMANCE_CALC. That entry picks the coil table index and airflow curve for the active
' model family, computes AirFlow, and loads geometry and safety factor from the coil record into
' shared globals. It then runs the coil either once or repeatedly until a target water pressure
' drop is met. Each run sets calculation flags, then either calls COIL_CALC followed by
' model-specific reratings of P and PSE, or calls ARI_CERT instead. All of it works on
' inp(ActualPos) and on module-level state such as P, PSE, QW, TU and dpw.
Option Explicit On 
Module CALC_0
    ''' <summary>
    ''' Relative humidity in percent from dry bulb TS and wet bulb TBU. Vapour pressures from
    ''' VaporPress are used as a fraction of total pressure, hence the 1 - p1 terms.
    ''' </summary>
    Function RelUmFromWB(ByRef TS As Single, ByRef TBU As Single) As Single
        'ch calcola Umidità relativa  a TBS e TBU (°C)
        Dim p1 As Single, w As Single, w1 As Single
        p1 = VaporPress(TBU)
        ' Humidity ratio from the wet-bulb energy balance. The saturated humidity ratio at TBU is
        ' corrected by the sensible term 0.24 * (TS - TBU), so w equals the saturated value when
        ' TS = TBU.
        w = (CSng(0.62198 * p1 / (1 - p1)) * (607.22 + 0.444 * TBU - TBU) - 0.24 * (TS - TBU)) / (607.22 + 0.444 * TS - TBU)
        ' Converts the humidity ratio back to a vapour pressure fraction. When TS = TBU, w1 equals
        ' p1 exactly, which makes the result 100.
        w1 = w / (0.62198 + w)
        p1 = VaporPress(TS)
        RelUmFromWB = 100 * w1 / p1
    End Function
    ''' <summary>
    ''' Relative humidity in percent from temperature E and enthalpy J. The sensible part 0.24 * E
    ''' is removed from J and the remainder is set against the saturation pressure at E.
    ''' </summary>
    Function RelUmid(ByRef E As Single, ByRef J As Single) As Single
        Dim Pvs As Single
        Pvs = VaporPress(E)
        RelUmid = 100 * (J - 0.24 * E) / (Pvs * (0.021 * E + 371 + J))
    End Function
    Function SatationT(ByRef HP As Single) As Single
        ' Fifth-degree polynomial in HP, evaluated directly with powers. For example, HP = 0 gives
        ' -6.01452.
        SatationT = 0.000000280631 * HP ^ 5 - 0.0000418189 * HP ^ 4 + 0.00268015 * HP ^ 3 - 0.10152 * HP ^ 2 + 2.88672 * HP - 6.01452
    End Function
    ''' <summary>
    ''' Wet bulb found by decimal stepping from 0. Four passes use steps of Tsec/10, /100, /1000 and
    ''' /10000, with up to ten steps each. Whenever RelUmFromWB exceeds urel, the last step is
    ''' undone and the next, finer pass starts. Example with Tsec = 20: if 16 overshoots, pass two
    ''' restarts from 14 in steps of 0.2. The result resolves to Tsec/10000 and cannot exceed about
    ''' 1.111 * Tsec. It relies on humidity rising with tbu.
    ''' </summary>
    Function ThFromRelUm(ByRef Tsec As Single, ByRef urel As Single) As Single
        'open Tbu
        Dim tbu As Single, dtwFactor As Single, i As Short, j As Short, dtw2 As Single
        tbu = 0
        dtwFactor = 1
        For i = 1 To 4
            dtwFactor = dtwFactor / 10
            dtw2 = Tsec * dtwFactor
            For j = 1 To 10
                tbu = tbu + dtw2
                If RelUmFromWB(Tsec, tbu) > urel Then
                    ' Setting j to 99 makes Next j end the inner loop at once. The step is undone
                    ' only on a strict overshoot, so an exact match keeps climbing.
                    j = 99
                    tbu = tbu - dtw2
                End If
            Next j
        Next i
        ThFromRelUm = tbu
    End Function
    Function VaporPress(ByRef E As Single) As Single
        'calcola pressione vapore saturo a E (°C)
        Dim a As Single, c As Single, x As Single
        ' Celsius to kelvin. x shrinks toward 0 as the temperature nears 647.27 K, so the exponent
        ' a rises toward 0 and the result grows with E.
        c = E + 273.15
        x = 647.27 - c
        a = -x / c * (3.2437814 + 0.00586826 * x + 0.0000000117024 * x ^ 3) / (1 + 0.00218785 * x)
        VaporPress = 10 ^ a * 218.167
    End Function
    ''' <summary>
    ''' Curve column used to read airflow tables. COIL_PERFORMANCE_CALC sets it per model family,
    ''' and it may differ from the coil table index CoilIdxEcoH2o.
    ''' </summary>
    Public Coil_Idx_For_Airflow As Short
    Private DTW As Single
    Private Sub COIL_PERFORMANCE_CALC_WithFixedRows()
        ' Runs the coil with the glycol concentration of the active input.
        COIL_PERFORMANCE_CALC_By_GlycolConcIdx(inp(ActualPos).GlycolConcIdx)
    End Sub

    Private Sub COIL_PERFORMANCE_CALC_By_GlycolConcIdx(ByVal GlycolConcIdx As Short)
        'LOOP FOR CROSS CALCULATION
        With inp(ActualPos)
            ' Flags are assigned in sequence, so the last matching test wins. CalcH2OApplicazione
            ' starts at 0, but CalcH2O_Batt_ec is not reset and keeps its previous value when no
            ' family test matches.
            CalcH2OApplicazione = 0
            If IS_CRR() Or IS_CRC() Or IS_CRC_ECM() _
                Or IS_CRT() Or IS_CRTECM() _
                Or IS_CCN() Or IS_CCN_ECM() _
                Or IS_CRSO() Or IS_CRS_ECM() _
                Or IS_CRSL() Or IS_CRSL_ECM() Then CalcH2OApplicazione = 1
            If IS_CFF_ECM() Then
                CalcH2OApplicazione = 0 'VALE SOLO PER CFF STANDARD
            End If
            ' Command-line switches come after the family tests so that they override them. InStr
            ' returns a position, and any non-zero position counts as true.
            If InStr(Command(), "<APPL=0>") Then CalcH2OApplicazione = 0
            If IS_ATLAS() Or IS_ATLAS_ECM() Then
                CalcH2O_Batt_ec = 2
            End If
            If IS_EXPORT() Or IS_EXPORT_ECM() Then
                CalcH2O_Batt_ec = 0
            End If
            If IS_CRR() Or IS_CRC() Or IS_CRC_ECM() _
             Or IS_CRT() Or IS_CRTECM() _
             Or IS_CCN() Or IS_CCN_ECM() _
             Or IS_CRSO() Or IS_CRS_ECM() _
             Or IS_CRSL() Or IS_CRSL_ECM() Then
                CalcH2O_Batt_ec = 2
            End If
            If IS_CFF_ECM() Then
                CalcH2O_Batt_ec = 0
            End If
            If IS_SK() Or IS_SKECM() Or IS_SKJECM() Or IS_CVP() Or IS_CVP_ECM() Or IS_CRR_ECM() Then
                CalcH2O_Batt_ec = 0
            End If
            If IS_MTL_ECM() Or IS_MTL() Then
                CalcH2O_Batt_ec = 0
            End If
            ' With "<ARICERT>" the certification run replaces COIL_CALC, and the two reratings
            ' below are skipped.
            If InStr(Command(), "<CROSS=0>") Then CalcH2O_Batt_ec = 0    'calcolo suunico ottimo per ogni modello
            If InStr(Command(), "<ARICERT>") Then
                ARI_CERT()
            Else
                ' Lets pending window messages be processed before the possibly long coil
                ' calculation.
                Application.DoEvents()
                COILS_New_Coil_Main.COIL_CALC(GlycolConcIdx)
                Sensible_Cooling_RERATED()
                Total_Cooling_RERATED()
            End If
        End With
    End Sub

    ''' <summary>
    ''' For SKECM size 1 with two coils, PSE is cut to 89.6% when it lies more than 1 below P. For
    ''' example, P = 1500 and PSE = 1000 gives PSE = 896. CC is computed but does not affect the
    ''' result.
    ''' </summary>
    Private Sub Sensible_Cooling_RERATED()
        Dim CC As Short = 0
        Dim Scont As Single = 0.0!

        CC = GiveXLS_COIL_IDX(inp(ActualPos).FanType, Fun, CoilType)
        If IS_SKECM() And mdIdx = 1 And inp(ActualPos).NumOfCoils = 2 Then
            If (P - PSE) > 1 Then
                Scont = 0.896
                PSE = PSE * Scont
            End If
        End If
    End Sub
    ''' <summary>
    ''' Rescales P at one exact rating point for two specific configurations. PSE is left untouched.
    ''' Being called after Sensible_Cooling_RERATED, it does not affect that method's P - PSE test.
    ''' </summary>
    Private Sub Total_Cooling_RERATED()
        Dim CC As Short = 0
        Dim CoilClass As XLS_SINGLE_CoilClass

        CC = GiveXLS_COIL_IDX(inp(ActualPos).FanType, Fun, CoilType)
        CoilClass = CoilClassInXLS(inp(ActualPos).FanType, CC)
        If IS_CRC() And mdIdx = 6 And inp(ActualPos).NumOfCoils = 1 And CoilClass = XLS_SINGLE_CoilClass.HighPower Then
            'if BC80 group
            If Fun = FUN_COOLING And TE = 10 And TU = 15 _
                And inp(ActualPos).AirDat = 2 And inp(ActualPos).Raff.TS = 27 And inp(ActualPos).TH = 19 _
                And inp(ActualPos).ExtPressIdx = 0 _
                And ActualSpeed = AirFlowSpeeds_IDX.hi_spd Then
                ' For example, P = 2770 becomes 2520.
                P = P * 2.52 / 2.77
            End If
        End If
        If IS_CRR_ECM() And mdIdx = 4 And inp(ActualPos).NumOfCoils = 1 Then
            'if 3S3 hot water coil
            If Fun = FUN_COOLING And TE = 10 And TU = 15 _
                And inp(ActualPos).AirDat = 2 And inp(ActualPos).Raff.TS = 27 And inp(ActualPos).TH = 19 _
                And inp(ActualPos).ExtPressIdx = 0 _
                And ActualSpeed = AirFlowSpeeds_IDX.lo_spd Then
                ' For example, P = 2098 becomes 1880.
                P = P * 1.88 / 2.098
            End If
        End If
    End Sub
    Private Sub COIL_PERFORMANCE_CALC_By_WaterDrop()
        Dim i As Short = 0
        ' The first water flow guess is 200 per circuit. With no circuits, capacity is zeroed and
        ' no calculation runs.
        QW = NC * 200
        If NC = 0 Then
            P = 0
            Exit Sub
        End If
        P = PR
        ' The starting capacity is PR, or 5 times the water flow when ResaMax is set. It feeds
        ' only the first outlet water temperature estimate below.
        If inp(ActualPos).ResaMax Then P = QW * 5 'W  ATLAS 23/02/2904
        ' Initial TU comes from the water-side energy balance, P / (QW * GCP), with its sign set
        ' by SE.
        TU = TE - P / (QW * GCP) * SE
        Do
            i = i + 1
            COIL_PERFORMANCE_CALC_WithFixedRows()
            ' The loop stops when dpw is within 1% of IDPW, or after the fifth run.
            If Math.Abs(dpw - IDPW) / IDPW < 0.01 Or i > 4 Then Exit Do
            ' Water flow is scaled by the drop ratio to the 5/9 power. For example, if dpw is
            ' twice IDPW, QW is multiplied by about 0.68.
            QW = QW * (IDPW / dpw) ^ (5 / 9)
        Loop Until Math.Abs(dpw - IDPW) / IDPW < 0.01 Or i > 4
    End Sub
    ''' <summary>
    ''' Main rating entry, acting on inp(ActualPos) and the current Fun, mdIdx, CoilType and
    ''' ActualSpeed. The ATLAS branch is tested first and takes precedence over every family test.
    ''' </summary>
    Public Sub COIL_PERFORMANCE_CALC()
        Dim batt As CoilData
        Dim R1 As Short
        Dim ES As Short
        Dim FANTYP_IDX As Short
        FANTYP_IDX = inp(ActualPos).FanType

        If ATLAS_PROGRAM_VERSION Then
            CoilIdxEcoH2o = CoilType
            Coil_Idx_For_Airflow = CoilIdxEcoH2o
        ElseIf IS_CVP() Or IS_CVP_ECM() Or IS_CRR_ECM() Or IS_CRR() Or IS_CFR() Or IS_CFF_ECM() _
                Or IS_CRC() Or IS_CRC_ECM() Or IS_CCN() Or IS_CCN_ECM() Or IS_CRSO() Or IS_CRS_ECM() Or IS_CRSL() Or IS_CRSL_ECM() _
                Or IS_MTL_ECM() Then
            CoilIdxEcoH2o = GiveXLS_COIL_IDX(FANTYP_IDX, Fun, CoilType)
            Coil_Idx_For_Airflow = CoilIdxEcoH2o
            If IS_CRC_ECM() Then
                ' For CRC_ECM heating with coil type 5, the airflow curve of index 4 is used
                ' instead of the coil's own.
                If CoilType = 5 And Fun = FUN_HEATING Then
                    'OLD BC50 GROUP AIRFLOW CURVE
                    Coil_Idx_For_Airflow = 4
                End If
            End If
        ElseIf IS_MTL() Then
            CoilIdxEcoH2o = GiveXLS_COIL_IDX(FANTYP_IDX, Fun, CoilType)
        ElseIf IS_CRT() Or IS_CRTECM() Then
            CoilIdxEcoH2o = GiveXLS_COIL_IDX(FANTYP_IDX, Fun, CoilType)
            ' For CRT, the airflow curve depends on the number of coils (one or two cells), not on
            ' the coil type.
            If inp(ActualPos).NumOfCoils = 1 Then
                Coil_Idx_For_Airflow = 1 ' 1 CELLS
            Else
                Coil_Idx_For_Airflow = 2 ' 2 CELLS
            End If
        ElseIf IS_SK() Or IS_SKECM() Or IS_SKJECM() Then
            CoilIdxEcoH2o = GiveXLS_COIL_IDX(FANTYP_IDX, Fun, CoilType)
            Coil_Idx_For_Airflow = CoilIdxEcoH2o
        End If

        ' The coil record is looked up by fan type, size and the index chosen above. If no branch
        ' matched, the index from an earlier call is used.
        batt = batter(FANTYP_IDX, mdIdx, CoilIdxEcoH2o)


        If IS_CVP() Or IS_CVP_ECM() Or IS_CRR_ECM() Or IS_CRR() Or IS_CFR() Or IS_CFF_ECM() Or IS_CRS_ECM() _
                    Or IS_SK() Or IS_SKECM() Or IS_SKJECM() _
                    Or IS_CRC() Or IS_CRC_ECM() Or IS_CCN() Or IS_CCN_ECM() Or IS_CRSO() Or IS_CRSL() Or IS_CRSL_ECM() Then
            NR = batt.Rows
            CalcH2OOttim = batt.Geometria
        ElseIf IS_MTL_ECM() Or IS_MTL() Or IS_CRT() Or IS_CRTECM() Then
            NR = batt.Rows
            CalcH2OOttim = batt.Geometria
        ElseIf ATLAS_PROGRAM_VERSION Then
            NR = batt.Rows
            CalcH2OOttim = batt.Geometria
        End If
        'CONTROLLO VENTILATORE
        R1 = ActualSpeed
        ES = inp(ActualPos).ExtPressIdx
        If IS_CRSO() Then
            AirFlowCRSO(R1, Coil_Idx_For_Airflow)
        ElseIf IS_CRSL() Then
            AirFlowCRSL(R1, Coil_Idx_For_Airflow)
        ElseIf IS_CRS_ECM() Then
            ' When speed is given as m3/h, the user's airflow is taken directly instead of a
            ' curve.
            If Selected_Speed_Range = InpPosSpeed_m3h Then
                AirFlow = inp(ActualPos).m3h
            Else
                AirFlow = CRS_ECM_AirFlow(ActualSpeed)
            End If
        ElseIf IS_CRSL_ECM() Then
            If Selected_Speed_Range = InpPosSpeed_m3h Then
                AirFlow = inp(ActualPos).m3h
            Else
                AirFlow = CRSL_ECM_AirFlow(ActualSpeed)
            End If
        ElseIf IS_MTL_ECM() Then
            If Selected_Speed_Range = InpPosSpeed_m3h Then
                AirFlow = inp(ActualPos).m3h
            Else
                AirFlow = MTL_ECM_AirFlow(ActualSpeed)
            End If
        ElseIf ATLAS_PROGRAM_VERSION Then
            AirFlow = FC(FANTYP_IDX).SZ(mdIdx).SP(R1).AirFlowReal(Coil_Idx_For_Airflow)
        ElseIf IS_CCN() Or IS_CCN_ECM() Or IS_CRR() _
            Or IS_CVP() Or IS_CVP_ECM() Then
            If Selected_Speed_Range = InpPosSpeed_VOLTS_From_Performance Then
                AirFlow_From_Volt(FANTYP_IDX, mdIdx, Coil_Idx_For_Airflow, False)
            ElseIf IS_CVP_ECM() And Selected_Speed_Range = InpPosSpeed_1_TO_10V Then
                AirFlow_From_Volt(FANTYP_IDX, mdIdx, Coil_Idx_For_Airflow, False)
            ElseIf IS_CVP_ECM() And _
                Selected_Speed_Range >= InpPosSpeed_1_OF_10V And _
                InpPosSpeed_1_OF_10V > 0 Then
                AirFlow_From_Volt(FANTYP_IDX, mdIdx, Coil_Idx_For_Airflow, False)
            Else
                AirFlow = FC(FANTYP_IDX).SZ(mdIdx).SP(R1).AirFlowReal(Coil_Idx_For_Airflow)
            End If
            ' For this user with a G3 filter, airflow is reduced by 7%, so 1000 becomes 930.
            If IsUser("MELREMEX") AndAlso Is_Melremex_G3_Filter() Then AirFlow = AirFlow * 0.93
        ElseIf IS_SK() Or IS_SKECM() Or IS_SKJECM() Then
            If Selected_Speed_Range = InpPosSpeed_VOLTS_From_Performance Then
                AirFlow_From_Volt(FANTYP_IDX, mdIdx, Coil_Idx_For_Airflow, False)
            Else
                AirFlow = FC(FANTYP_IDX).SZ(mdIdx).SP(R1).AirFlowReal(Coil_Idx_For_Airflow)
            End If
        ElseIf IS_CRT() Then
            AirFlow = FC(FANTYP_IDX).SZ(mdIdx).SP(R1).AirFlowReal(Coil_Idx_For_Airflow)
            ' For a non-zero external pressure index, the curve airflow is scaled by a pressure
            ' factor for that speed.
            If ES > 0 Then AirFlow = AirFlow * FattPressEst_CRT_OnMaxM3h(ES, R1)
        ElseIf IS_CRTECM() Or IS_CFR() Or IS_CFF_ECM() Or IS_CRR_ECM() Then
            If IS_CRR_ECM() And Selected_Speed_Range = InpPosSpeed_1_TO_10V Then
                'in case of hot water coil 3S3, but it doesn't exist volt -> airflow curves
                AirFlow_From_Volt(FANTYP_IDX, mdIdx, Coil_Idx_For_Airflow, Fun = FUN_HEATING)
            ElseIf Fun = FUN_COOLING Then
                AirFlow = FC(FANTYP_IDX).SZ(mdIdx).SP(R1).AirFlowReal(Coil_Idx_For_Airflow)
            Else    'Heating
                AirFlow = FC(FANTYP_IDX).SZ(mdIdx).SP(R1).AirFlowRealHeating(Coil_Idx_For_Airflow)
            End If
            If ES > 0 Then AirFlow = AirFlow * FattPressEst_CRT_OnMaxM3h(ES, R1)
        ElseIf IS_CRC() Then
            If IsUser("MELREMEX") Then
                AirFlowCRC_MELREMEX_with_G3_ExtPress(R1, Coil_Idx_For_Airflow)
            Else
                AirFlow = FC(FANTYP_IDX).SZ(mdIdx).SP(R1).AirFlowReal(Coil_Idx_For_Airflow)
                If ES > 0 Then AirFlow = AirFlow * FattPressEst_CRC_OnMaxM3h(ES, R1, mdIdx)
            End If
        ElseIf IS_CRC_ECM() Then
            If IsUser("MELREMEX") Then
                If Selected_Speed_Range = InpPosSpeed_VOLTS_From_Performance Then
                    AirFlow_From_Volt(FANTYP_IDX, mdIdx, Coil_Idx_For_Airflow, False)
                ElseIf Selected_Speed_Range = InpPosSpeed_1_TO_10V Then
                    AirFlow_From_Volt(FANTYP_IDX, mdIdx, Coil_Idx_For_Airflow, False)
                ElseIf Selected_Speed_Range >= InpPosSpeed_1_OF_10V And _
                    InpPosSpeed_1_OF_10V > 0 Then
                    AirFlow_From_Volt(FANTYP_IDX, mdIdx, Coil_Idx_For_Airflow, False)
                Else
                    AirFlowCRC_MELREMEX_with_G3_ExtPress(R1, Coil_Idx_For_Airflow)
                End If
            Else
                If Selected_Speed_Range = InpPosSpeed_VOLTS_From_Performance Then
                    AirFlow_From_Volt(FANTYP_IDX, mdIdx, Coil_Idx_For_Airflow, False)
                ElseIf Selected_Speed_Range = InpPosSpeed_1_TO_10V Then
                    AirFlow_From_Volt(FANTYP_IDX, mdIdx, Coil_Idx_For_Airflow, False)
                Else
                    AirFlow = FC(FANTYP_IDX).SZ(mdIdx).SP(R1).AirFlowReal(Coil_Idx_For_Airflow)
                    If ES > 0 Then AirFlow = AirFlow * FattPressEst_CRC_ECM_OnMaxM3h(ES, R1, mdIdx)
                End If
            End If
        ElseIf IS_MTL() Then
            Coil_Idx_For_Airflow = CoilType
            AirFlowMTO(R1, Coil_Idx_For_Airflow)
        End If

        ' No usable airflow: capacities are zeroed and the selection error is set before any
        ' geometry is loaded or any calculation runs, so callers see zero output.
        If AirFlow <= 0 Then
            P = 0
            PSE = 0
            FANCOIL_SELECTION_ERROR_MESSAGE = OUT_OF_AIRFLOW_RANGE_ERROR_MESSAGE
            FANCOIL_SELECTION_ERROR_CODE = USER_ERROR.OUT_OF_AIRFLOW_RANGE
            Exit Sub
        End If
        'Geometria:

        NC = batt.Circuits
        NT = batt.Tubes
        Lpacco = batt.FinLen
        TubiSaltati = batt.TubiSaltati
        ' The safety factor comes from the heating or cooling coefficient. For CFF_ECM, the next
        ' line replaces it in cooling using the AirFlow just computed, so that line must stay
        ' after both.
        If Fun = FUN_HEATING Then FattSicu = batt.CoeffCaldo Else FattSicu = batt.CoeffFreddo
        If IS_CFF_ECM() Then SAFETY_FACTOR_CFF_ECM(batt)
        If Fun = FUN_HEATING Then LungEquiv = batt.LungEquivCaldo Else LungEquiv = batt.LungEquivFreddo
        PassoAlette = batt.PassoAlette
        ' Heating with a single coil uses the alternate fin pitch for these families, but only
        ' when the record defines one.
        If (IS_CCN_ECM() Or IS_MTL() Or IS_MTL_ECM() Or IS_CRSL()) AndAlso Fun = FUN_HEATING AndAlso inp(ActualPos).NumOfCoils = 1 AndAlso batt.PassoAlette2 > 0 Then
            PassoAlette = batt.PassoAlette2
        End If
        'chiamata a COIL_PERFORMANCE_CALC_By_WaterDrop
        If IsWaterDrop Then COIL_PERFORMANCE_CALC_By_WaterDrop() : Exit Sub
        COIL_PERFORMANCE_CALC_WithFixedRows()
    End Sub
    ''' <summary>
    ''' Cooling only; in heating, FattSicu keeps batt.CoeffCaldo.
    ''' </summary>
    Private Sub SAFETY_FACTOR_CFF_ECM(ByVal batt As PUBLIC_DEFS.CoilData)
        If Fun = FUN_COOLING Then
            Dim i As Short
            Dim FrontArea As Single 'm^2
            Dim airSpeed As Single 'm/sec
            ' Face area takes 25 per tube times fin length, scaled to m². For example, 10 tubes
            ' with FinLen 800 gives 0.2 m², and 720 m3/h then gives 1 m/s.
            FrontArea = 25 * batt.Tubes * batt.FinLen / 1000000 'm^2
            airSpeed = AirFlow / 3600 / FrontArea 'm/s
            ' Above the size's maximum face speed, a fixed high-speed factor is used; otherwise a
            ' fifth-degree polynomial in air speed is applied. At 1 m/s the polynomial is just the
            ' sum of C(0) to C(5).
            If airSpeed > WTAB_DATITEC2.CFF_FACTORS(mdIdx).Max_Speed Then
                FattSicu = WTAB_DATITEC2.CFF_FACTORS(mdIdx).Fc_High_speed
            Else
                'SOLO IN RAFFRESCAMENTO FANCOIL + ECM
                'Ricerca Fattore Di Sicurezza  (funz. FANCOIL) per implementazione SYSTEM-CFF 
                FattSicu = WTAB_DATITEC2.CFF_FACTORS(mdIdx).C(0)

                'this is to calculate the safety factors which will be multiplied to the total cooling capacity to obtain the Sensible cooling capacity
                For i = 1 To 5
                    FattSicu = FattSicu + WTAB_DATITEC2.CFF_FACTORS(mdIdx).C(i) * airSpeed ^ i
                Next
            End If
            ' Fc multiplies the factor in both branches.
            FattSicu = FattSicu * WTAB_DATITEC2.CFF_FACTORS(mdIdx).Fc
        End If
    End Sub
    ' Certification run that replaces COIL_CALC and the reratings ("<ARICERT>" on the command line).
    ' The coil is rated as ARI 410 certifies it: the input COIL_CALC builds, run by the model without
    ' the program's factors (ARI410 = 2: surface factor 1, no tolerance), with no water pressure
    ' drop multipliers and no reratings.
    Public Sub ARI_CERT()
        COILS_New_Coil_Main.COIL_CALC(inp(ActualPos).GlycolConcIdx)
        ' Zero capacity from COIL_CALC means no valid result, so the certification rerun is
        ' skipped.
        If P = 0 Then Exit Sub
        With COILS_Module1_2012.InData
            .ARI410 = 2
            ' With automatic water flow or no given water temperature, .TU is cleared before Faco
            ' and read back afterwards. Otherwise the water flow is what gets taken back.
            If AutoWaterFlow Or Not IsWaterTemp Then .TU = 0
            COILS_Module1_2012.Faco(COILS_Module1_2012.InData, COILS_Module1_2012.OutData)
            ' Any error text not starting with "WARNING" (case-insensitive) zeroes both
            ' capacities; warnings are accepted.
            If COILS_Module1_2012.OutData.er <> "" And UCase(Left(COILS_Module1_2012.OutData.er, 7)) <> "WARNING" Then
                P = 0 : PSE = 0 : Exit Sub
            End If
            ' Faco's capacity is scaled by 860 into the units P carries elsewhere.
            P = COILS_Module1_2012.OutData.P * 860
            ' Only cooling gets a sensible capacity, as P times Faco's ratio RC; in heating PSE is
            ' left as it was.
            If Fun = FUN_COOLING Then PSE = P * COILS_Module1_2012.OutData.RC
            ' For example, w = 19.62 gives dpw = 2.
            dpw = COILS_Module1_2012.OutData.w / 9.81
            ' Water flow per second becomes per hour, so 0.5 becomes 1800.
            If AutoWaterFlow Or Not IsWaterTemp Then TU = .TU Else QW = COILS_Module1_2012.OutData.QW * 3600
        End With
        ' Leaving air temperature and condensed water come from the certification run, not from
        ' COIL_CALC.
        LeavingAirTemp = COILS_Module1_2012.OutData.t2
        Condensed_water = COILS_AriDataTyp_2012.ARI.Condensed_water
    End Sub
End Module
