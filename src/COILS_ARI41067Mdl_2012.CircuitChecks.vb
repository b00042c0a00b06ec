' Sizes and checks the tube-side circuiting of a coil, keeping every input and result in the
' shared ARI record. PrelimHeatingCircNum takes a preset circuit count directly, or calls
' MinCircuitNum for a lower bound and resets the search fields. FreonTubeSideParms turns flow per
' circuit into velocities, Reynolds numbers and a pressure drop, and HeatingDTM gives the mean
' temperature difference. ChechCircuits and ChechVelocity flag layouts and speeds out of range,
' and ConclusiveSection labels the duty and finishes the reported results. Each routine depends on
' ARI fields set by earlier calls.
Imports System.Math

Partial Module COILS_ARI41067Mdl_2012

    Public Sub PrelimHeatingCircNum()

        ' For steam without PosizVap 6 and no count in NCI, each tube is its own circuit (NT*NR,
        ' or RealTotNT with half rows), and that count is then treated as preset.
        If ARI.FreoNum = ARI.FreoCod.Steam And ARI.PosizVap <> 6 And DecP(ARI.Dati.NCI) = 0 Then
            ARI.NC = ARI.NT * ARI.NR
            If ARI.HalfRow <> 0 Then ARI.NC = ARI.RealTotNT
            ARI.PrefixedCirc = ARI.NC
        End If


        ' A preset below 1 is a fraction of all tubes: NT=10, NR=4, 0.25 gives Int(40*0.25+0.5)=10
        ' circuits; 1 or more is the count itself, and no search follows.
        If ARI.PrefixedCirc > 0 Then
            ARI.MaxTubInSer = 1
            If ARI.PrefixedCirc < 1 Then
                ARI.NC = Int(ARI.NT * ARI.NR * ARI.PrefixedCirc + 0.5)
                ARI.BestCircuit = ARI.NC
            Else
                ARI.NC = ARI.PrefixedCirc
                ARI.BestCircuit = ARI.NC
            End If
            Exit Sub
        End If

        ' CalcPower -1 and the zeroed Prec fields mark that no trial has run yet.
        MinCircuitNum()

        ARI.BestCircuit = 1
        ARI.PrecPower = 0
        ARI.CalcPower = -1
        ARI.DtPrec = 0
        ' Tubes in series round up via +0.99: 40 tubes over 3 circuits gives Int(13.33+0.99)=14.
        If ARI.MinCircNum <= 1 Then ARI.MaxTubInSer = ARI.RealTotNT _
                Else ARI.MaxTubInSer = Int(ARI.RealTotNT / ARI.MinCircNum + 0.99)
        ARI.PrecCircNum = 0

    End Sub

    Public Sub PrelimDefs()

        ARI.revisinput = 0
        ARI.revisione = 0

        GetTubFinCodes()

    End Sub

    Public Sub FreonTubeSideParms()
        Dim SQATT As Single

        ' SQATT is one tube section per circuit, so VW is the velocity in each tube.
        SQATT = ARI.TubeSection * ARI.NC
        If ARI.HeatOrCool = 2 Then
            ARI.FreonPX = 425 * ARI.FreonDJ / (ARI.NT * ARI.IA * 0.001)
        End If
        ARI.evapoXK = ARI.FreonPX * ARI.NC / ARI.NR

        ARI.VW = ARI.QW / SQATT
        ARI.NumOfRey = ARI.TubParmP1 * ARI.VW
        Dim MeanLiqFl As Single
        MeanLiqFl = ARI.VW * ARI.MeanLiqFract
        ' Gas velocity carries the same mass flow at gas density.
        ARI.GasVelocity = ARI.VW * ARI.LiqDensity / ARI.GasDensity
        Dim MeanGasFl As Single
        MeanGasFl = ARI.GasVelocity * ARI.MeanGasFract
        ARI.MeanLiqRey = ARI.TubParmP1 * MeanLiqFl
        ARI.MeanGasRey = ARI.TubParmP2 * MeanGasFl
        ' Each phase's friction is linear in velocity until its Reynolds number exceeds 5000, then
        ' goes as velocity^1.8; ValoreTest counts such phases, raising ConstVar's middle
        ' coefficient from 0.5 to 1.5 or 2.5.
        Dim FrictionLiq As Single
        FrictionLiq = ARI.TubParmPL * MeanLiqFl
        Dim FrictionGas As Single
        FrictionGas = ARI.DpParmP8 * MeanGasFl
        Dim ValoreTest As Single
        ValoreTest = 0
        If ARI.MeanLiqRey > 5000 Then
            FrictionLiq = ARI.TubParmPT * (MeanLiqFl ^ 1.8)
            ValoreTest = ValoreTest + 1
        End If
        If ARI.MeanGasRey > 5000 Then
            FrictionGas = ARI.DpParmP9 * (MeanGasFl) ^ 1.8
            ValoreTest = ValoreTest + 1
        End If
        Dim ExponentVar As Single
        ExponentVar = FrictionGas / FrictionLiq
        ExponentVar = Sqrt(ExponentVar)
        Dim ConstVar As Single
        ' X is the square root of the gas-to-liquid friction ratio, and ConstVar squared
        ' multiplies the liquid friction.
        ConstVar = 1 + ExponentVar + (0.5 + ValoreTest) * Sqrt(ExponentVar)

        ARI.FreonDPW = FrictionLiq * ConstVar * ConstVar * ARI.TotEquivLen / ARI.NC
        If ARI.IsTurboFin <> 0 Then
            If ARI.Geometria = COILS_AriDataTyp_2012.ARI.GeoCod.P3012 Then ARI.FreonDPW = ARI.FreonDPW * 1.05
        End If
        Dim FreonDPMM As Single
        ' This velocity-squared term is added to the friction drop; outside HeatOrCool 2 it is
        ' zeroed when gas density is under 0.2% of liquid density.
        FreonDPMM = ARI.DpParmP7 * ARI.VW * ARI.VW
        If ARI.HeatOrCool <> 2 Then
            If ARI.GasDensity / ARI.LiqDensity < 0.002 Then FreonDPMM = 0
        End If
        ARI.FreonDPW = ARI.FreonDPW + FreonDPMM
        ARI.DeltaTDrop = ARI.FreonDPW / ARI.mH2oPerGrado

    End Sub

    Public Sub HeatingDTM()

        ARI.AirGC = 1.225 * ARI.CpAriaUmid_kcal * ARI.StdMCH
        ARI.TempDiffer = ARI.TE - ARI.T1_Entering_DryBulb
        ' Spray coils use the plain difference TE minus air inlet, with anything under 0.1
        ' replaced by 10.
        If ARI.IsSprayCoil <> 0 Then
            If ARI.TempDiffer < 0.1 Then ARI.TempDiffer = 10
            ARI.DTM = ARI.TempDiffer
            Exit Sub
        End If

        ' Parallel flow pairs fluid inlet with air inlet; counterflow pairs it with air outlet.
        If ARI.PARALLEL <> 0 Then
            ARI.DU = ARI.TE - ARI.T1_Entering_DryBulb
            ARI.DeltaTEnt = ARI.TU - ARI.AirT2
        Else

            ARI.DU = ARI.TE - ARI.AirT2
            ARI.DeltaTEnt = ARI.TU - ARI.T1_Entering_DryBulb
        End If

        'CONTRO CORRENTE
        If ARI.FreoNum > 0 Then 'caso FREONI
            ' Refrigerants use the saturation temperature at both ends, overriding the values
            ' above.
            ARI.TempDiffer = ARI.FluidSaturTempAtDewPoint - ARI.T1_Entering_DryBulb
            ARI.DeltaTEnt = ARI.TempDiffer
            ARI.DU = ARI.FluidSaturTempAtDewPoint - ARI.AirT2
        End If

        ' Non-positive ends leave the log undefined, so DTM is 0; ends within 0.1% use the
        ' arithmetic mean to avoid 0/0.
        If ARI.DeltaTEnt <= 0 Or ARI.DU <= 0 Then ARI.DTM = 0 : Exit Sub
        If Abs(ARI.DeltaTEnt / ARI.DU - 1) < 0.001 Then
            ARI.DTM = (ARI.DeltaTEnt + ARI.DU) / 2
            Exit Sub
        End If

        ' Ends 20 and 10 give (20-10)/ln 2 ≈ 14.43.
        ARI.DTM = (ARI.DeltaTEnt - ARI.DU) / Log(ARI.DeltaTEnt / ARI.DU)

    End Sub

    Public Sub MinCircuitNum()
        Dim FSHRHOS As Short
        Dim NWS As Single

        If ARI.FreoNum > 0 Then
            ' The allowed drop comes from TempDiffer, so HeatingDTM must run first.
            ARI.FreonDPW = ARI.TempDiffer * ARI.mH2oPerGrado
            If ARI.IsSprayCoil <> 0 Then ARI.MinCircNum = 1 : Exit Sub
            ' Friction goes as (Q/(N·A))^1.8 over N, i.e. N^-2.8, so the bound is solved with
            ' exponent 1/2.8 = 0.357142857.
            ARI.MinCircNum = (ARI.DpParmP9 * ARI.TotEquivLen / ARI.FreonDPW _
                                       * (ARI.QW * ARI.LiqDensity / ARI.GasDensity * ARI.MeanGasFract / ARI.TubeSection) ^ 1.8) _
                                           ^ 0.35714285714285715
            Exit Sub
        End If

        If ARI.IsGlycol <> 0 Then
            ARI.MinCircNum = (ARI.TubParmPT * ARI.TotEquivLen / ARI.MaxDPW _
                             * (ARI.QW / ARI.TubeSection) ^ 1.8) _
                               ^ 0.35714285714285715
            ' If the flow at that count is laminar (Reynolds under 1500), drop goes as N^-2 and
            ' the exponent becomes 0.5.
            ARI.VW = ARI.QW / (ARI.MinCircNum * ARI.TubeSection)
            ARI.NumOfRey = ARI.TubParmP1 * ARI.VW
            If ARI.NumOfRey < 1500 Then ARI.MinCircNum = (ARI.TubParmPL * ARI.TotEquivLen _
                                                          / ARI.MaxDPW * ARI.QW / ARI.TubeSection _
                                                     ) ^ 0.5
            Exit Sub
        End If

        ' Exponent 1.78 makes drop go as N^-2.78, hence 1/2.78 = 0.3597122.
        ARI.MinCircNum = (ARI.DPW0 * ARI.TotEquivLen / ARI.MaxDPW _
                   * (ARI.QW / ARI.TubeSection) ^ 1.78) ^ 0.3597122302158274

        'PATCH
        If ARI.TE > 100 Then

            ' Above TE 100, flow per circuit section is also held under NWS, which falls as
            ' TE^1.859; the larger bound wins, rounded by the Short assignment.
            NWS = 9377 / ARI.TE ^ 1.859
            FSHRHOS = ARI.QW / ARI.TubeSection / NWS
            If FSHRHOS > ARI.MinCircNum Then ARI.MinCircNum = FSHRHOS
        End If
        ' fine patch


    End Sub

    Public Sub ChechCircuits()

        Dim WS As Single

        ARI.CircNotPossib = 0
        If ARI.NC <= 0 Then
            ARI.CircNotPossib = -1
        Else
            ' Tubes per circuit rounded half up: 40 tubes on 6 circuits gives Fix(6.67+0.5)=7.
            WS = ARI.NR * ARI.NT / ARI.NC
            If ARI.HalfRow <> 0 Then WS = ARI.RealTotNT / ARI.NC
            WS = Fix(WS + 0.5)
        End If
        ' P3016 needs at least 2 tubes per circuit, 4 for 6–8 rows and 6 for 9–12 rows.
        If ARI.Geometria = COILS_AriDataTyp_2012.ARI.GeoCod.P3016 Then
            If WS < 2 Then ARI.CircNotPossib = -1
            If ARI.NR >= 6 And ARI.NR <= 12 Then
                If ARI.NR > 8 And WS < 6 Then
                    ARI.CircNotPossib = -1
                ElseIf WS < 4 Then
                    ARI.CircNotPossib = -1
                End If
            End If
        Else
            ' Other geometries: TubMat above 4 allows at most 2*NT circuits, under 2 tubes per
            ' circuit is allowed only for steam, and 9–12 rows need 4.
            If ARI.TubMat > 4 And ARI.NC > 2 * ARI.NT Then ARI.CircNotPossib = -1
            If WS < 2 And ARI.FluidoInt <> ARI.FluidCod.Vapore Then ARI.CircNotPossib = -1
            If ARI.NR >= 9 And ARI.NR <= 12 Then
                If WS < 4 Then ARI.CircNotPossib = -1
            End If
        End If

        If ARI.CircNotPossib <> 0 Then ARI.ErMesg = "circuiting not possible"

    End Sub

    Public Sub ChechVelocity()

        ARI.WaterHighVel = 0
        ARI.SteamHighVel = 0
        ' Each breach sets its flag to -1, prints, then overwrites ErMesg with spaces.
        If (ARI.FluidoInt = ARI.FluidCod.Vapore) And (ARI.GasVelocity > 15) Then
            ARI.ErMesg = "Steam high velocity"
            ARI.SteamHighVel = -1
            PrintErMsg()
            ARI.ErMesg = "                              "
        End If
        If ARI.FreoNum = 0 And Not ARI.IsGlycol And ARI.VW > 2.3 Then
            ARI.ErMesg = "high Water velocity"
            ARI.WaterHighVel = -1
            PrintErMsg()
            ARI.ErMesg = "                              "
        End If

    End Sub

    Public Sub ConclusiveSection()

        ' Air warmer than TE gives AR; cooler gives AS above 110 and AC up to 110; equal
        ' temperatures leave FunctionString unchanged.
        If (ARI.FluidoInt = ARI.FluidCod.Acqua) Or (ARI.FluidoInt = ARI.FluidCod.Glycol) Or (ARI.FluidoInt > 6) Then
            If ARI.T1_Entering_DryBulb > ARI.TE Then ARI.FunctionString = "AR"
            If ARI.T1_Entering_DryBulb < ARI.TE And ARI.TE > 110 Then ARI.FunctionString = "AS"
            If ARI.T1_Entering_DryBulb < ARI.TE And ARI.TE <= 110 Then ARI.FunctionString = "AC"
        ElseIf ARI.FluidoInt = ARI.FluidCod.Vapore Then
            ARI.FunctionString = "VA"
        ElseIf ARI.FluidoInt = ARI.FluidCod.Freon Then
            If ARI.T1_Entering_DryBulb < ARI.AirT2 Then
                ARI.FunctionString = "CO"
            Else
                ARI.FunctionString = "ED"
                If ARI.CoilFeedCode = ARI.FeedCod.Pompa Then ARI.FunctionString = "P"
            End If
        Else
            If ARI.FluidoInt = ARI.FluidCod.Speciale Then
                ARI.FunctionString = "FS"
            Else
                ARI.FunctionString = "OD"
            End If
        End If

        If ARI.ExecAriCalc Then
            ARI.DPAmmH2O = ARI.AirPressDrop
        Else
            ' For one row with HalfTubeHeight set, the PRESS_Ata division is discarded and the raw
            ' drop is scaled by (NT/(NT+HalfTubeHeight))^DpaVelExpo.
            ARI.DPAmmH2O = ARI.AirPressDrop / ARI.PRESS_Ata
            If ARI.NR = 1 And Not ARI.HalfTubeHeight = 0 Then
                ARI.DPAmmH2O = ARI.NT / (ARI.NT + ARI.HalfTubeHeight)
                ARI.DPAmmH2O = ARI.AirPressDrop * ARI.DPAmmH2O ^ ARI.DpaVelExpo
            End If
        End If

        If ARI.IsSolventConden Then ARI.DPAmmH2O = ARI.DPAmmH2O * (1 + 0.5 * (ARI.x1 + ARI.x2) * 0.001) ^ 2

        ' 4 rows, 12000 required, 8000 calculated gives NrReq 6; half-row coils halve it,
        ' including the 999.
        If ARI.CalcPower <= 0.000001 Then
            ARI.NrReq = 999
            ARI.ErMesg = "UNABLE TO CALCULATE PERFORMANCE WITH THESE INPUT DATA"
        Else
            If ARI.ExecAriCalc = 0 Then ARI.NrReq = ARI.NR * ARI.ReqPowerKcalh / ARI.CalcPower
        End If
        If ARI.HalfRow <> 0 Then ARI.NrReq = ARI.NrReq / 2

        ARI.T2Reqrd = ARI.AirT2
        ARI.UR2R = ARI.UR2 : ARI.UmidRel2 = ARI.UR2

        Dim HumidCond As Single
        Dim XUNIF2 As Single
        Dim XWATER As Single
        HumidCond = ARI.x1
        XUNIF2 = AbsHumid(ARI.AirT2, ARI.UR2, ARI.PRESS_Ata) * 1000
        XWATER = ARI.WA60 / 1000 * 3600
        ' Condensate is x1 minus outlet absolute humidity, scaled by WA60 converted to per hour.
        ARI.Condensed_water = (HumidCond - XUNIF2) / 1000 * XWATER

        If ARI.FreoNum > 0 Then
            ARI.DPWmH2O = ARI.FreonDPW
            If ARI.FluidoInt = ARI.FluidCod.Vapore Or ARI.FreoNum = 33 Then
                ' modifica 11/07/003 in steam
                ARI.VW = ARI.GasVelocity
                ' When air is warmer than TE and Ricircolo exceeds 1.01, the reported gas velocity
                ' is divided by it.
                If ARI.T1_Entering_DryBulb > ARI.TE AndAlso DecP(ARI.Dati.Ricircolo) > 1.01 Then
                     ARI.VW = ARI.GasVelocity / DecP(ARI.Dati.Ricircolo)
                End If

            End If
        End If

    End Sub

End Module
