' Sizes a coil by searching row counts and then, within each row count, groupings of tubes in
' series, with all data passed through the shared ARI object. CoolingSectionA sets the air-side
' state that CoolingRowsCycle reads. CoolingRowsCycle and HeatingRowsCycle step NR from NR1 to
' NR2, rebuild tube totals and surfaces, and call CircuitsCoolingCycle or CircuitsHeatingCycle.
' They stop at the first row count whose CalcPower exceeds ReqPowerKcalh. ErMesg doubles as a
' status: a leading space means no error, and "OK" from CalcWithOverallDim means IA held steady.
' CoilOperationCalc wraps Nucleo in a step-halving search when ResaMax is set, and FinalData
' derives face height and VaEffect afterwards.
Partial Module COILS_ARI41067Mdl_2012

    ''' <summary>
    ''' Keeps CoilFTA minus IA constant against OverallA. For example, with OverallA 1000, CoilFTA
    ''' 1100 and IA 1000, TestA is 900, so IA becomes 900 and ErMesg stays blank, which makes the
    ''' caller repeat the row pass. A later pass with no change returns "OK". TestA is Int16, so
    ''' fractional results are rounded.
    ''' </summary>
    Sub CalcWithOverallDim()
        Dim TestA As Int16

        If ARI.CoilFTA = 0 Then TestA = ARI.IA Else TestA = ARI.OverallA - (ARI.CoilFTA - ARI.IA)
        ' Thirty spaces put ErMesg back in the "no error" state, which callers test by its first
        ' character.
        ARI.ErMesg = "                              "
        If TestA = ARI.IA Then
            ARI.ErMesg = "OK"
        Else
            ARI.IA = TestA
        End If
    End Sub

    Sub CircuitsCoolingCycle()

        ARI.CircuitSelectdByCoilHeigth = False

        For C As Short = ARI.MaxTubInSer To 1 Step -1
            ARI.CircValLoop = C
            If ARI.PrefixedCirc = 0 Then
                ' 2*Int(C/2) < C holds only for odd C. For example, C = 5 gives 4 < 5 and is
                ' skipped, while 1 is still allowed.
                If CShort(2 * Int(ARI.CircValLoop / 2)) < ARI.CircValLoop And ARI.CircValLoop > 2 Then GoTo 100

                ' Adding 0.49 rounds with exact halves going down. For example, RealTotNT 30 over
                ' 4 gives 7.99, so NC is 7.
                ARI.NC = Int(ARI.RealTotNT / ARI.CircValLoop + 0.49)
                ' The PrecCircNum test makes two loop values that yield the same NC be evaluated
                ' once; a CircValLoop of 1 is never skipped.
                If ARI.CircValLoop > 1 AndAlso (ARI.NC < ARI.MinCircNum Or ARI.NC = ARI.PrecCircNum) Then GoTo 100
            End If

            ARI.PrecCircNum = ARI.NC

            If ARI.FreoNum = 0 Then 'Cooling Water

                CalcPressDrop()
                ' The pass is accepted when glycol is used or VW is at most 2.3, and DPWmH2O from
                ' CalcPressDrop is under MaxDPW.
                If (Not ARI.IsGlycol And ARI.VW > 2.3) = False AndAlso ARI.DPWmH2O < ARI.MaxDPW Then

                    Dim c1 = False
                    ' For these CLIEN cases, a QuotB/NC of 150 or more keeps the search going.
                    ' Smaller CircValLoop values raise NC, so the ratio falls: QuotB 900 with NC 5
                    ' gives 180 and continues, while NC 8 gives 112.5 and stops.
                    If CLIEN("HH") Or CLIEN("PRIDEVIK") Then
                        If ARI.ISDLL <> 0 AndAlso ARI.ISDLLTWINCOIL = False Then
                            If (ARI.QuotB / ARI.NC) < 150 Then
                            Else
                                c1 = True
                                ARI.CircuitSelectdByCoilHeigth = True

                            End If
                        End If

                    End If

                    ' Leaving here keeps NC at the accepted value.
                    If c1 = False Then

                        Exit Sub
                    End If
                End If
            Else
                FreonTubeSideParms()
                EvaporatorPower()
                If (ARI.CalcPower = 0 And ARI.PrefixedCirc > 0) And Not ARI.ResaMax Then ARI.ErMesg = "circuits" : Exit Sub
                PrintInfoLine()

                If (ARI.CalcPower < ARI.PrecPower And ARI.DtPrec < 2) Then
                    Exit For
                Else
                    ARI.BestCircuit = ARI.NC
                    ARI.PrecPower = ARI.CalcPower : ARI.DtPrec = ARI.DeltaTDrop

                End If

            End If
100:
            If ARI.PrefixedCirc <> 0 Then Exit For

        Next
    End Sub

    ''' <summary>
    ''' Heating counterpart of the cooling search. Here a negative PrefixedCirc also applies the
    ''' filters, steam adds a rejection rule, the DeltaTDrop limit is 3, and a water pass ends the
    ''' search only through the pressure-drop test at label 110.
    ''' </summary>
    Sub CircuitsHeatingCycle()

        For C As Short = ARI.MaxTubInSer To 1 Step -1
            ARI.CircValLoop = C

            If ARI.PrefixedCirc <= 0 Then
                If CShort(2 * Int(ARI.CircValLoop / 2)) < ARI.CircValLoop And ARI.CircValLoop > 2 Then GoTo 100

                ARI.NC = Int(ARI.RealTotNT / ARI.CircValLoop + 0.49)
                ' For steam, a QW*LiqDensity/(TubeSection*NC*GasDensity) ratio above 15 rejects
                ' this NC; a ratio of 20, for example, is skipped.
                If (((ARI.FreoNum = ARI.FreoCod.Steam) And ((ARI.QW * ARI.LiqDensity) / (ARI.TubeSection * ARI.NC * ARI.GasDensity)) > 15 _
                Or ARI.NC < ARI.MinCircNum) Or ARI.NC = ARI.PrecCircNum) And ARI.CircValLoop > 1 Then

                    GoTo 100
                End If
            End If

            ARI.PrecCircNum = ARI.NC
            If ARI.FreoNum = 0 Then
                CalcPressDrop()
                ' Only water passes meeting the velocity condition reach the MaxDPW exit at label
                ' 110; others continue unless PrefixedCirc is nonzero.
                If (Not ARI.IsGlycol And ARI.VW > 2.3) = False Then GoTo 110
                GoTo 100
            Else
                FreonTubeSideParms()
                CondenserPower()
                PrintInfoLine()
                If (ARI.CalcPower < ARI.PrecPower And ARI.DtPrec < 3) Then
                    Exit For
                Else
                    ARI.BestCircuit = ARI.NC
                    ARI.PrecPower = ARI.CalcPower : ARI.DtPrec = ARI.DeltaTDrop
                    GoTo 100
                End If
            End If

110:
            If ARI.DPWmH2O < ARI.MaxDPW Then Exit For
100:
            If ARI.PrefixedCirc <> 0 Then Exit For
        Next
    End Sub


    ''' <summary>
    ''' With ResaMax set, searches for the ReqPowerKcalh that Nucleo reproduces within 0.1%. The
    ''' starting guess is half the air-side capacity, and the enthalpy of inlet air against TE at
    ''' zero humidity is used when T1 exceeds TE.
    ''' </summary>
    Sub CoilOperationCalc()

        If ARI.ResaMax Then

            Dim EntDifference As Single = (Math.Abs(ARI.TE - ARI.T1_Entering_DryBulb) * 1.225 * ARI.CpAriaUmid_kcal * ARI.StdMCH / 2)
            If ARI.TE - ARI.T1_Entering_DryBulb < 0 Then
                EntDifference =
                    ((Enthalpy_Val_kcal(ARI.T1_Entering_DryBulb, ARI.UmidRel1 * 0.01, ARI.PRESS_Ata) - Enthalpy_Val_kcal(ARI.TE, 0, ARI.PRESS_Ata)) * 1.225 * ARI.StdMCH / 2)

            End If

            ' Each of the 20 outer rounds halves stepQ, so the total shift stays below
            ' EntDifference. For example, starting at 10000, the moves are 5000, 2500, 1250, and
            ' so on.
            Dim stepQ = EntDifference / 2
            Dim PrecCalcPower As Single = 0
            For q As Short = 1 To 20
                Dim found = False
                ' Up to 10 Nucleo calls run until two consecutive CalcPower values agree within
                ' 0.1% of the request.
                For cnt As Short = 1 To 10

                    ARI.ReqPowerKcalh = EntDifference : Nucleo()
                    If Math.Abs(PrecCalcPower - ARI.CalcPower) < (ARI.ReqPowerKcalh * 0.001) Then found = True : Exit For
                    PrecCalcPower = ARI.CalcPower
                Next
                If Math.Abs(ARI.CalcPower - ARI.ReqPowerKcalh) < (ARI.ReqPowerKcalh * 0.001) Then
                    Exit For
                Else
                    ' If Nucleo never settled, the request is lowered. Otherwise it moves toward
                    ' the side CalcPower fell on.
                    If found = False Then
                        EntDifference -= stepQ
                    Else
                        If ARI.CalcPower < ARI.ReqPowerKcalh Then
                            EntDifference -= stepQ
                        Else
                            EntDifference += stepQ
                        End If
                    End If

                    stepQ = stepQ * 0.5

                End If
            Next
        Else

            Nucleo() ' First estimation of operating conditions
            If Left(ARI.ErMesg, 1) <> " " Then Exit Sub
        End If

    End Sub

    Sub CoolingRowsCycle()
        '---------------------------------------------------------------- CoolingVariable Rows
        Dim LR As Single

        ' LR is Single, so NR steps by 1. An NR of 0 means one row with HalfRow set to -1.
        For LR = ARI.NR1 To ARI.NR2
            ARI.NR = LR
            ARI.HalfRow = 0
            If ARI.NR = 0 Then ARI.NR = 1 : ARI.HalfRow = -1
            Dim Loop1 As Short = 0
            Do
                ' The Do loop repeats only when CalcWithOverallDim changes IA, and this counter
                ' caps those repeats at 20.
                Loop1 += 1 : If Loop1 > 20 Then ARI.ErMesg = "coil calculation not possible: change data" : Exit Sub

                ARI.CalcPower = 0
                ARI.RealTotNT = ARI.NT * ARI.NR - ARI.MissingTubes

                HalfRow()
                If ARI.FreoNum > 0 Then ARI.DeltaTEnt = ARI.TempDiffer
                CalcFaceParms()

                ARI.SupIntern = ARI.SurfOfOneTube * ARI.RealTotNT
                ARI.TotEquivLen = ARI.RealTotNT * (ARI.IA / 1000 + ARI.BendEquLen)
                ' FrazTrattata = 1 - exp(-SupIntern*HfExternal/AirG0); an exponent of 1 gives
                ' 0.632.
                ARI.FrazTrattata = 1.0 - ((Math.Exp(-ARI.SupIntern * ARI.HfExternal / ARI.AirG0)))
                ARI.AriCycles = 0
Start_IterativeFormule:
                If Not ARI.IsWithRcFix Then
                    CalcValsFromRC()
                    If Left(ARI.ErMesg, 1) <> " " Then GoTo l_out
                End If

                CalcMoreValsFromRC()
                If ARI.PARALLEL Then ARI.DU = ARI.T1_Entering_DryBulb - ARI.ReqPowerKcalh / ARI.AirGC - ARI.TU Else ARI.DU = ARI.TempDiffer - ARI.ReqPowerKcalh / ARI.AirGC
                ' A negative DU means the request exceeds what the temperature difference allows,
                ' so the rest of this row count is skipped.
                If ARI.DU < 0 Then GoTo l_out

                ARI.MaxPossibPower = 1 / (ARI.FoulingFac + 1 / ARI.HRExternal) * ARI.SupIntern
                If ARI.DeltaTEnt <= 0 Then ARI.DeltaTEnt = 0.0000000001
                ' Within 0.1%, the arithmetic difference replaces the log mean to avoid 0/0. For
                ' example, DeltaTEnt 10 and DU 4 give 6/ln(2.5), about 6.55.
                If Math.Abs((ARI.DeltaTEnt - ARI.DU) / ARI.DU) < 0.001 Then
                    ARI.MaxPossibPower *= ARI.DeltaTEnt
                Else ' Equation NT003
                    ARI.MaxPossibPower = ARI.MaxPossibPower * (ARI.DeltaTEnt - ARI.DU) / Math.Log(ARI.DeltaTEnt / ARI.DU)
                End If

                ' Row counts whose bound is below ReqPowerKcalh/1.2 are skipped unless ExecAriCalc
                ' or ResaMax is set.
                If ARI.ExecAriCalc = 0 AndAlso ARI.ResaMax = 0 AndAlso ARI.MaxPossibPower < (ARI.ReqPowerKcalh / 1.2) Then GoTo l_out

                PrelimCoolingCircNum()
                CircuitsCoolingCycle()
                If Left(ARI.ErMesg, 1) <> " " Then Exit Sub

                If ARI.FreoNum > 0 Then
                    ARI.NC = ARI.BestCircuit
                    FreonTubeSideParms()
                    EvaporatorPower()
                    PrintInfoLine()
                Else
                    InternalCoeff()
                    ARI.GlobalU = 1 / (ARI.FoulingFac + 1 / ARI.HRExternal + 1 / ARI.Hinternal)
                    ' This swaps the outer-only coefficient built into MaxPossibPower for GlobalU.
                    ' With equal outer and inner resistances, the power halves.
                    ARI.CalcPower = ARI.MaxPossibPower * ARI.GlobalU * (ARI.FoulingFac + 1 / ARI.HRExternal)
                    CrossFlowPower()
                    PrintInfoLine()
                End If

                If ARI.ExecAriCalc = 0 Then GoTo l_out

                ARI.AriCycles += 1
                AriCalc()
                If ARI.PressedKey = 10 Then LOCALSMsg() : ARI.ErMesg = "*" & ARI.ErMesg : Exit Sub

                ' After AriCalc, power is scaled by NR/NrReq.
                ARI.CalcPower = ARI.NR / ARI.NrReq * ARI.ReqPowerKcalh
                ' With an air-off target, for up to 5 cycles, the request is scaled by target drop
                ' over actual drop. For example, T1 27, target 15 and actual 17 give a factor of
                ' 1.2.
                If (ARI.IsWithAirOffTemp = True AndAlso ARI.AriCycles <= 5 AndAlso Math.Abs(ARI.T2_Leaving_dry_bulb - ARI.AirT2) > 0.02) Then ARI.ReqPowerKcalh = ARI.ReqPowerKcalh * (ARI.T1_Entering_DryBulb - ARI.AirT2) / (ARI.T1_Entering_DryBulb - ARI.T2_Leaving_dry_bulb) : GoTo Start_IterativeFormule

l_out:
                If ARI.Overall AndAlso Left(ARI.ErMesg, 1) = " " Then
                    CalcWithOverallDim()
                    If Left(ARI.ErMesg, 2) <> "OK" Then Continue Do
                    ARI.ErMesg = "                              "
                End If
                Exit Do
            Loop


            ' The first row count exceeding the request ends the search with NR left there.
            If ARI.CalcPower > ARI.ReqPowerKcalh Then GoTo l_end

        Next LR
l_end:
    End Sub


    Sub CoolingSectionA()
        '---------------------------------------------------------------- CoolingVariable data preinizialization
        ARI.QW = Math.Abs(ARI.QW)
        ARI.IsWithAirOffTemp = 0
        ARI.AirT2 = Utils.DecP(ARI.Dati.t2)
        ' The leaving temperature becomes the target only when t2 is given and UR2, TBU2 and J2
        ' are all zero.
        If Utils.DecP(ARI.Dati.t2) <> 0 And Utils.DecP(ARI.Dati.UR2) = 0 And Utils.DecP(ARI.Dati.TBU2) = 0 And Utils.DecP(ARI.Dati.J2) = 0 Then ARI.IsWithAirOffTemp = True
        ARI.AirEntalpy1 = Enthalpy_Val_kcal(ARI.T1_Entering_DryBulb, ARI.UmidRel1 * 0.01, ARI.PRESS_Ata)
        ARI.IsWithRcFix = 0
        If Utils.DecP(ARI.Dati.RC) > 0 Then ARI.IsWithRcFix = True
        ARI.AirG0 = ARI.StdMCH * 1.225 * ARI.CpAriaUmid_kcal
        ' With both a target and a fixed RC, the request is set to the air-side drop divided by
        ' RC.
        If (ARI.IsWithAirOffTemp And ARI.IsWithRcFix) Then ARI.ReqPowerKcalh = ARI.AirG0 * (ARI.T1_Entering_DryBulb - ARI.AirT2) / ARI.RC
        ARI.AirG = ARI.StdMCH * 1.225
        If ARI.PARALLEL Then ARI.DeltaTEnt = ARI.T1_Entering_DryBulb - ARI.TE Else ARI.DeltaTEnt = ARI.T1_Entering_DryBulb - ARI.TU
        If ARI.FreoNum > 0 Then ARI.TempDiffer = ARI.T1_Entering_DryBulb - ARI.FluidSaturTempAtDewPoint Else ARI.TempDiffer = ARI.T1_Entering_DryBulb - ARI.TE
        ' With MinCircNum at zero, only duplicate NC values are filtered in the cooling search.
        ARI.MinCircNum = 0
    End Sub
    ''' <summary>
    ''' Heating counterpart of CoolingRowsCycle. It builds DTM directly into MaxPossibPower and has
    ''' no air-off iteration.
    ''' </summary>
    Sub HeatingRowsCycle()
        '---------------------------------------------------------------- HeatingVariable Rows
        Dim LR As Single

        For LR = ARI.NR1 To ARI.NR2
            ARI.NR = LR
            ARI.HalfRow = 0
            If ARI.NR = 0 Then ARI.NR = 1 : ARI.HalfRow = -1
            Dim Loop1 As Short = 0
            Do
                Loop1 += 1 : If Loop1 > 20 Then ARI.ErMesg = "coil calculation not possible: change data" : Exit Sub

                ARI.RealTotNT = ARI.NR * ARI.NT - ARI.MissingTubes

                HalfRow()
                CalcFaceParms()
                ARI.SupIntern = ARI.SurfOfOneTube * ARI.RealTotNT
                ARI.MaxPossibPower = 1 / (ARI.FoulingFac + 1 / ARI.HfExternal) * ARI.DTM * ARI.SupIntern

                ARI.TotEquivLen = ARI.RealTotNT * (ARI.IA / 1000 + ARI.BendEquLen)
                ARI.CalcPower = 0
                If ARI.ExecAriCalc = 0 AndAlso ARI.ResaMax = 0 AndAlso (ARI.MaxPossibPower < (ARI.ReqPowerKcalh / 1.2)) Then GoTo next_opt
                PrelimHeatingCircNum()
                CircuitsHeatingCycle()
                Dim TmpCROSS As Short = ARI.CROSS
                ARI.CalculationMadeInCrossFlow = False
                If ARI.FreoNum > 0 Then
                    If ARI.CalcPower = -1 Then GoTo next_opt
                    ARI.NC = ARI.BestCircuit
                    FreonTubeSideParms()
                    CondenserPower()
                    PrintInfoLine()
                Else
                    If CLIEN("HH") Then
                        If Val(ARI.Dati.CROSS) <= 0 Then
                            If ((ARI.TubePitch * ARI.NT) / ARI.NC) < 150 Then
                            Else
                                ARI.CROSS = -1
                                ARI.CalculationMadeInCrossFlow = True
                            End If
                        End If
                    End If
                    InternalCoeff()
                    ARI.GlobalU = 1 / (ARI.FoulingFac + 1 / ARI.HfExternal + 1 / ARI.Hinternal)
                    ARI.CalcPower = ARI.MaxPossibPower * ARI.GlobalU * (ARI.FoulingFac + 1 / ARI.HfExternal)
                    CrossFlowPower()
                    PrintInfoLine()
                End If

                If ARI.ExecAriCalc <> 0 Then
                    AriCalc() : If ARI.PressedKey = 10 Then LOCALSMsg() : ARI.ErMesg = "*" & ARI.ErMesg : Exit Sub
                    ARI.CalcPower = ARI.NR / ARI.NrReq * ARI.ReqPowerKcalh
                End If
                ARI.CROSS = TmpCROSS
next_opt:

                ' Unlike the cooling loop, the overall-dimension check runs whatever ErMesg holds.
                If ARI.Overall Then
                    CalcWithOverallDim()
                    If Left(ARI.ErMesg, 2) <> "OK" Then Continue Do
                    ARI.ErMesg = "                              "
                End If
                Exit Do
            Loop


            If ARI.CalcPower > ARI.ReqPowerKcalh Then GoTo l_end

        Next LR
l_end:
    End Sub
    Sub FinalData()

        If ARI.IsGeomSpec Then
            ARI.EffectiveFaceHi = ARI.QuotB
        Else
            If ARI.NR = 1 Then
                ' Takes NT times the number in characters 2–3 of the trimmed PASSO. For example,
                ' "P60-27" with NT 10 gives 600, plus 15 gives 615.
                ARI.EffectiveFaceHi = ARI.NT * Val(Mid(Trim(ARI.PASSO), 2, 2))
                If Trim(ARI.PASSO) = "P60-27" Then ARI.EffectiveFaceHi += 15
                ' For example, ActualAirMCH 3600, IA 1000 and face height 500 give 1/1000/500*1e6
                ' = 2.
                ARI.VaEffect = (ARI.ActualAirMCH / 3600) / ARI.IA / ARI.EffectiveFaceHi * 1000000
            Else
                ARI.EffectiveFaceHi = ARI.QuotB
            End If
        End If

        If ARI.Overall Then ARI.VaEffect = (ARI.ActualAirMCH / 3600) / ARI.IA / ARI.EffectiveFaceHi * 1000000
    End Sub

End Module
