Partial Module COILS_ARI41067Mdl_2012

#Region "WATER AND DRY AIR ARI CALCULATION SECOND PARTIAL"
'************************************* AIR CALCULATION DO LOOP
    Sub calc4105_DO()
        ARI.RC = 1.0!
        ARI.J1 = ARI.h1
        If ARI.IsSteamCoil Then
            ' Steam takes tiny nonzero values, so later divisions by WW and DTW stay finite.
            ARI.DTW = 1.0E-03
            ARI.WW = 1.0E-03
        Else
            'water variation or flow
            If ARI.WWI > 0.0 Then
                ARI.WW = ARI.WWI * 1000.0
                ARI.DTW = ARI.QT / ARI.WW / ARI.F4
                If ARI.T1_Entering_DryBulb < ARI.TW1 Then
                    ARI.TW2 = ARI.TW1 - ARI.DTW
                Else
                    ARI.TW2 = ARI.TW1 + ARI.DTW
                End If
            Else
                ' TW1 and TW2 must differ, or the flow division below has a zero divisor.
                ARI.DTW = Math.Abs(ARI.TW1 - ARI.TW2)
                ARI.WW = ARI.QT / ARI.DTW / ARI.F4
            End If
        End If

        Dim i As Short
        Dim j As Short

        Dim Dbeq As Single
        Dim Brack As Single
        Dim TM As Single
        Dim TS As Single
        Dim A As Single
        Dim SS As Single
        Dim S As Single

        Dbeq = (ARI.DI ^ 2) * 3.1416 / 4.0!  ' inside tube cross-section area
        ' AIX uses NC as it stands here, before catalogue mode replaces NC below.
        ARI.AIX = Dbeq * ARI.NC / 1000000.0!
        If ARI.CATALOGO Then
            ARI.VW = 1.2192 'velocity is forced
            ' In catalogue mode velocity is fixed, and the circuit count follows from the flow.
            ARI.NC = ARI.WW / Dbeq / ARI.VW
        Else
            If ARI.FreoNum = 0.0 Then
                ARI.VW = ARI.WW / Dbeq / ARI.NC
            Else
                ARI.VW = ARI.GasVelocity
            End If
        End If

        ARI.TWm = (ARI.TW1 + ARI.TW2) / 2.0
        '
        ARI.SUP1 = (ARI.AO / ARI.AF) / ARI.NR  'air crosssection over number of rows
        ARI.LE = 0.001 * (ARI.LS * ARI.RealTotNT / ARI.NC + ARI.KB * (ARI.RealTotNT / ARI.NC - 1.0!)) 'coil's depth

        'ARI RAD RAW FIN EFFICENCY RT CORRECTION FACTOR
        AriCoeffs()

        'By surface fact
        ARI.RaD = ARI.RaD * ARI.SurfFactVal / ARI.CROSS_FACTOR
        ARI.RaW = ARI.RaW * ARI.SurfFactVal / ARI.CROSS_FACTOR

        ARI.FA = 1.0! / ARI.RaD

        ARI.f = ARI.FA

        COILS_FinEffic.FinEffic()

        ARI.RMD = ARI.RF + ARI.RT
        ARI.RatioM = ARI.CPG * ARI.QA / (ARI.F4 * ARI.WW)

        '4- Find the external heat transfer coefficient, Bi, (equation 22)
        '5- Find the internal heat transfer coefficient, hi, (equation 24) 'ari.FW
        '6- Find the wall resistance at the inside, rw (equation 26) 'ariDataTyp.RW
        S = 4209.15 * (ARI.VW ^ 0.8) / (ARI.DI ^ 0.2) 'SWM factor or inside heat transfer coeff.

        SS = 1.0! / S
        ARI.DTA = ARI.QT / (ARI.CPG * ARI.QA)
        ARI.T2_Leaving_dry_bulb = ARI.T1_Entering_DryBulb - ARI.DTA 'tentative final air temperature

        If ARI.TW1 > ARI.T1_Entering_DryBulb Then
            'Cooling
            ARI.T2_Leaving_dry_bulb = ARI.T1_Entering_DryBulb + ARI.DTA 'tentative final air temperature
        End If

        ARI.DTW = ARI.QT / (ARI.F4 * ARI.WW) 'water temperature difference

        TM = ARI.TW1 + ARI.DTW / 2.0
        If ARI.T1_Entering_DryBulb < ARI.TW1 Then
            'Cooling
            TM = ARI.TW1 - ARI.DTW / 2.0
        End If

        ARI.TWm = TM
        'Equation from page 2.13, Equation 23
        ARI.FW = S * (1.352 + 0.0198 * ARI.TWm)

        'input inside HE
        If ARI.HiInput > 0.0 Then
            ARI.FW = ARI.HiInput
        Else
            If ARI.IsSteamCoil Then
                ARI.FW = 6000.0
            End If
        End If
        '=== Coil
        ARI.RW = ARI.b * (1.0! / ARI.FW + ARI.FF)

        Brack = ARI.RaD + ARI.RMD + ARI.RW
        TS = Math.Abs(ARI.T1_Entering_DryBulb - ARI.TW1)
        ' C0 is the number of transfer units on the air side.
        ARI.C0 = (ARI.AO / (ARI.CPG * ARI.QA * Brack))

        'The effectiveness is an important design parameter resulting from heat transfer. It is defined as the ratio between the actual heat transfer rate and the maximum possible heat transfer rate. When the output of one fluid stream (hot or cold) is specified rather than their inlet temperatures, the equations follow:  
        'E = En / EnMax
        'E = Qr / Max
        'Qa = c.Cpa(Ta2 - Ta1)
        'Qw = c.Cpw(Tw2 - Tw1)

        If ARI.IsSteamCoil Then
            ' For steam the capacity ratio is taken as zero, so only NTU matters.
            ARI.E = 1.0 - Math.Exp(-ARI.C0)
        Else
            Select Case ARI.NR
                Case 1.0
                    ARI.E = (1.0 - Math.Exp(-ARI.RatioM * (1.0 - Math.Exp(-ARI.C0)))) / ARI.RatioM
                Case 2.0
                    ARI.E = Math.Exp(-ARI.C0 / 2.0)
                    Dim G1 As Single
                    Dim GM1 As Single
                    Dim GM As Single
                    Dim GmL As Single
                    G1 = Math.Exp(ARI.RatioM * (1.0! - ARI.E))
                    GM1 = 1.0 / G1
                    GM = (G1 + GM1) / 2.0
                    GmL = (G1 - GM1) / 2.0
                    ARI.E = (1.0! - GM1 / (GM + ARI.E * GmL)) / ARI.RatioM
                Case Else
                    ' A RatioM of exactly 1 makes this numerator and denominator both zero.
                    ARI.E = Math.Exp(-ARI.C0 * (1.0! - ARI.RatioM))
                    ARI.E = (1.0! - ARI.E) / (1.0! - ARI.RatioM * ARI.E)
            End Select
        End If

        ARI.QS = ARI.CPG * ARI.QA * ARI.E * TS

        With ARI
            ' Cross flow on a non-steam coil without a forced inside coefficient uses the
            ' water-based effectiveness form and skips the LMTD path.
            If (.HiInput <= 0.0 And .CROSS And Not .IsSteamCoil) Then
                Dim MM As Single
                Dim BB As Single
                Dim E2 As Single
                MM = .CPG * .QA / (.WW * .F4)
                BB = .AO / (.CPG * .QA * Brack)

                E2 = 1.0! - Math.Exp(-MM * (1.0! - Math.Exp(-BB)))
                .QS = .WW * .F4 * E2 * TS

            Else
                Dim DT2 As Single
                Dim DT1 As Single

                'Same fluid and air flowing convection
                If ARI.T1_Entering_DryBulb > ARI.TW1 Then
                    If ARI.PARALLEL Then
                        DT1 = ARI.T1_Entering_DryBulb - ARI.TW1
                        DT2 = ARI.T2_Leaving_dry_bulb - ARI.TW2
                    Else
                        DT1 = ARI.T1_Entering_DryBulb - ARI.TW2
                        DT2 = ARI.T2_Leaving_dry_bulb - ARI.TW1
                    End If
                Else
                    If ARI.PARALLEL Then
                        DT1 = ARI.TW1 - ARI.T1_Entering_DryBulb
                        DT2 = ARI.TW2 - ARI.T2_Leaving_dry_bulb
                    Else
                        DT1 = ARI.TW1 - ARI.T2_Leaving_dry_bulb
                        DT2 = ARI.TW2 - ARI.T1_Entering_DryBulb
                    End If
                End If

                If DT1 <= 0.0 Or DT2 <= 0.0 Then
                    ' QS is kept nonzero because NrReq divides by it.
                    ARI.QS = 0.000001
                Else
                    ' Near-equal differences make the log mean 0/0, so the arithmetic mean is
                    ' used. Example: DT1 20 and DT2 10 give 10 / ln 2 = 14.43.
                    If Math.Abs(DT1 - DT2) < 0.2 Then
                        A = (DT1 + DT2) / 2.0
                    Else
                        A = (DT1 - DT2) / Math.Log(DT1 / DT2)
                    End If

                    ARI.QS = (ARI.AO * A / Brack)
                End If
            End If
        End With

        'New Nr required calc
        ARI.NrReq = (ARI.NR * ARI.QT) / ARI.QS

        ARI.RW = ARI.b * (1.0! / ARI.FW + ARI.FF)

        ARI.J2 = ARI.J1 - ARI.QT / ARI.WA60

        If ARI.TW1 > ARI.T1_Entering_DryBulb Then
            ARI.J2 = ARI.J1 + ARI.QT / ARI.WA60
        End If

        ' Without entering humidity, leaving RH and wet-bulb are reported as zero.
        If ARI.x1 <= 0.0 Then
            ARI.UR2 = 0.0
            ARI.T2wb_Leaving_Air_Wet_Bulb = 0.0
        Else
            'leaving relative humidity
            ARI.X = ARI.x1 / 1000.0
            ARI.UR2 = ARIRelHum(ARI.T2_Leaving_dry_bulb, ARI.X, ARI.Pbatter) 'get leaving air relative humidity used for warm up
            ARI.x2 = ARI.x1

            TS = ARI.T2_Leaving_dry_bulb
            TM = 5.0
            If TM > ARI.TW2 Then
                TM = ARI.TW2
            End If
            If TM > ARI.TW1 Then
                TM = ARI.TW1
            End If
            If TM > ARI.T2_Leaving_dry_bulb Then
                TM = ARI.T2_Leaving_dry_bulb
            End If
            If TM > ARI.T1_Entering_DryBulb Then
                TM = ARI.T1_Entering_DryBulb
            End If
            ' The search starts 2 K below the lowest of 5 and the four temperatures.
            TM = TM - 2.0
            A = TS - TM
            ARI.T2wb_Leaving_Air_Wet_Bulb = TM

            For i = 1 To 4
                ' Four passes refine the step by tenths. For a 27 K span the steps are 2.7, 0.27,
                ' 0.027 and 0.0027.
                A = A / 10.0!
                For j = 1 To 10
                    ARI.T2wb_Leaving_Air_Wet_Bulb = ARI.T2wb_Leaving_Air_Wet_Bulb + A

                    ARI.X = ARIAbsUmidity(ARI.T2_Leaving_dry_bulb, ARI.T2wb_Leaving_Air_Wet_Bulb, ARI.Pbatter)
                    ARI.EnthJ = AirEnthal(ARI.T2_Leaving_dry_bulb, ARI.X)

                    ' The step that overshoots the target enthalpy is undone, and the next finer
                    ' pass resumes from there.
                    If ARI.EnthJ * ARI.F4 > ARI.J2 Then
                        ARI.T2wb_Leaving_Air_Wet_Bulb = ARI.T2wb_Leaving_Air_Wet_Bulb - A
                        Exit For
                    End If
                Next
            Next

            ' If the wet-bulb never moved from the start, no step was accepted, and an error
            ' message is set.
            If ARI.T2wb_Leaving_Air_Wet_Bulb = TM Then
                ARI.ErMesg = "ERRORE BULBO UMIDO USCITA"
            End If
        End If

        ARI.DPAJ = DryAirDP()
        ARI.dpw = WaterDP()

    End Sub

    Sub calc4106()
        If ARI.CROSS Then

            ' A zero or NaN leaving temperature means no usable result yet, so one uncorrected
            ' pass runs.
            If ARI.T2_Leaving_dry_bulb = 0.0 Or Single.IsNaN(ARI.T2_Leaving_dry_bulb) Then
                ARI.CROSS_FACTOR = 1.0
                calc4106_DO()
                Exit Sub
            End If

            Dim b As Single
            Dim a As Single
            Dim gamma As Single
            Dim BB As Single
            Dim k1 As Single
            Dim z As Single
            Dim y As Single
            Dim CC As Short

            k1 = 0.0
            ' At most five passes. Each pass feeds the last factor into calc4106_DO and stops once
            ' the factor moves less than 0.002.
            For CC = 1 To 5

                ' a and b divide by the air and water temperature spans, so the guard above is
                ' needed whenever the previous pass left no leaving temperature.
                a = (ARI.TW1 - ARI.TW2) / (ARI.T2_Leaving_dry_bulb - ARI.T1_Entering_DryBulb)
                b = (ARI.T2_Leaving_dry_bulb - ARI.T1_Entering_DryBulb) / (ARI.TW1 - ARI.T1_Entering_DryBulb)
                'CROSS FLOW
                If Math.Abs(a - 1.0!) < 0.001 Then a = 0.999
                gamma = Math.Sqrt(((a ^ 2) + 1.0!))
                BB = (1.0! - b) / (1.0! - a * b)

                ' The log needs a positive argument, so a non-positive ratio gives a zero factor.
                If BB <= 0.0! Then
                    BB = 0.0
                Else
                    BB = gamma * Math.Log(BB) / (a - 1.0!)
                End If

                z = 2.0! - b * (a + 1.0! - gamma)
                y = 2.0! - b * (a + 1.0! + gamma)

                ' A zero y would divide by zero in z / y, so a fixed factor is used instead.
                If y = 0.0 Then
                    BB = 0.6 'give a good value to k1
                Else

                    ' A non-positive z / y has no logarithm, so the factor is fixed at 0.5.
                    If z / y <= 0.0 Then
                        BB = 5.0E-01
                    Else
                        BB = BB / Math.Log(z / y)
                        If BB < 0.4 Then BB = 0.4
                    End If
                End If

                ARI.CROSS_FACTOR = BB
                calc4106_DO()
                If Math.Abs(k1 - BB) < 0.002 Then Exit For
                k1 = BB
            Next

        Else
            ARI.CROSS_FACTOR = 1.0
            calc4106_DO()
        End If

    End Sub

#End Region

End Module
