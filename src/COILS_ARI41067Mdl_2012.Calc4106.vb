Imports PELNEDOR.COILS_AriDataTyp_2012

Partial Module COILS_ARI41067Mdl_2012

    Public Sub calc4106_DO()
        Dim ACDry As Single

        ' Tube inside area. DI 10 gives about 78.54; with NC 20 the AIX result is about 0.00157.
        ACDry = ARI.DI ^ 2 * 3.1416 / 4.0

        ARI.AIX = ACDry * ARI.NC / 1000000 '          'INTERNAL AIR FLOW AREA
        If ARI.WWI > 0 Then   'START OF MOD TO ALLOW WATER VELOCITY INPUT
            ARI.WW = ARI.WWI
            ' Water temperature rise from load and flow: QT 20000, WW 1 and F4 4.186 give about
            ' 4.78.
            ARI.DTW = ARI.QT / ARI.WW / (ARI.F4 * 1000)
            ARI.TW2 = ARI.TW1 + ARI.DTW
            If ARI.IsSprayCoil <> 0 Then
                ' On spray coils the water leaves colder than it enters.
                ARI.TW2 = ARI.TW1 - ARI.DTW
            End If
        Else
            ' Abs keeps the difference positive whichever way TW1 and TW2 are ordered. Equal
            ' temperatures make WW infinite.
            ARI.DTW = Math.Abs(ARI.TW1 - ARI.TW2) '       'WATER TEMPERATURE DIFFERENCE
            ARI.WW = ARI.QT / ARI.DTW / (ARI.F4 * 1000) 'END OF MOD TO ALLOW WATER VELOCITY INPUT
        End If

        If ARI.CATALOGO <> 0 Then
            ARI.VW = 1.2192
            ' Catalogue mode fixes the water velocity and solves the circuit count from the flow.
            ARI.NC = ARI.WW / ACDry / ARI.VW * 1000
        Else
            ARI.VW = ARI.WW / ACDry / ARI.NC * 1000
        End If

        ARI.TWMforFW = (ARI.TW1 + ARI.TW2) / 2
        ARI.SUP1 = ARI.AO / ARI.AF / ARI.NR               'SUBROUTINE TO CALC SURFACE PERIMITER
        ' Circuit length: 24 tubes over 6 circuits gives 4 tubes. With LS 1000 and KB 50 this is
        ' 0.001 × (4000 + 150) = 4.15.
        ARI.LE = 0.001 * (ARI.LS * ARI.RealTotNT / ARI.NC + ARI.KB * (ARI.RealTotNT / ARI.NC - 1))

        ARI.FW = 4209.15 * (1.352 + 0.0198 * ARI.TWMforFW) * (ARI.VW ^ 0.8) / (ARI.DI ^ 0.2)
        ' A positive HiInput replaces the computed water-side coefficient.
        If ARI.HiInput > 0 Then ARI.FW = ARI.HiInput
        ARI.RW = ARI.b * (1 / ARI.FW + ARI.FF)
        '***********************SUBROUTINE TO CALC AIR SIDE RESISTANCES
        Call AriCoeffs()

        With ARI

            ' Kept before scaling so that CAppr below uses the wet resistance without surface and
            ' cross factors.
            Dim RaWOld As Single = ARI.RaW
            ARI.RaD = ARI.RaD * ARI.SurfFactVal
            ARI.RaW = ARI.RaW * ARI.SurfFactVal

            ARI.RaD = ARI.RaD / ARI.CROSS_FACTOR
            ARI.RaW = ARI.RaW / ARI.CROSS_FACTOR

            ARI.FA = 1 / ARI.RaD
            '***********************SUBROUTINE TO CALCULATE THE EFFICIENCY OF STRAIGHT FINS
            ARI.f = ARI.FA
            Call FinEffic()

            '***********************

            ARI.RMD = ARI.RF + ARI.RT           'METAL CONDUCTION RESISTANCE
            ARI.WA = ARI.WA60
            ' This is a first estimate with the fin efficiency from the dry pass. C is recomputed
            ' after the wet-fin FinEffic call.
            ARI.CAppr = (ARI.RW + ARI.RMD) / (1.018 * RaWOld)            'CONDUCTANCE OF WATER ONLY
            ARI.y = (ARI.TW2 - ARI.TW1) / (ARI.h1 - ARI.H2)

            Call EnteringDewPoint() 'CALL ENTERING DEWPOINT
            ' A non-spray coil whose entering dew point is below the entering water temperature
            ' jumps past End With, so no conductance, leaving temperature or pressure drop is
            ' computed on this path.
            If ARI.IsSprayCoil = 0 AndAlso ARI.T21 < ARI.TW1 Then GoTo labelWirewetSolved

            If ARI.IsSprayCoil <> 0 Then
                ARI.HB = ARI.h1
            Else
                ARI.HB = (ARI.T21 - ARI.TW2 + ARI.y * ARI.h1 + ARI.CAppr * ARI.H21) / (ARI.CAppr + ARI.y)  'ECUACION (13.14) OF ARI 410 STD
            End If
            '*****calc bypass air intercept H*****
            ARI.BAGN = "PAR"
            If ARI.HB >= ARI.h1 Then   'IF HB>H1 THEN Y2 HAS CHANGED SIGN AND THE COIL IS WIRE WETTED
                ARI.BAGN = "TOT"
                Call SetAllWet()  'THESE WILL BE ALL THE VALUES IF Y2 CHANGES SIGN FOR A WIRE WETTED COIL
            End If

            '****end of calc bypass air intercept H
labelCalcDewPntCross: '
            If ARI.IsSprayCoil <> 0 Then
                ARI.TWB = ARI.TW2   'TO SPRAY COILS USING ARI 410 STANDARD IS EQUAL TO LEAVING WATER TEMP
            ElseIf ARI.HB < ARI.H2 Then
                ARI.HB = ARI.H2
                ARI.BAGN = "DRY"
                ARI.TWB = ARI.TW1
            Else
                ARI.TWB = ARI.TW2 - ARI.y * (ARI.h1 - ARI.HB)   '  ECUACION (13.18) OF ARI 410 STD
            End If

            '****end of wet portion of coil and calc dewpoint crossing point calcs****

            ARI.HB1 = ARI.HB
            ARI.TWB1 = ARI.TWB
            '*****calc of dry portion of coil****
            ARI.TWm = (ARI.TW1 + ARI.TWB) / 2
            ARI.HM = (ARI.HB + ARI.H2) / 2
            Call FindSurfTemp() 'CALL FIND SURFACE TEMP AFTER CALC OF DRY PORTION OF COIL
            ARI.X = ARIAbsUmidity(ARI.TSM, ARI.TSM, ARI.Pbatter)      'X (27.6 ADVANCES IN AIR CONDITIONING)
            ARI.EnthJ = AirEnthal(ARI.TSM, ARI.X)
            ARI.J1 = ARI.EnthJ      'at TSM for J2/J1 calculations


            Dim dpCp As Single
            dpCp = AirConst.DryCp + AirConst.SteamSensible2 * ARI.X

            ARI.CpARI = 1.018
            ARI.T = ARI.TSM + 0.1
            ARI.X = ARIAbsUmidity(ARI.T, ARI.T, ARI.Pbatter)
            ARI.EnthJ = AirEnthal(ARI.T, ARI.X)

            ARI.J2 = ARI.EnthJ    'at TSM+.1 for J2/J1 calculations
            ' Finite-difference slope of saturated-air enthalpy over a 0.1 step, divided by
            ' moist-air Cp. The result converts the wet air-side resistance into enthalpy terms.
            ARI.M2CP = (ARI.J2 - ARI.J1) / (0.1 * dpCp)
            ARI.FAW = (ARI.M2CP) / ARI.RaW    'MODIFIED IN 1995 THIS CHANGES RESULTS BECAUSE NEW ID IS REQUIRED
            ARI.f = ARI.FAW
            '***********************SUBROUTINE TO CALCULATE THE EFFICIENCY OF STRAIGHT FINS
            Call FinEffic()
            '***********************

            ARI.RMW = ARI.RF + ARI.RT  'METAL CONDUCTION RESISTANCE
            ARI.C = (ARI.RW + ARI.RMW) / (ARI.CpARI * ARI.RaW) '      'CONDUCTANCE OF WATER AND METAL
            If ARI.IsSprayCoil <> 0 Then
                ARI.HB = ARI.h1
            Else
                ARI.HB = (ARI.T21 - ARI.TW2 + ARI.y * ARI.h1 + ARI.C * ARI.H21) / (ARI.C + ARI.y)  'ECUACION (13.14) OF ARI 410 STD
            End If

            '      'SEARCH FOR BYPASS AIR INTERCEPT OUTSIDE WET COIL

            ' ****start of calc bypass air intercept H****  ' OHHH EXACTAMENTE AQUI EMPIEZA LO DEL TUBO SECO!!
            ARI.BAGN = "PAR"
            If ARI.HB >= ARI.h1 Then    'IF HB>H1 THEN Y2 HAS CHANGED SIGN AND THE COIL IS WIRE WETTED
                ARI.BAGN = "TOT"
                Call SetAllWet()  'THESE WILL BE ALL THE VALUES IF Y2 CHANGES SIGN FOR A WIRE WETTED COIL
            Else
                'end of calc bypass air intercept
                '****end of calc bypass air intercept H****
                '****start of wet portion of coil****
                If ARI.HB < ARI.H2 Then
                    ARI.HB = ARI.H2             ' 'IF HB < H2 ALL OF WET/DRY COIL IS DRY
                    ARI.BAGN = "DRY"
                    ARI.TWB = ARI.TW1           'IF TOTALLY DRY TWB=TW1
                End If

                ARI.QTD = ARI.WA * (ARI.h1 - ARI.HB)      '        'SENSIBLE COOLING LOAD OF AIR IN DRY PORT OF COIL
                ARI.TB = ARI.T1_Entering_DryBulb - ARI.QTD / (ARI.CpARI * ARI.WA)      'BYPASS AIR TEMP
                Dim diffEnterDB_TW2, diffTB_TWB As Single
                diffEnterDB_TW2 = ARI.T1_Entering_DryBulb - ARI.TW2 'BB
                diffTB_TWB = ARI.TB - ARI.TWB 'BA

                ' The log mean needs both differences to have the same sign. Otherwise DTM becomes
                ' a tiny value, which makes ACD very large.
                If (diffEnterDB_TW2 / diffTB_TWB) <= 0 Then
                    ARI.DTM = 0.0000000001 'TOL
                Else
                    ' Differences of 20 and 10 give 10 / ln 2, about 14.43.
                    ARI.DTM = (diffEnterDB_TW2 - diffTB_TWB) / (System.Math.Log(diffEnterDB_TW2 / diffTB_TWB)) 'AVERAGE TEMP DIFFERENCE DIRECTLY TO COMPUTED DRY CONDUC PRESENTED IN  ECUACION (13.17) OF ARI 410 STD
                End If

                ARI.ACD = ARI.QTD * (ARI.RW + ARI.RaD + ARI.RMD) / ARI.DTM  'NECESSARY DRY CONDUCTANCE

                ARI.QTW = ARI.QT - ARI.QTD
                '****end of wet portion of coil****
                ARI.TS1 = ARI.T21
            End If
            Call SurfTempAtInlet()

            ARI.BAGN = "PAR"
            If ARI.HB >= ARI.h1 Then  'COIL IS WIRE WETTED
                If ARI.IsSprayCoil <> 0 Then
                    ARI.BAGN = "TOT"
                    Call SetAllWet()
                ElseIf ARI.TS1 < ARI.T21 Then
                    ARI.BAGN = "TOT"
                    Call SetAllWet()  'ACD,QTD,QTW,DTM SHOULD BE ZERO table 1.22 t21 as 70 in this case!!
                Else
                    ARI.TS1 = ARI.T21
                End If
            End If
            If ARI.IsSprayCoil = 0 AndAlso ARI.HB <= ARI.H2 + 0.001 Then
                ARI.HB = ARI.H2
                ARI.BAGN = "DRY"
            End If

labelSurfTempCalculationOutlet:

            Call SurfTemAtOutlet()

            If ARI.QTD > 0 Then ARI.HS1 = ARI.H21

            ' When the ratio is not positive the log is undefined, so ACW takes the 999999 marker
            ' instead.
            Dim hcross As Single = (ARI.HB - ARI.HS1) / (ARI.H2 - ARI.HS2)
            If hcross > 0 Then
                ARI.DHM = (ARI.HB - ARI.HS1 - (ARI.H2 - ARI.HS2)) / System.Math.Log(hcross)
                If ARI.IsSprayCoil <> 0 Then
                    ' Negated for spray coils, matching the reversed water temperature change set
                    ' at the start.
                    ARI.DHM = -ARI.DHM
                End If
                ARI.ACW = ARI.CpARI * ARI.RaW * ARI.QTW / ARI.DHM        'NECESSARY WET CONDUCTANCE
            Else
                ARI.ACW = 999999
            End If

            ' A dry coil always ends with zero wet conductance, which also overrides the 999999
            ' marker.
            If ARI.BAGN = "DRY" Then ARI.ACW = 0

            ARI.AC = ARI.ACD + ARI.ACW  '      'NECESSARY CONDUCTANCE, DRY OR WET
            ' Rows required scale with the conductance ratio: NR 4, AC 150 and AO 120 give 5.
            ARI.NrReq = ARI.NR * ARI.AC / ARI.AO
            ARI.CC = ARI.ACW / (ARI.CpARI * ARI.RaW * ARI.WA60)       'NUMBER OF CONDUCTANCE REQUIRED TO ABSORB H2-HB
            ARI.EC = System.Math.Exp(-ARI.CC)      'FRACTION OF AIR H2-HB REMOVED IN WET PORT

            ' EC equals 1 when CC is 0, for example when ACW is zero. That would divide by zero,
            ' so HES gets a marker value instead.
            If ARI.EC <> 1 Then
                ARI.HES = ARI.HB - (ARI.HB - ARI.H2) / (1 - ARI.EC)
            Else
                ARI.HES = -10000.0
            End If

labelSetAirTempAssuming04F:

            Call EffectSurfTemp()

            ARI.T2_Leaving_dry_bulb = ARI.TES + (ARI.TB - ARI.TES) * ARI.EC    'CALC OF OUTLET AIR TEM
            Call LeavingCondit()
            If ARI.IsCHC410Program <> 0 Then
                ARI.DPAJ = WetAirDP()
            Else
                If ARI.StandardCalc <> 0 Then
                    ' Blends dry and wet pressure drops by their share of the total conductance
                    ' AC.
                    ARI.DPAJ = DryAirDP() * ARI.ACD / ARI.AC + WetAirDP() * ARI.ACW / ARI.AC
                Else
                    ARI.DPAJ = WetAirDP()
                End If
            End If

            If ARI.IsSprayCoil <> 0 Then ARI.DPAJ = ARI.DPAJ * 1.3

            ARI.dpw = WaterDP()

            ARI.RC = Math.Abs(ARI.CpARI * (ARI.T1_Entering_DryBulb - ARI.T2_Leaving_dry_bulb) / (ARI.h1 - ARI.H2))
            ' The ratio is capped at 1.
            If ARI.RC > 1 Then ARI.RC = 1.0
        End With
labelWirewetSolved:

    End Sub

    ''' <summary>
    ''' Values for a fully wet coil: no dry portion, and the whole load goes to the wet part.
    ''' </summary>
    Private Sub SetAllWet()
        With ARI
            .HB = .h1
            .TWB1 = .TW2
            .QTD = 0
            .TB = .T1_Entering_DryBulb
            .TWB = .TW2
            .DTM = 0
            .ACD = 0
            .QTW = .QT
        End With

    End Sub


End Module
