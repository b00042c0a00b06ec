' Rates a finned coil in which glycol or another liquid exchanges heat with air while the air's
' moisture content stays unchanged; all inputs and results live in shared fields of ARI. calc4108
' first iterates the outlet liquid temperature against properties taken at the mean temperature,
' then keeps the largest of three tube-side correlations. It then iterates the tube wall
' temperature until the wall-viscosity correction settles, and finally derives rows required, the
' leaving air state and the pressure drops. The three GlycAt helpers load liquid properties into
' ARI through glycolARI. calc4109 runs calc4109_DO, repeating it with a recalculated cross-flow
' correction factor until that factor settles.
Partial Module COILS_ARI41067Mdl_2012

    Public Sub calc4108()

        Dim passIndex, digitIndex, stepIndex As Short
        Dim tempDiff, colburnJ, transitionJ, laminarJ, turbulentJ, totalResist, deltaIn, deltaOut As Single
        Dim wbStart, wbEnd, wbStep, prevTW2, prevWallTemp As Single

        ARI.RC = 1

        ARI.SUP1 = ARI.AO / ARI.AF / ARI.NR
        ' Free flow area of all circuits: the cross-section of one tube times the NC circuits,
        ' divided by 1000^2.
        ARI.AIX = ((ARI.DI ^ 2) * 3.1416 / 4) * ARI.NC / 1000 ^ 2

        ' Absolute inlet temperature difference between air and liquid, used only by the
        ' cross-flow effectiveness branch.
        tempDiff = Math.Abs(ARI.T1_Entering_DryBulb - ARI.TW1)

        ' A zero or negative glycol density falls back to PesoSpecif so that the later divisions
        ' by DensGlycol stay finite.
        If ARI.DensGlycol <= 0 Then ARI.DensGlycol = ARI.PesoSpecif
        ' When a flow WWI is given, WW is fixed from it here with the density known before the
        ' loop, and the loop below then solves for TW2.
        If ARI.WWI > 0 Then ARI.WW = ARI.WWI * 1000 * ARI.DensGlycol
        'check far the iteration on Tm (mean glycol temp of dry expansion coils calculations)
        prevTW2 = ARI.TW2

        ' Outlet temperature and properties depend on each other, so they are recomputed until TW2
        ' moves by less than 0.2 between passes.
        Do

            ' A nonzero GlycolTwmInp overrides the computed mean temperature; Speciale and Olio
            ' fluids keep the properties already in ARI in either branch.
            If ARI.GlycolTwmInp <> 0 Then
                ARI.TWMforFW = ARI.GlycolTwmInp
                If ARI.FluidoInt = ARI.FluidCod.Speciale _
                Or ARI.FluidoInt = ARI.FluidCod.Olio Then
                Else
                    'modif 2.1.1 nuove formule glicole SI
                    GlycAtTwmInp() 'at glycol input mean temp.
                    'modif 2.1.1 nuove formule glicole SI
                End If
            Else
                ARI.TWMforFW = (ARI.TW1 + ARI.TW2) / 2
                If ARI.FluidoInt = ARI.FluidCod.Speciale _
                Or ARI.FluidoInt = ARI.FluidCod.Olio Then
                Else
                    'modif 2.1.1 nuove formule glicole SI
                    GlycAtTMED() 'at WEATHED temperatures and assumed viscosity
                    'modif 2.1.1 nuove formule glicole SI
                End If
            End If


            If ARI.WWI > 0 Then
                ARI.DTW = ARI.QT / (ARI.WW * ARI.CpGlycol)
                ' The sign of the liquid temperature change follows the flow direction of heat:
                ' liquid hotter than the air cools down, otherwise it warms up.
                If ARI.TW1 > ARI.T1_Entering_DryBulb Then
                    ARI.TW2 = ARI.TW1 - ARI.DTW
                Else
                    ARI.TW2 = ARI.TW1 + ARI.DTW
                End If
            Else
                ' With no flow given, both liquid temperatures are inputs, so DTW is fixed and
                ' only WW is solved; TW2 does not change and the loop ends after one pass.
                ARI.DTW = Math.Abs(ARI.TW1 - ARI.TW2)
                ARI.WW = (ARI.QT / ARI.DTW) / ARI.CpGlycol
            End If

            ' Example: TW2 going from 12.0 to 12.15 ends the loop, while going to 12.3 stores 12.3
            ' and runs another pass.
            If Math.Abs(prevTW2 - ARI.TW2) < 0.2 Then
                Exit Do
            Else
                prevTW2 = ARI.TW2
            End If
        Loop

        ARI.GlycolMassVel = ARI.WW / ARI.AIX
        'glycol velocity
        ARI.VW = ARI.GlycolMassVel / ARI.DensGlycol / 1000000

        ' Reynolds and Prandtl use the bulk properties at the mean temperature; the wall viscosity
        ' enters only later through ViscRatio.
        ARI.Reynolds = 1000 * ARI.VW * ARI.DI * ARI.DensGlycol / ARI.VisGlycol
        ARI.Prandtl = ARI.CpGlycol * ARI.VisGlycol / ARI.kGlycol

        turbulentJ = 0.023 * ARI.Reynolds ^ 0.8
        transitionJ = 0.116 * (ARI.Reynolds ^ 0.666 - 125) * (1 + (ARI.DI / ARI.LS) ^ 0.666)
        laminarJ = 1.86 * (ARI.Reynolds * (ARI.DI / ARI.LS)) ^ 0.333

        ' The largest of the turbulent, transition and laminar values is kept. Example at Re =
        ' 2000 and DI/LS = 0.01: turbulent is about 10.1, transition about 3.8 times 1.05, laminar
        ' about 5.0, so the turbulent value wins.
        colburnJ = turbulentJ
        If transitionJ > colburnJ Then colburnJ = transitionJ
        If laminarJ > colburnJ Then colburnJ = laminarJ

        ARI.Colburn = colburnJ / ARI.Reynolds

        AriCoeffs()

        ' Both air-side resistances are scaled by the same surface factor before FA is taken as
        ' the reciprocal of the scaled RaD.
        ARI.RaD = ARI.RaD * ARI.SurfFactVal
        ARI.RaW = ARI.RaW * ARI.SurfFactVal

        ARI.FA = 1 / ARI.RaD

        ARI.f = ARI.FA

        FinEffic()

        ARI.RMD = ARI.RF + ARI.RT
        ' Ratio of the air capacity rate to the liquid capacity rate; the cross-flow branch
        ' recomputes it each pass with the same formula.
        ARI.RatioM = ARI.CPG * ARI.QA / (ARI.CpGlycol * ARI.WW)

        'modif 2.1.1 nuove formule glicole SI
        prevWallTemp = ARI.TWMforFW
        ' The first wall temperature guess is the mean liquid temperature, so the first pass gives
        ' a viscosity ratio of 1 unless GlycAtWallTemp changes TubeWallVisc.
        ARI.TubeWallTemp = prevWallTemp
        'modif 2.1.1 nuove formule glicole SI

        'do cycle form here ina ARI it was jumping to 345 label
        'that is 347 ELSE, 349 IF the first calculation on this iteration
        Do
            'second glycol evaluation
            'modif 2.1.1 nuove formule glicole SI
            If ARI.FluidoInt = ARI.FluidCod.Speciale _
            Or ARI.FluidoInt = ARI.FluidCod.Olio Then
            Else
                GlycAtWallTemp() ' get vis at Twm
            End If
            'modif 2.1.1 nuove formule glicole SI
            ARI.ViscRatio = (ARI.TubeWallVisc / ARI.VisGlycol) ^ 0.14

            ' The inside film coefficient comes from the Colburn factor, divided by the
            ' wall-viscosity correction and Prandtl to the 2/3 power.
            ARI.FW = ARI.Colburn * ARI.CpGlycol * ARI.GlycolMassVel / (ARI.ViscRatio * ARI.Prandtl ^ (2 / 3))
            ARI.RW = ARI.b * (1 / ARI.FW + ARI.FF)

            totalResist = ARI.RaD + ARI.RMD + ARI.RW
            ' C0 is the number of transfer units on the air side. Because QS = CPG*QA*DTA =
            ' (AO/totalResist)*DTM, the cross-flow branch can take DTM as DTA/C0.
            ARI.C0 = ARI.AO / (ARI.CPG * ARI.QA * totalResist)
            If ARI.CROSS <> 0 Then
                'cross flow coils
                ARI.RatioM = ARI.CPG * ARI.QA / (ARI.CpGlycol * ARI.WW)
                ARI.C0 = ARI.AO / (ARI.CPG * ARI.QA * totalResist)
                ' Cross-flow effectiveness E, applied to the inlet temperature difference to get
                ' the air temperature change DTA.
                ARI.E = (1 - Math.Exp(-ARI.RatioM * (1 - Math.Exp(-ARI.C0)))) / ARI.RatioM

                ARI.DTA = ARI.E * tempDiff
                ARI.DTM = ARI.DTA / ARI.C0
                ARI.QS = ARI.CPG * ARI.QA * ARI.DTA
            Else
                'modif 2.1.1 nuovi calcoli fluido scambio contro flusso puro

                ARI.DTA = ARI.QT / ((ARI.CPG) * (ARI.QA))
                ' In the pure counter- or parallel-flow branch, the air temperature change comes
                ' straight from the required duty QT, and the exchanged heat QS then follows from
                ' the log mean difference.
                ARI.T2_Leaving_dry_bulb = ARI.T1_Entering_DryBulb - ARI.DTA

                If ARI.TW1 > ARI.T1_Entering_DryBulb Then
                    ARI.T2_Leaving_dry_bulb = ARI.T1_Entering_DryBulb + ARI.DTA
                End If

                If ARI.PARALLEL <> 0 Then
                    ' Parallel flow pairs the liquid inlet with the air inlet; counterflow pairs
                    ' the liquid outlet TW2 with the air inlet.
                    deltaIn = ARI.TW1 - ARI.T1_Entering_DryBulb
                    deltaOut = ARI.TW2 - ARI.T2_Leaving_dry_bulb
                Else
                    deltaIn = ARI.TW2 - ARI.T1_Entering_DryBulb
                    deltaOut = ARI.TW1 - ARI.T2_Leaving_dry_bulb
                End If

                ' For a cooling coil both differences are negative, so they are flipped to make
                ' the log mean positive in either direction.
                If ARI.TW1 < ARI.T1_Entering_DryBulb Then deltaIn = -deltaIn : deltaOut = -deltaOut


                ' If the temperatures cross, the log mean is undefined and DTM is set to 0.
                If deltaIn <= 0 Or deltaOut <= 0 Then
                    ARI.DTM = 0
                Else
                    ' Example: deltaIn = 10 and deltaOut = 20 give (20 - 10) / ln 2, about 14.43.
                    ARI.DTM = (deltaOut - deltaIn) / Math.Log(deltaOut / deltaIn)
                End If

                ARI.QS = (ARI.AO / totalResist) * ARI.DTM

                ARI.QS = (ARI.AO / totalResist) * ARI.DTM
            End If

            If ARI.TW1 > ARI.T1_Entering_DryBulb Then
                ' The wall sits between the liquid and the air, offset from the mean liquid
                ' temperature by the liquid-side share RW/totalResist of DTM.
                ARI.TubeWallTemp = ARI.TWMforFW - (ARI.RW / totalResist) * ARI.DTM
            Else
                ARI.TubeWallTemp = ARI.TWMforFW + (ARI.RW / totalResist) * ARI.DTM
            End If


            ' The loop ends once the wall temperature moves less than 0.5 between passes; the new
            ' wall temperature feeds the next viscosity evaluation.
            If Math.Abs(ARI.TubeWallTemp - prevWallTemp) < 0.5 Then Exit Do
            prevWallTemp = ARI.TubeWallTemp
        Loop
        'enthalpy
        'rows required
        ARI.NrReq = (ARI.NR * ARI.QT) / ARI.QS

        ' The leaving air temperature is set again from the final DTA, which in the cross-flow
        ' branch comes from the converged effectiveness.
        ARI.T2_Leaving_dry_bulb = ARI.T1_Entering_DryBulb - ARI.DTA

        If ARI.TW1 > ARI.T1_Entering_DryBulb Then
            ARI.T2_Leaving_dry_bulb = ARI.T1_Entering_DryBulb + ARI.DTA
        End If

        ARI.J1 = ARI.h1
        ' The leaving air enthalpy moves by QT/WA60, downward for cooling and upward when the
        ' liquid is hotter than the air.
        ARI.J2 = ARI.J1 - ARI.QT / (ARI.WA60)

        If ARI.TW1 > ARI.T1_Entering_DryBulb Then ARI.J2 = ARI.J1 + ARI.QT / (ARI.WA60)
        'wet or dry coil

        If ARI.x1 <= 0 Then
            'dry coil
            ARI.UR2 = 0
            ARI.T2wb_Leaving_Air_Wet_Bulb = 0
        Else
            ' The moisture content stays at x1, so the relative humidity at the new dry bulb
            ' follows from the same absolute humidity.
            ARI.X = ARI.x1 / 1000
            ARI.UR2 = ARIRelHum(ARI.T2_Leaving_dry_bulb, ARI.X, ARI.Pbatter)
            ARI.x2 = ARI.x1

            ' The leaving wet bulb is searched upward from TW1 toward the leaving dry bulb until
            ' the enthalpy scaled by F4 passes J2.
            wbStart = ARI.T2_Leaving_dry_bulb 'loop start value
            wbEnd = ARI.TW1 'loop end value

            ' Each pass refines by four decimal digits. Example: with a range of 13 the steps are
            ' 1.3, 0.13, 0.013 and 0.0013, and each digit steps until the enthalpy is exceeded and
            ' then backs off one step.
            For passIndex = 1 To 5

                wbStep = (wbStart - wbEnd)

                ARI.T2wb_Leaving_Air_Wet_Bulb = wbEnd
                For digitIndex = 1 To 4

                    wbStep = wbStep / 10
                    For stepIndex = 1 To 10

                        ARI.T2wb_Leaving_Air_Wet_Bulb = ARI.T2wb_Leaving_Air_Wet_Bulb + wbStep
                        ARI.X = ARIAbsUmidity(ARI.T2_Leaving_dry_bulb, ARI.T2wb_Leaving_Air_Wet_Bulb, ARI.Pbatter)
                        ARI.EnthJ = AirEnthal(ARI.T2_Leaving_dry_bulb, ARI.X)

                        If ARI.EnthJ * ARI.F4 > ARI.J2 Then Exit For
                    Next stepIndex

                    ARI.T2wb_Leaving_Air_Wet_Bulb = ARI.T2wb_Leaving_Air_Wet_Bulb - wbStep

                Next digitIndex

                ' A result above the start point means the crossing was bracketed; otherwise the
                ' start is lowered by 10 and the wider range is searched again, up to five passes.
                If ARI.T2wb_Leaving_Air_Wet_Bulb > wbEnd Then Exit For

                If passIndex < 5 Then wbEnd = wbEnd - 10
            Next passIndex

            ' A result still equal to the start point means no bracketing was found, and an error
            ' message is set.
            If ARI.T2wb_Leaving_Air_Wet_Bulb = wbEnd Then ARI.ErMesg = " ERRORE BULBO UMIDO USCITA"
        End If

        ARI.DPAJ = DryAirDP()
        ' Circuit length: LS for each tube in a circuit plus KB for each of the connections
        ' between them, times 0.001. Example: 24 tubes over 4 circuits give 6*LS + 5*KB.
        ARI.LE = 0.001 * ((ARI.LS * ARI.RealTotNT / ARI.NC) + ARI.KB * ((ARI.RealTotNT / ARI.NC) - 1))
        ' The liquid pressure drop is computed only for a standard calculation.
        If ARI.StandardCalc <> 0 Then ARI.dpw = WaterDP()

    End Sub
    ''' <summary>
    ''' Evaluates all four liquid properties at one temperature by passing the given mean as both
    ''' the inlet and the outlet temperature to glycolARI.
    ''' </summary>
    Private Sub GlycAtTwmInp()
        'modif 2.1.1 nuove formule glicole SI
        'QUESTA Subroutine vale pure per calcola4109_DO
        ARI.glycTE = ARI.GlycolTwmInp
        ARI.glycTU = ARI.GlycolTwmInp
        ARI.glycPERC = ARI.GycolPerc
        glycolARI()
        ARI.DensGlycol = ARI.glycPS
        ARI.CpGlycol = ARI.glycCS
        ARI.kGlycol = ARI.glycCON
        ARI.VisGlycol = ARI.glycVIS
        'modif 2.1.1 nuove formule glicole SI
    End Sub
    ''' <summary>
    ''' Evaluates the liquid properties over the range from TW1 to TW2 and overwrites the bulk
    ''' values.
    ''' </summary>
    Private Sub GlycAtTMED()
        'modif 2.1.1 nuove formule glicole SI
        'QUESTA Subroutine vale pure per calcola4109_DO
        ARI.glycTE = ARI.TW1 : ARI.glycTU = ARI.TW2
        ARI.glycPERC = ARI.GycolPerc
        glycolARI()
        ARI.DensGlycol = ARI.glycPS
        ARI.CpGlycol = ARI.glycCS
        ARI.kGlycol = ARI.glycCON
        ARI.VisGlycol = ARI.glycVIS
        'modif 2.1.1 nuove formule glicole SI
    End Sub
    ''' <summary>
    ''' Only the wall viscosity is taken, so the bulk properties used for Reynolds and Prandtl are
    ''' left as they were.
    ''' </summary>
    Private Sub GlycAtWallTemp()
        'modif 2.1.1 nuove formule glicole SI
        'QUESTA Subroutine vale pure per calcola4109_DO
        ARI.glycTE = ARI.TubeWallTemp : ARI.glycTU = ARI.TubeWallTemp
        ARI.glycPERC = ARI.GycolPerc
        glycolARI()
        ARI.TubeWallVisc = ARI.glycVIS
        'modif 2.1.1 nuove formule glicole SI
    End Sub
    ''' <summary>
    ''' For cross flow, runs calc4109_DO up to five times and updates CROSS_FACTOR from the current
    ''' temperatures before each run; otherwise it runs once with a factor of 1.
    ''' </summary>
    Public Sub calc4109()
        Dim ratioP, ratioR, rootTerm, crossFactor, prevFactor, numTerm, denTerm As Single
        Dim iteration As Short

        If ARI.CROSS <> 0 Then

            ' A zero leaving dry bulb means there is no air temperature to form the ratios from,
            ' so a single run with a factor of 1 is used.
            If ARI.T2_Leaving_dry_bulb = 0 Then
                ARI.CROSS_FACTOR = 1
                calc4109_DO()
            Else
                prevFactor = 0

                For iteration = 1 To 5

                    ' The ratios read TW2 and T2_Leaving_dry_bulb fresh on each pass, so any
                    ' values calc4109_DO leaves there drive the next factor.
                    ratioP = (ARI.TW1 - ARI.TW2) / (ARI.T2_Leaving_dry_bulb - ARI.T1_Entering_DryBulb)
                    ratioR = (ARI.T2_Leaving_dry_bulb - ARI.T1_Entering_DryBulb) / (ARI.TW1 - ARI.T1_Entering_DryBulb)

                    ' A ratioP of exactly 1 would divide by zero in (ratioP - 1), so values within
                    ' 0.001 of 1 are moved to 0.999.
                    If Math.Abs(ratioP - 1) < 0.001 Then ratioP = 0.999
                    rootTerm = Math.Sqrt(ratioP ^ 2 + 1)

                    ''''''' CROSS_FACTOR = formula ARI 41067 par 4.20 a pag. 25
                    crossFactor = (1 - ratioR) / (1 - ratioP * ratioR)

                    ' A non-positive log argument has no logarithm, so the numerator is zeroed;
                    ' the 0.4 lower bound below then applies.
                    If crossFactor <= 0 Then
                        crossFactor = 0
                    Else
                        crossFactor = rootTerm * Math.Log(crossFactor) / (ratioP - 1)
                    End If

                    numTerm = 2 - ratioR * (ratioP + 1 - rootTerm)
                    denTerm = 2 - ratioR * (ratioP + 1 + rootTerm)

                    ' The fallbacks 0.6 and 0.5 replace the factor when the second logarithm is
                    ' undefined, and any computed factor is kept at 0.4 or above.
                    If denTerm = 0 Then
                        crossFactor = 0.6
                    ElseIf numTerm / denTerm <= 0 Then
                        crossFactor = 0.5
                    Else
                        crossFactor = crossFactor / Math.Log(numTerm / denTerm)
                        If crossFactor < 0.4 Then crossFactor = 0.4
                    End If

                    ARI.CROSS_FACTOR = crossFactor
                    calc4109_DO()
                    ' The loop stops once the factor changes by less than 0.002 from the previous
                    ' pass.
                    If Math.Abs(prevFactor - crossFactor) < 0.002 Then Exit For
                    prevFactor = crossFactor
                Next iteration

            End If 'T2_Leaving_dry_bulb = 0
        Else
            'parallel flow chart F-3.2 ARI 410-67
            ARI.CROSS_FACTOR = 1
            calc4109_DO()
        End If 'CROSS

    End Sub

End Module
