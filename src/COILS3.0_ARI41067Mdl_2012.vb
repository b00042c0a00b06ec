' Computes coil pressure drops on the tube and air sides, water-vapour psychrometrics (vapour
' pressure, humidity, enthalpy, wet-bulb and saturation temperatures), material labels, standard
' tube thickness and the RC-dependent air values, all through the shared ARI and AirConst state.
' AirConst must be filled by SetStandardAirConsts or SetAirConstsWithSolvent before any
' psychrometric function runs, since those functions read ChemicalCode, MolarWeightRatio, DryCp or
' the steam constants. CalcPressDrop calls TubParmCalc itself and then uses its coefficients,
' while CalcValsFromRC sets ARI.RC, which CalcMoreValsFromRC divides by, and in air-off mode also
' rewrites ReqPowerKcalh and QW.
Option Strict Off
Option Explicit On
Partial Module COILS_ARI41067Mdl_2012

    ''' <summary>
    ''' Derives the tube coefficients from mean temperature and liquid properties; CalcPressDrop
    ''' multiplies TubParmPL by velocity for laminar flow, TubParmPT by velocity^1.8 for turbulent
    ''' flow, and TubParmP1 by velocity for the Reynolds number. For non-water fluids ViscoPoise is
    ''' not set here and must already hold a value.
    ''' </summary>
    Public Sub TubParmCalc()

        '   .................................. Tubes Temperature
        ARI.TempMed = (ARI.TE + ARI.TU) / 2
        '   .................................. Tubes Viscosity
        If ARI.FluidoInt = ARI.FluidCod.Acqua Then
            ' Viscosity fit in mean temperature shifted by 273; e.g. TempMed = 10 gives
            ' 0.00161·exp(1879.37/283) ≈ 0.00161·766 ≈ 1.23, so ViscoPoise ≈ 0.0123.
            ARI.VIS = (0.00161 * Math.Exp(1879.37 / (273 + ARI.TempMed)))
            ARI.ViscoPoise = ARI.VIS / 100
        End If

        ' Both factors scale the inner diameter by 15; with CoilTubeDiamIn = 15 each is 1 and the
        ' coefficients reduce to 1.45·ViscoPoise and 0.229·ρ^0.8·μ^0.2.
        ARI.TubParmF1 = (ARI.CoilTubeDiamIn / 15) ^ 2
        ARI.TubParmF2 = (ARI.CoilTubeDiamIn / 15) ^ 1.2
        ' Multiplied by VW this becomes NumOfRey, which CalcPressDrop compares with 100.
        ARI.TubParmP1 = 10 * ARI.LiqDensity * ARI.CoilTubeDiamIn / ARI.ViscoPoise
        '   .................................. Limit Of Reynolds = 100
        ARI.FreonPX = ((360 * ARI.ViscoPoise * ARI.LiqHeatCapac / ARI.LiqConduct) ^ 0.333) * ARI.LiqConduct * 1000 / ARI.CoilTubeDiamIn
        '   .................................. If liquid never turbolent
        ARI.TubParmPL = 1.45 * ARI.ViscoPoise / ARI.TubParmF1
        '   .................................. If liquid always turbolent
        ARI.TubParmPT = 0.229 * ARI.LiqDensity ^ 0.8 * ARI.ViscoPoise ^ 0.2 / ARI.TubParmF2
    End Sub

    Public Sub CalcPressDrop()
        '   .................................. Tube Section
        TubParmCalc()
        '   .................................. Tubes Temperature
        ARI.TempMed = (ARI.TE + ARI.TU) / 2
        '   .................................. Tubes Viscosity
        If ARI.FluidoInt = ARI.FluidCod.Acqua Then
            ARI.VIS = (0.00161 * Math.Exp(1879.37 / (273 + ARI.TempMed)))
            ARI.ViscoPoise = ARI.VIS / 100
        End If
        ' Uses TubParmF2, which only TubParmCalc sets, so the call above must come first.
        ARI.TubParmPT = 0.229 * ARI.LiqDensity ^ 0.8 * ARI.ViscoPoise ^ 0.2 / ARI.TubParmF2
        ' Velocity is flow over the total circuit section; the laminar drop stands unless Reynolds
        ' exceeds 100, when the 1.8-power turbulent form replaces it before the length scaling
        ' below.
        With ARI
            '   .................................. Coil Equivalent Lenght
            Dim Le As Single = .LungEquiv
            '   .................................. Rapid Water
            .VW = .QW / (.TubeSection * .NC)
            '   .................................. Total DP If Re < 100
            .DPWmH2O = .TubParmPL * .VW
            '   .................................. Reynolds
            .NumOfRey = .TubParmP1 * .VW
            '   .................................. if Re > 100
            If .NumOfRey > 100 Then .DPWmH2O = .TubParmPT * (.VW ^ 1.8)
            '   .................................. If the fluid is freon change the filter 
            If .IsRF Then
                ' Tubes per circuit plus two; e.g. NT = 10, NR = 4, NC = 5 gives 10·4/5 + 2 = 10.
                Dim NNT As Single = .NT * .NR / .NC + 2
                ' Velocity head v²·ρ/(2·9.81), counted twice for each NNT on the refrigerant path.
                Dim VelattStucc As Single = .VW * .VW * .LiqDensity / (2 * 9.81)
                ' Refrigerant drop is friction over TotEquivLen per circuit plus 2·NNT velocity
                ' heads; the other branch instead adds Le to the per-circuit length and has no
                ' head term.
                .DPWmH2O = .DPWmH2O * .TotEquivLen / .NC + 2 * VelattStucc * NNT
            Else
                '   .................................. Evaluate DP
                .DPWmH2O = .DPWmH2O * (.TotEquivLen / .NC + Le)
            End If
        End With
    End Sub

    Public Function FinMat(ByVal z As Short) As String
        ' Each label takes a fixed 7-character slot, so z = 1 starts at character 1 ("Al") and z =
        ' 5 at 29 ("AlMg2.5"); z above 9 falls past the end and yields an empty string, and z
        ' below 1 gives a start below 1, which Mid rejects.
        Return RTrim(Mid("Al     Cu     Cu-Sn  Aluver " & "AlMg2.5Fe     Fe-Zn  Aisi304Aisi316", z * 7 - 6, 7))
    End Function

    Public Function TubMat(ByVal z As Short) As String
        ' Same 7-character layout with nine tube materials; the order must match VideoTubMat so
        ' one code names the same material in both.
        Return RTrim(Mid("Cu     Cu-Sn  CuNi-10CuNi-30" & "Fe     Fe-Zn  Aisi304Aisi316Al     ", z * 7 - 6, 7))
    End Function

    Public Function VideoTubMat(ByVal z As Short) As String
        ' Display variant of TubMat with identical slots and order, the stainless grades shortened
        ' to "304" and "316".
        Return RTrim(Mid("Cu     Cu-Sn  CuNi-10CuNi-30" & "Fe     Fe-Zn  304    316    Al     ", z * 7 - 6, 7))
    End Function

    ''' <summary>
    ''' Only ChemicalCode 0 or 1 loads the water-vapour constants; for higher codes only
    ''' MolarWeightAir is set and the other AirConst fields keep their current values.
    ''' </summary>
    Public Sub SetAirConstsWithSolvent()
        '   .................................. Molecular Weight Air
        AirConst.MolarWeightAir = 28.9645
        '   .................................. Calculate Ratio M Vap and Dry Air
        If AirConst.ChemicalCode <= 1 Then
            Dim vapor_mol_weight As Single = 18.01528
            ' 18.01528/28.9645 ≈ 0.622, the factor linking vapour partial pressure to humidity
            ' ratio in AbsHumid, Rel_Umid and ARIRelHum.
            AirConst.MolarWeightRatio = vapor_mol_weight / AirConst.MolarWeightAir
            AirConst.WaterName = "Water"
            AirConst.TemperatureRange = ""
            AirConst.DryCp = 0.24
            AirConst.SteamLatent1 = 597
            AirConst.SteamLatent2 = 607.22
            AirConst.SteamSensible1 = 0.46
            AirConst.SteamSensible2 = 0.444
        End If
    End Sub

    ''' <summary>
    ''' Sets ChemicalCode to 1 before loading, discarding any solvent selection.
    ''' </summary>
    Public Sub SetStandardAirConsts()
        AirConst.ChemicalCode = 1
        Call SetAirConstsWithSolvent()
    End Sub

    Public Function VapPress(ByRef E As Single) As Single

        ' Codes above 1 use the Antoine-style pair SatA/SatB with a 230 offset;
        ' SetAirConstsWithSolvent does not load these, so they must already be set.
        If AirConst.ChemicalCode > 1 Then
            VapPress = Math.Exp(AirConst.SatA - (AirConst.SatB / (E + 230)))
        Else
            Dim Expo As Single
            ' Water uses three ranges: simple exponential fits below 4 and above 150, and the wide
            ' correlation between; exactly 4 and 150 take the middle branch.
            If E < 4 Then
                Dim VV1 As Single = 17.35
                Dim VV2 As Single = 6140
                VapPress = Math.Exp(VV1 - VV2 / (E + 273))
            ElseIf E > 150 Then
                Dim VV1 As Single = 12.7012
                Dim VV2 As Single = 4717.06
                VapPress = Math.Exp(VV1 - VV2 / (E + 273))
            Else
                Dim TK As Single = E + 273.15
                Dim TRAP As Single = 647.27 - TK
                ' Trace for E = 100: TK = 373.15, TRAP = 274.12, the bracket ≈ 5.093, Expo ≈
                ' −0.7346·5.093/1.600 ≈ −2.339, result 218.167·10^−2.339 ≈ 0.9995, about one in
                ' the units of the PRESS arguments.
                Expo = -((TRAP / TK) * (3.2437814 + 0.00586826 * TRAP + 0.0000000117024 * (TRAP ^ 3))) / (1 + 0.00218785 * TRAP)
                VapPress = 218.167 * 10 ^ Expo
            End If
        End If
    End Function

    Public Function ARISatVaporPress(ByRef T As Single) As Single
        ' ON INPUT            ON OUTPUT
        'TEMPERATURE C       PRESSION ATMOSFERICA PER M2
        ARISatVaporPress = VapPress(T) * 1013.25
    End Function

    Public Function ARIRelHum(ByRef T As Single, ByRef X As Single, ByRef Pbatter As Single) As Single
        ' RELATIVE HUMIDITY FROM CLOSE POINCE CONTITIONS
        Dim POTSAT As Single
        POTSAT = ARISatVaporPress(T)         'SATURATED VAPOR PRESSURE
        ' Inverts the humidity ratio; e.g. X = 0.01 and Pbatter = 1013.25 give 1013.25·0.01/0.632
        ' ≈ 16.0, and with saturation ≈ 23.4 at T = 20 the result is ≈ 68 %.
        Dim PartialVaporPress As Single = Pbatter * X / (AirConst.MolarWeightRatio + X) 'PARTIAL VAPOR PRESSURE

        ARIRelHum = 100 * PartialVaporPress / POTSAT    'RELATIVE HUMIDITY
    End Function
    ''' <summary>
    ''' Saturated humidity at the wet bulb TBU, corrected by the sensible heat DryCp·(TS−TBU)
    ''' through the steam constants; WetBulb iterates this same expression.
    ''' </summary>
    Function AbsHumid1(ByRef TS As Single, ByRef TBU As Single, ByRef PRESS As Single) As Single
        'CONTENUTO D'UMIDITA' ASSOLUTO FUNZIONE di TS E TBU , PRESS
        With AirConst
            AbsHumid1 = ((AbsHumid(TBU, 100, PRESS) * (.SteamLatent1 + .SteamSensible1 * TBU - TBU) - .DryCp * (TS - TBU)) / (.SteamLatent1 + .SteamSensible1 * TS - TBU))
        End With
    End Function

    Public Function ARIAbsUmidity(ByRef TS As Single, ByRef TBU As Single, ByRef Pbatter As Single) As Single

        Dim vaporpressbulb_Pws As Single = ARISatVaporPress(TBU)

        ' When the saturation pressure at the wet bulb exceeds the total pressure the denominator
        ' would be negative, so 99999 is returned instead of a humidity.
        If Pbatter < vaporpressbulb_Pws Then
            ARIAbsUmidity = 99999
        Else
            With AirConst
                ' Same form as AbsHumid1 but with SteamLatent2/SteamSensible2 and the ratio taken
                ' from Pbatter directly; negative results clamp to 0.
                ARIAbsUmidity = (.MolarWeightRatio * vaporpressbulb_Pws / (Pbatter - vaporpressbulb_Pws) * (.SteamLatent2 + .SteamSensible2 * TBU - TBU) - .DryCp * (TS - TBU)) / (.SteamLatent2 + .SteamSensible2 * TS - TBU)
                If ARIAbsUmidity < 0 Then ARIAbsUmidity = 0
            End With
        End If
    End Function

    Public Function Enthalpy_Val_kcal(ByRef E As Single, ByRef J As Single, ByRef PRESS As Single) As Single
        ' Valori di Entalpia Kcal/Kg Aria Secca Partendo Da
        ' E = Temperatura DB (Gradi centigradi)
        ' J = umidita relativa ( float tra 0 e 1 )
        ' PRESS = pressione (Atmosfere)
        Dim X As Single

        ' J is a 0–1 fraction while AbsHumid expects percent, hence the ×100.
        X = AbsHumid(E, J * 100, PRESS)
        Enthalpy_Val_kcal = AirEnthal(E, X)

    End Function

    Public Function AirEnthal(ByRef T As Single, ByRef X As Single) As Single
        ' Moist-air enthalpy per kg dry air; e.g. T = 20, X = 0.01 gives 0.24·20 + (597 +
        ' 0.46·20)·0.01 = 4.8 + 6.062 = 10.862.
        AirEnthal = AirConst.DryCp * T + (AirConst.SteamLatent1 + AirConst.SteamSensible1 * T) * X
    End Function

    Public Function AbsHumid(ByRef T As Single, ByRef UR As Single, ByRef PRESS As Single) As Single
        Dim Pvapor As Single = VapPress(T) * UR / 100
        ' As Pvapor nears PRESS the result grows without bound and past it turns negative, which
        ' Get_Satur_Temp relies on to stop.
        AbsHumid = AirConst.MolarWeightRatio * Pvapor / (PRESS - Pvapor)
    End Function

    Public Function Abs_Humid_2_kcal(ByRef T As Single, ByRef J As Single) As Single
        ' Solves AirEnthal for X at enthalpy J; T = 20 with J = 10.862 returns 0.01.
        Abs_Humid_2_kcal = (J - (AirConst.DryCp * T)) / (AirConst.SteamLatent1 + (AirConst.SteamSensible1 * T))
    End Function

    Public Function Rel_Umid(ByRef T As Single, ByRef X As Single, ByRef PRESS As Single) As Single
        Dim Pvapor As Single = PRESS * X / (AirConst.MolarWeightRatio + X)
        ' Not capped, so values above 100 mark supersaturated air, which CalcAirOffConditions
        ' tests.
        Rel_Umid = 100 * Pvapor / VapPress(T)
    End Function

    Public Function WetBulb(ByRef J As Single, ByRef TS As Single, ByRef XS As Single, ByRef PRESS As Single) As Single
        Dim Y1, Y As Single
        Dim I As Short
        ' Only PRESS exactly 1 and dry bulb up to 45 are handled; otherwise 0 is returned.
        If TS > 45 Or PRESS <> 1 Then
            WetBulb = 0
            Exit Function
        End If
        ' Polynomial first guess in J, refined by the loop.
        Y1 = 0.000000280631 * (J ^ 5) - 0.0000418189 * (J ^ 4) + 0.00268015 * (J ^ 3) - 0.10152 * (J ^ 2) + 2.88672 * J - 6.01452
        For I = 0 To 300
            Y = (AbsHumid(Y1, 100, PRESS) * (AirConst.SteamLatent1 + AirConst.SteamSensible1 * Y1 - Y1) - AirConst.DryCp * (TS - Y1)) / (AirConst.SteamLatent1 + AirConst.SteamSensible1 * TS - Y1)
            ' Stops when the humidity from the guess is within ±0.2 % of XS; otherwise the guess
            ' moves 0.01 toward it, capped at TS, for at most 301 steps (about 3 degrees), and the
            ' last guess is returned even without convergence.
            If Y < XS * 1.002 And Y > XS * 0.998 Then Exit For
            If Y > XS Then Y1 = Y1 - 0.01 Else Y1 = Y1 + 0.01
            If Y1 > TS Then Y1 = TS
        Next I
        WetBulb = Y1
    End Function

    ''' <summary>
    ''' Coarse-to-fine scan from −100: five passes with steps 20, 2, 0.2, 0.02 and 0.002, each
    ''' stepping up to ten times until saturated enthalpy exceeds HP, then stepping back one; e.g.
    ''' if the first pass overshoots at 40, the second restarts from 20 in steps of 2.
    ''' </summary>
    Public Function Get_Satur_Temp(ByRef HP As Single, ByRef PRESS As Single) As Single
        ' Valore Annullabile verso il basso
        Dim E, D, Q, Em As Single
        Dim I, J As Short
        E = -100
        D = 200
        Em = -1.0E+20
        For I = 1 To 5
            D = D * 0.1
            For J = 1 To 10
                E = E + D
                Q = Enthalpy_Val_kcal(E, 1, PRESS)
                ' Em holds the last accepted, hence highest, enthalpy across all passes; falling
                ' below it means enthalpy has stopped rising (AbsHumid turns negative once vapour
                ' pressure passes PRESS), treated like an overshoot.
                If Q > HP OrElse Q < Em Then GoTo 25
                Em = Q
            Next
25:         E = E - D
        Next
        ' The last pass leaves E one 0.002 step below its first overshoot, so the result rounds
        ' down.
        Get_Satur_Temp = E
    End Function

    Public Function DryAirDP() As Single
        ' Mean absolute air temperature divided by 0.2909·PS, applied to DPST and multiplied by
        ' the row count NR; e.g. a 22 °C mean with PS = 1013 gives 295.15/294.68 ≈ 1.0016.
        Dim TM As Single = (273.15 + (ARI.T1_Entering_DryBulb + ARI.T2_Leaving_dry_bulb) / 2) / (2.909 * ARI.PS / 10)
        DryAirDP = ARI.DPST * TM * ARI.NR
    End Function

    Public Function WetAirDP() As Single
        '   .................................. Evaluate Humid Air Density
        Dim VA As Single = (273.15 + (ARI.T1_Entering_DryBulb + ARI.T2_Leaving_dry_bulb) / 2) / (2.909 * ARI.PS / 10)
        ' Same temperature/pressure factor as DryAirDP, applied to DPSW.
        WetAirDP = ARI.DPSW * VA * ARI.NR
    End Function

    Public Function WaterDP() As Single
        '   .................................. Alette Friction Loss
        Dim DA As Single = 0.052 + 0.0288 * ARI.DI
        '   .................................. Evaluate Turns Friction Loss
        Dim DR As Single = 0.3 * ARI.DI ^ 1.2
        ' A single circuit has no turns, so DR is dropped.
        If ARI.NC = 1 Then DR = 0
        Dim DP As Single
        ' The "410-8"/"410-9" programs use glycol properties with the same constants as
        ' TubParmCalc and a switch at Reynolds 1500; others use a fit in VW^1.78, raised 25 % when
        ' TW1 is below the entering dry bulb.
        If ARI.Program = "410-9" Or ARI.Program = "410-8" Then
            If ARI.Reynolds > 1500 Then DP = 0.229 * ARI.DensGlycol ^ 0.8 * (ARI.VisGlycol / 100) ^ 0.2 / (ARI.DI / 15) ^ 1.2 * ARI.VW ^ 1.8 Else DP = 1.45 * (ARI.VisGlycol / 100) / (ARI.DI / 15) ^ 2 * ARI.VW
        Else
            DP = 1.845 / (ARI.DI ^ 1.2)
            If ARI.TW1 < ARI.T1_Entering_DryBulb Then DP = DP * 1.25
            DP = DP * ARI.VW ^ 1.78
        End If
        ' Drop per length times tube length per circuit (LT·0.001 plus DA per tube, summed over
        ' RealTotNT, divided by NC) plus DR, then ×9.81.
        WaterDP = DP * (ARI.RealTotNT * (ARI.LT * 0.001 + DA) / ARI.NC + DR) * 9.81
    End Function

    Public Function One_Off(ByVal z As Short, ByVal a As String, ByVal l As Short) As Single
        ' Reads fixed-width field z of width l; e.g. z = 3, l = 2 on "1 3 1 4 " takes characters
        ' 5–6, "1 ", giving 1; a blank or missing field gives 0.
        One_Off = Val(Mid(a, (z - 1) * l + 1, l))
    End Function

    ''' <summary>
    ''' Returns −1 when TubMat is allowed for the geometry and 0 otherwise.
    ''' </summary>
    Public Function ChkTubMat() As Integer
        '   .................................. Control Tubes Material and
        '   .................................. Standard Tubes Thickness
        '   ............ On Output : 0 = COMBINATION NOT ALLOWED,
        '   ................................................ -1 = OK
        ChkTubMat = -1
        Dim i As Short
        Dim Geom As Short
        Geom = CShort(ARI.Geometria)
        ' Geometries 8 and 10 share table group 1 and 9 shares group 3; 11, 12, and 13 with Cu or
        ' Fe get a fixed thickness without a table check, while 13 with other materials falls
        ' through to the table.
        If Geom = 8 Then Geom = 1
        If Geom = 11 Then
            ARI.SpessTubStd = "0.3"
            Exit Function
        ElseIf Geom = 12 Then
            ARI.SpessTubStd = "0.3"
            Exit Function
        ElseIf Geom = 13 Then
            If ARI.TubMat = ARI.TubCod.Cu Then
                ARI.SpessTubStd = "0.75"
                Exit Function
            ElseIf ARI.TubMat = ARI.TubCod.Fe Then
                ARI.SpessTubStd = "1.00"
                Exit Function
            End If
        End If
        If Geom = 10 Then Geom = 1
        If Geom = 9 Then Geom = 3
        '   .................................. Actual number of single data base
        Dim NDB As Short = 14
        '   .................................. Initialize standard 
        '   .................................. tubes thickness
        Dim T1Data As String = "1 3 1 4 5 6 5 8 1 5 1 1 4 "
        ' The four strings hold 13 two-character fields each (geometry low/high, material
        ' low/high); row 14 lies past their end, so all its bounds read as 0.
        Dim T2Data As String = "2 3 2 4 5 7 5 8 1 5 1 1 4 "
        '   .................................. Initialize standard 
        '   .................................. tubes material
        Dim T3Data As String = "1 1 3 5 5 5 7 5 7 1 5 9 7 "
        Dim T4Data As String = "2 2 4 6 6 6 8 6 8 2 5 9 8 "
        '   .................................. Search If Actual 
        '   .................................. Combination Is Allowed
        For i = 1 To NDB
            ' The first row whose geometry and material ranges contain the current values wins and
            ' its index picks the thickness; e.g. Geom 1 with TubMat 9 first fits row 12 (geometry
            ' 1–1, material 9–9), giving "1.00".
            If ARI.TubMat >= One_Off(i, T3Data, 2) And ARI.TubMat <= One_Off(i, T4Data, 2) And Geom >= One_Off(i, T1Data, 2) And Geom <= One_Off(i, T2Data, 2) Then GoTo SetThickness
        Next
        '   ........................ If Combination Not Allowed
        '   .................................. Set Standard Material
        ARI.StandardMatTub = 1
        '   .................................. Return With 
        '   .................................. Combination Not Allowed
        ChkTubMat = 0
        For i = 1 To NDB
            ' StandardMatTub becomes the low material bound of the first row covering the
            ' geometry, or stays 1 if none does.
            If Geom >= One_Off(i, T1Data, 2) And Geom <= One_Off(i, T2Data, 2) Then
                ARI.StandardMatTub = CInt(One_Off(i, T3Data, 2))
                Exit For
            End If
        Next
SetThickness:
        ' Fourteen 4-character thickness fields indexed by i; if the geometry-only search also
        ' fails, i ends at 15, past the string, and the thickness is empty.
        ARI.SpessTubStd = Mid(".400.3501.001.502.102." & "351.501.501.00.7501.501.001.000.40", i * 4 - 3, 4)
    End Function

    Public Sub CalcAirOffConditions()

        ' With ExecAriCalc the leaving state is copied from the computed dry and wet bulb;
        ' otherwise it is rebuilt from the enthalpy balance.
        If ARI.ExecAriCalc Then
            ARI.AirT2 = ARI.T2_Leaving_dry_bulb
            ARI.LeavingWB = ARI.T2wb_Leaving_Air_Wet_Bulb
        Else
            Dim LeavingEnthalpy As Single = ARI.AirEntalpy1 - ARI.ReqPowerKcalh / ARI.AirG     '    izuscita
            ' Humidity at the current AirT2 for the leaving enthalpy; above 100 % the point is
            ' moved onto saturation.
            ARI.UR2 = Rel_Umid(ARI.AirT2, Abs_Humid_2_kcal(ARI.AirT2, LeavingEnthalpy), ARI.PRESS_Ata)    'Check if saturation
            If ARI.UR2 < 0 Then ARI.UR2 = 0
            If ARI.UR2 > 100 Then
                ' When DecP accepts Dati.TBU2 the leaving wet bulb becomes the dry bulb; otherwise
                ' the saturation temperature of the leaving enthalpy becomes both.
                If DecP(ARI.Dati.TBU2) Then
                    ARI.AirT2 = ARI.LeavingWB
                    ARI.UR2 = 100
                ElseIf ARI.IsWithAirOffTemp Then
                    ARI.AirT2 = Get_Satur_Temp(LeavingEnthalpy, ARI.PRESS_Ata)               'air is saturated(ARI "SHOULD headnte")
                    ARI.UR2 = 100
                    ARI.LeavingWB = ARI.AirT2
                Else
                    ARI.AirT2 = Get_Satur_Temp(LeavingEnthalpy, ARI.PRESS_Ata)         'air is saturated(ARI "SHOULD headnte")
                    ARI.UR2 = 100
                    ARI.LeavingWB = ARI.AirT2
                End If
            End If

            ' Keeps the wet bulb from exceeding the dry bulb.
            If ARI.LeavingWB > ARI.AirT2 Then ARI.LeavingWB = ARI.AirT2
        End If
    End Sub

    Public Sub CalcMoreValsFromRC()
        ' From RC --------------------------------------------------------------
        ARI.AirGC = ARI.AirG0 / ARI.RC
        Dim Rc2 As Single = ARI.RC
        ' Unless PA equals exactly 0.001, the RC under the square root is floored at 0.5 for P3016
        ' and 0.66 otherwise; e.g. RC = 0.4 elsewhere gives HfExternal/√(0.66·0.4) ≈
        ' 1.95·HfExternal.
        If ARI.PA <> 0.001 Then
            If ARI.Geometria = ARI.GeoCod.P3016 Then
                If ARI.RC < 0.5 Then Rc2 = 0.5
            Else
                If ARI.RC < 0.66 Then Rc2 = 0.66
            End If
        End If
        ARI.HRExternal = ARI.HfExternal / Math.Sqrt(Rc2 * ARI.RC)
    End Sub

    Public Sub CalcValsFromRC()
        Dim TS As Single
        Dim XS As Single
        Dim XS1 As Single
        Dim kk As Single
        Dim RC0 As Single
        ARI.ErMesg = "                              "
        ' Without an air-off temperature RC comes from the required power; with one it comes from
        ' the target AirT2 and then sets power and flow.
        If Not ARI.IsWithAirOffTemp Then
            ' From RC --------------------------------------------------------------
            If ARI.AriCycles > 0 Then
                ' Cicli Iterativi
                ARI.RC = (ARI.AirG0 * (ARI.T1_Entering_DryBulb - ARI.AirT2)) / ARI.ReqPowerKcalh
            Else
                ' Leaving enthalpy of only the treated fraction, whose saturation temperature
                ' (floored at TE) gives RC; XS and RC0 repeat this for the whole airflow and cap
                ' RC.
                XS1 = ARI.AirEntalpy1 - (ARI.ReqPowerKcalh / (ARI.AirG * ARI.FrazTrattata))
                TS = Get_Satur_Temp(XS1, ARI.PRESS_Ata)
                If TS < ARI.TE Then TS = ARI.TE
                If VapPress(TS) > ARI.PRESS_Ata Then
                    ARI.RC = 1
                Else
                    ARI.RC = ARI.CpAriaUmid_kcal * (ARI.T1_Entering_DryBulb - TS) / (ARI.AirEntalpy1 - XS1)
                    XS = ARI.AirEntalpy1 - (ARI.ReqPowerKcalh / ARI.AirG)
                    kk = Get_Satur_Temp(XS, ARI.PRESS_Ata)
                    RC0 = ARI.CpAriaUmid_kcal * (ARI.T1_Entering_DryBulb - kk) / (ARI.AirEntalpy1 - XS)
                    If ARI.RC > RC0 Then ARI.RC = RC0
                End If
            End If
            ' Out-of-range RC, including negative results from the enthalpy differences, falls
            ' back to 1.
            If ARI.RC > 1 Or ARI.RC < 0 Then ARI.RC = 1
        Else
            ' Zero or negative entering humidity gives RC = 1.
            If ARI.UmidRel1 <= 0 Then
                ARI.RC = 1
            Else
                If ARI.AriCycles > 0 Then
                    ARI.RC = (ARI.AirG0 * (ARI.T1_Entering_DryBulb - ARI.AirT2)) / ARI.ReqPowerKcalh
                Else
                    ' Dry bulb the treated fraction must reach; e.g. T1 = 30, AirT2 = 16,
                    ' FrazTrattata = 0.8 gives 30 − 14/0.8 = 12.5.
                    TS = ARI.T1_Entering_DryBulb - ((ARI.T1_Entering_DryBulb - ARI.AirT2) / ARI.FrazTrattata)
                    ' More than 2 degrees below TE sets ErMesg and exits before RC, ReqPowerKcalh,
                    ' QW or TU change.
                    If TS < ARI.TE - 2 Then
                        ARI.ErMesg = "Cannot make calc.:too few rows"
                        Exit Sub
                    End If
                    If TS < ARI.TE Then TS = ARI.TE
                    XS1 = Enthalpy_Val_kcal(TS, 1, ARI.PRESS_Ata)
                    If VapPress(TS) > ARI.PRESS_Ata Then
                        ARI.RC = 1
                    Else                                                      'RC0 is RC when T2=TE
                        ARI.RC = (ARI.CpAriaUmid_kcal * (ARI.T1_Entering_DryBulb - TS)) / (ARI.AirEntalpy1 - XS1)
                        XS = Enthalpy_Val_kcal(ARI.AirT2, 1, ARI.PRESS_Ata)
                        RC0 = (ARI.CpAriaUmid_kcal * (ARI.T1_Entering_DryBulb - ARI.AirT2)) / (ARI.AirEntalpy1 - XS)
                        If ARI.RC > RC0 Then ARI.RC = RC0
                    End If
                End If
            End If
            If ARI.RC > 1 Or ARI.RC < 0 Then ARI.RC = 1
            ' Total power is sensible power over RC; e.g. sensible 10000 with RC = 0.8 gives
            ' 12500.
            ARI.ReqPowerKcalh = (ARI.AirG0 * (ARI.T1_Entering_DryBulb - ARI.AirT2)) / ARI.RC

            ' Flow from power uses the TU–TE rise for liquids or FreonDJ when FreoNum > 0; with QW
            ' given, TU is derived instead.
            If ARI.FreoNum = 0 And Not ARI.IsQwFromInput Then
                ARI.QW = ARI.ReqPowerKcalh / ((ARI.TU - ARI.TE) * ARI.LiqHeatCapac * ARI.LiqDensity)
            ElseIf ARI.FreoNum > 0 Then
                ARI.QW = ARI.ReqPowerKcalh / (ARI.FreonDJ * ARI.LiqDensity)
            Else                                                            'CALCOLA IL L.T. DALLA Qw
                If ARI.IsQwFromInput Then
                    'REM calcola t2 di ritorno acqua e t1 entrata acqua
                    ARI.TU = ARI.TE + (ARI.ReqPowerKcalh / (ARI.QW * ARI.LiqHeatCapac * ARI.LiqDensity))
                    ' DeltaTEnt is measured against TE for parallel flow and against TU otherwise.
                    If ARI.PARALLEL Then
                        ARI.DeltaTEnt = ARI.T1_Entering_DryBulb - ARI.TE
                    Else
                        ARI.DeltaTEnt = ARI.T1_Entering_DryBulb - ARI.TU
                    End If
                End If
            End If
        End If

    End Sub

End Module
