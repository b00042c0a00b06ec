' Holds fixed-layout record structures for refrigerant property tables, coil calculation results
' and price extras, plus the routines that set up a coil calculation and compute its air pressure
' drop, face parameters, heat transferred and condensed water. All routines read and write shared
' fields of ARI rather than passing arguments. IntroductiveSection prepares fin pitch and
' thickness, fouling factor, fluid properties, feed mode and DPW0. CalcFaceParms sets VaStd and
' HfExternal, which CalcDPAria and CondenserPower later use. CrossFlowPower reuses the GlobalU
' left by CondenserPower or EvaporatorPower and overwrites CalcPower.
Partial Module COILS_ARI41067Mdl_2012

    ''' <summary>
    ''' A temperature with 16 values X(0) to X(15); VBFixedArray only fixes the layout for file I/O,
    ''' so Initialize must run before X is indexed.
    ''' </summary>
    Public Structure IdxedRefrValues
        Dim TEMP As Single
        <VBFixedArray(15)> Dim X() As Single
        Sub Initialize()
            ReDim X(15)
        End Sub
    End Structure

    ''' <summary>
    ''' Each array holds indices 0 to 8, and Initialize must allocate every array field before any
    ''' of them is read or filled.
    ''' </summary>
    Public Structure ExtraPrzVals
        <VBFixedArray(8)> Dim CostoLAM() As Single
        Dim SfridTelai As Single
        <VBFixedArray(8)> Dim ColleCOSTFE(), ColleCOSTCU() As Single
        <VBFixedArray(8)> Dim FLANGUNI(), CUFILETT(), CUCARTELL(), SALDFLANG() As Single
        Dim COSTMI As Single
        Dim ColleSFRIDO As Single
        <VBFixedArray(8)> Dim ColleSPESSFE(), ColleSPESSCU() As Single
        Sub Initialize()
            ReDim CostoLAM(8)
            ReDim ColleCOSTFE(8), ColleCOSTCU(8)
            ReDim FLANGUNI(8), CUFILETT(8), CUCARTELL(8), SALDFLANG(8)
            ReDim ColleSPESSFE(8), ColleSPESSCU(8)
        End Sub
    End Structure

    ''' <summary>
    ''' The fixed-length strings are padded or cut to their declared widths when read or written as
    ''' a record, so field order and widths define the record layout.
    ''' </summary>
    Public Structure CalcoliBatterie
        Dim NR, NT, LA As Short
        Dim PA As Single
        Dim NC As Short
        Dim NSEZ As Short
        <VBFixedString(8)> Dim geom As String
        <VBFixedString(2)> Dim funz As String
        <VBFixedString(8)> Dim MatTubi As String
        <VBFixedString(8)> Dim MatAlette As String
        Dim NumeroCalcolo As Short
        Dim TE, TU, VW, dpw, t1, t2, VA, DPA As Single
        Dim free2 As Short
        Dim b As Short
        Dim P As Single
        <VBFixedString(18)> Dim Cliente As String
        <VBFixedString(16)> Dim riferim As String
        Dim ARI As Short
        Dim UR2R As Single
        Dim Price As Single
        <VBFixedString(50)> Dim COILMODEL As String
        Dim QW As Single
        Dim CapilDiamIn, CapilDiamOut As Single
        Dim CapilLeng As Short
        Dim CoilFTA, CoilFTB As Short
        Dim FrameDepth As Short
        Dim NrReq As Single
        Dim CoilWeight As Single
        Dim Volint As Single
        Dim SpessTub, SpessAle As Single
        <VBFixedString(6)> Dim InletConnection As String
        <VBFixedString(6)> Dim OutConnection As String
        Dim Superf As Single
        <VBFixedString(24)> Dim FREE As String
    End Structure

    ''' <summary>
    ''' Every property is kept as fixed-width text, 5 characters for the temperature and 7 for the
    ''' rest; RefrValues carries Single fields with the same names.
    ''' </summary>
    Public Structure RefrData
        <VBFixedString(5)> Dim TEMP As String
        <VBFixedString(7)> Dim LPRESS As String
        <VBFixedString(7)> Dim vpress As String
        <VBFixedString(7)> Dim LDENSI As String
        <VBFixedString(7)> Dim VDENSI As String
        <VBFixedString(7)> Dim ENTALL As String
        <VBFixedString(7)> Dim ENTALv As String
        <VBFixedString(7)> Dim ENTROP As String
        <VBFixedString(7)> Dim LVISCO As String
        <VBFixedString(7)> Dim VVISCO As String
        <VBFixedString(7)> Dim LCONDUC As String
        <VBFixedString(7)> Dim LIQUIDCP As String
        <VBFixedString(7)> Dim VAPCP As String
        <VBFixedString(7)> Dim GASCONDUC As String
    End Structure

    Public Structure RefrMap
        <VBFixedString(5)> Dim UniMisPos As String
        <VBFixedString(7)> Dim a As String
        <VBFixedString(7)> Dim Start As String
        <VBFixedString(7)> Dim b As String
        <VBFixedString(7)> Dim LAST As String
        <VBFixedString(7)> Dim C As String
        <VBFixedString(14)> Dim Freon As String
    End Structure

    ''' <summary>
    ''' ErrCode lets a lookup report failure alongside the numeric properties.
    ''' </summary>
    Public Structure RefrValues
        Dim TEMP, LPRESS, vpress, LDENSI, VDENSI, ENTALL, ENTALv, ENTROP, _
           LVISCO, VVISCO, LCONDUC, LIQUIDCP, VAPCP, GASCONDUC As Single
        Dim LTempAtVPress, PressDyDx As Single
        Dim SurrTEMP, SurrVOL, SurrENTHA, SurrENTRO As Single
        Dim ErrCode As Short
    End Structure

    Public Structure SurrData
        <VBFixedString(5)> Dim tsur As String
        <VBFixedString(7)> Dim vol As String
        <VBFixedString(7)> Dim Entha As String
        <VBFixedString(7)> Dim Entro As String
    End Structure

    ''' <summary>
    ''' Resets the selection flags, then fixes fin pitch and thickness, row bounds, fouling factor,
    ''' fluid properties and feed mode, and stops early whenever an error message is set.
    ''' </summary>
    Sub IntroductiveSection()
        ARI.CircuitSelectdByCoilHeigth = 0
        ARI.CalculationMadeInCrossFlow = 0
        If Not ARI.IsFixedFinSpac Then
            ' With variable fin spacing, the pitch is read from the spacing table at FinSpacIDX
            ' offset by IDX1.
            ARI.PA = ARI.FinSpcs.Vals(ARI.FinSpacIDX + ARI.FinSpcs.IDX1)
        End If
        ' Dati.PA is swapped for the chosen pitch, formatted to one decimal, only while
        ' CalcSpessAleStd runs, and the original text is restored afterwards.
        If UCase(Left$(ARI.Dati.SpessAle, 1)) = "F" Then
            Dim TmpPa As String = ARI.Dati.PA
            ARI.Dati.PA = Format$(ARI.PA, "0.0")
            ARI.SpessAleStd = CalcSpessAleStd()
            ARI.YF = ARI.SpessAleStd
            ARI.Dati.PA = TmpPa
        ElseIf Trim$(ARI.Dati.PA) = "-1" And DecP(ARI.Dati.SpessAle) = 0 Then
            ARI.FinCod.Pitch = ARI.PA
            StdFinThik()
            ARI.SpessAleStd = ARI.FinCod.StdThickn
            ARI.YF = ARI.SpessAleStd
        End If
        Call SurfaceFactor()
        Call FreonPrelim()
        If ARI.CicloStampa And (Not ARI.IsFixedFinSpac) And (Not ARI.CicloStampaMultipla) And (ARI.Overall <> 0) Then
            ARI.ErMesg = "FIX FIN SPACE TO PRINT WITH FIXED Overall DIMENSION"
        End If
        ' A first character other than a space means SurfaceFactor, FreonPrelim or the check above
        ' left an error, so no further setup is done.
        If Left$(ARI.ErMesg, 1) <> " " Then Exit Sub
        ARI.PrefixedCirc = DecP(ARI.Dati.NCI)
        ARI.NR1 = 1
        ARI.HalfRow = 0
        ' InStr returns 0 when "/7AIR" is absent, so only then may geometry P4016 start the row
        ' search at 0.
        If (InStr(ARI.CommandArgs, "/7AIR") <= 0) Then
            If ARI.Geometria = ARI.GeoCod.P4016 Then ARI.NR1 = 0
        End If
        If CLIEN("HH") Or CLIEN("PRIDEVIK") Then
            ' Not (T1 < TE) means the entering dry bulb is at or above TE.
            If (Not ARI.T1_Entering_DryBulb < ARI.TE) Then
                If ARI.ISDLL Then ARI.NR1 = 2
            End If
        End If
        ' A requested row count pins both NR1 and NR2 to it, so exactly one row count is tried;
        ' otherwise the search runs up to 40.
        If ARI.NrInput > 0 Then ARI.NR1 = ARI.NrInput
        ARI.NR2 = 40
        If ARI.NrInput > 0 Then ARI.NR2 = ARI.NrInput

        ' In a single print cycle with variable fin spacing, the rows and circuits already found
        ' for that spacing are reused.
        If ARI.CicloStampa And (Not ARI.IsFixedFinSpac) And (Not ARI.CicloStampaMultipla) Then
            ARI.NR1 = ARI.Solution(ARI.FinSpacIDX).NR
            ARI.NR2 = ARI.NR1
            ARI.PrefixedCirc = ARI.Solution(ARI.FinSpacIDX).NC
        End If
        ARI.FoulingFac = DecP(ARI.Dati.FF)
        ' SI input is divided by 0.86, so 0.0001 becomes about 0.000116.
        If ARI.SIUnits Then ARI.FoulingFac = ARI.FoulingFac / 0.86
        If ARI.Geometria = ARI.GeoCod.P4016 Then
            ARI.FinSpac = ARI.PA
            CalcBondResistance()
            ARI.FoulingFac = ARI.FoulingFac + ARI.BondResistance / 0.86
        ElseIf (RTrim$(ARI.FinMatNam) = "Aluver") Then
            ARI.FoulingFac = ARI.FoulingFac + 0.0002
        End If
        ARI.UR2 = 0
        ARI.NC = 0
        ' For a liquid with neither a maximum pressure drop nor a fixed circuit count, nothing
        ' bounds the circuit choice, so setup stops with an error.
        If (ARI.FreoNum = 0) And (ARI.MaxDPW = 0) And (ARI.PrefixedCirc = 0) Then
            ARI.ErMesg = "missing dpw MaxVal" : Exit Sub
        End If
        ARI.IsGlycol = 0
        ARI.LiqHeatCapac = 1
        ARI.LiqDensity = 1
        ARI.ViscoPoise = ARI.VIS / 100
        ARI.LiqConduct = 1.0R
        ' The unit defaults for heat capacity, density and conductivity are replaced by the user's
        ' fluid values for the special fluid or any code above 4.
        If (ARI.FluidoInt = ARI.FluidCod.Speciale) Or (ARI.FluidoInt > 4) Then
            ARI.LiqHeatCapac = ARI.CalSpecif
            ARI.LiqDensity = ARI.PesoSpecif
            ARI.ViscoPoise = ARI.VIS / 100
            ARI.LiqConduct = ARI.LiqConductiv
            ARI.IsGlycol = True : End If
        ARI.CoilFeedCode = ARI.FeedCod.Nullo
        If (ARI.FreoNum > 0) Then
            ' Refrigerant feed: heating sets gas fractions 1 in and 0 out; a Ricirc other than 0
            ' or 1 switches to pump feed with outlet fraction 1/Ricirc, so 4 gives 0.25, and TU
            ' capped at TE.
            ARI.CoilFeedCode = ARI.FeedCod.ValvolaEspansione : Dim Ricirc As Single = DecP(ARI.Dati.Ricircolo)
            If (ARI.HeatOrCool = 1) Then
                ARI.GasInFract = 1.0R : ARI.GasOutFract = 0
            ElseIf (Ricirc <> 1) AndAlso (Ricirc <> 0) Then
                ARI.CoilFeedCode = ARI.FeedCod.Pompa
                If (ARI.TU > ARI.TE) Then ARI.TU = ARI.TE
                ARI.GasOutFract = 1 / Ricirc
            Else
                ARI.GasOutFract = 1
            End If
        End If
        ' A DATIFIX failure jumps past the DPW0 setting to the end.
        If DATIFIX() Then ARI.ErMesg = "coil type" : GoTo HOT
        ' Prop.2.3.3 
        ARI.DPW0 = ARI.WaterDpCosHeating
        If (ARI.HeatOrCool = 2) Then
            ARI.DPW0 = ARI.WaterDpCosCooling
            If (ARI.TE > 25.0R) Then
                ' Above TE 25 the cooling constant is blended with the heating one: heating 2 and
                ' cooling 8 give 16^0.51, about 4.11.
                ARI.DPW0 = Math.Pow(ARI.WaterDpCosHeating * ARI.WaterDpCosCooling, 0.51)
            End If
        End If
HOT:
    End Sub

    ''' <summary>
    ''' Sets AirPressDrop either from the externally supplied DPAJ or from a correlation, then
    ''' corrects it for fin thickness; uses VaStd, so CalcFaceParms must run first.
    ''' </summary>
    Sub CalcDPAria()    ' Condensatori e Condens./MISTO
        Dim FinSpacBase As Single
        If ARI.ExecAriCalc Then
            ARI.AirPressDrop = ARI.DPAJ / 9.81 '' Set on /CAIRSETTINGS
            If ARI.WithFactors Then ARI.AirPressDrop = ARI.AirPressDrop * 0.9
        Else
            ' Without a given leaving air temperature, AirT2 is derived from the required power
            ' over AirGC.
            If ARI.HeatOrCool = 2 And (Not ARI.IsWithAirOffTemp) Then
                ARI.AirT2 = ARI.T1_Entering_DryBulb - (ARI.ReqPowerKcalh / ARI.AirGC)
            End If
            If ARI.Geometria = ARI.GeoCod.P4016 Then
                Dim SENZABY As Single = ARI.DPST * ARI.NR, CONBY As Single = ARI.DPSW * ARI.NR
                ARI.AirPressDrop = SENZABY
                If ARI.HeatOrCool = 2 Then
                    ' K = 2*RC - 1 clamped to 0..1 blends the two per-row values: RC 0.8 gives K
                    ' 0.6, so 60% DPST-based and 40% DPSW-based; RC 0.5 or less uses only the
                    ' DPSW-based value.
                    Dim K As Single = 2 * ARI.RC - 1
                    If K < 0 Then K = 0 Else If K > 1 Then K = 1
                    ARI.AirPressDrop = SENZABY * K + CONBY * (1 - K)
                End If
                ARI.AirPressDrop = ARI.AirPressDrop / 9.81
                ARI.AirPressDrop = ARI.AirPressDrop * 0.8R
            Else
                ARI.AirPressDrop = ARI.ExtSurfFact * ARI.DpaBaseCost * (ARI.VaStd ^ ARI.DpaVelExpo) * (ARI.NR ^ ARI.DpaNrExpo)
                If ARI.HeatOrCool = 2 Then
                    Dim TMPX As Single = ARI.RC
                    ' RC is floored at DpaMinRc before the -1.65 power, so RC 0.8 multiplies the
                    ' drop by about 1.45.
                    If TMPX < ARI.DpaMinRc Then TMPX = ARI.DpaMinRc
                    Dim RcRatio As Single = TMPX ^ -1.65
                    ARI.AirPressDrop = ARI.AirPressDrop * RcRatio
                End If
            End If
            ' Scales by mean air temperature in kelvin over 288: inlet 30 and outlet 20 give
            ' 298/288, about 1.035.
            ARI.AirPressDrop = ARI.AirPressDrop * (273 + (ARI.AirT2 + ARI.T1_Entering_DryBulb) / 2) / 288
            If Trim$(ARI.PASSO) = "P30-16" Then ARI.AirPressDrop = ARI.AirPressDrop * 0.83
            If Trim$(ARI.PASSO) = "P60-16" Then ARI.AirPressDrop = ARI.AirPressDrop * 0.7
        End If
        ' This thickness correction also applies to the DPAJ branch: PA 2.0, base 0.12, YF 0.15
        ' give (1.88/1.85)^DpaVelExpo.
        If ARI.PA <> 0.001 Then
            FinSpacBase = ARI.SpessAleStd
            If ARI.Geometria = ARI.GeoCod.P4016 Then FinSpacBase = 0.25R
            ARI.AirPressDrop = ARI.AirPressDrop * ((ARI.PA - FinSpacBase) / (ARI.PA - ARI.YF)) ^ ARI.DpaVelExpo
        End If
    End Sub


    Sub CalcFaceParms()
        ' IA in mm times the tube-stack height in mm, divided by 1e6, gives m2; 3600 m3/h through
        ' 0.5 m2 then gives VaStd 2 m/s.
        ARI.FaceM2 = ARI.IA * (ARI.NT * ARI.TubePitch + ARI.HalfTubeHeight) / 1000000
        ARI.VaStd = ARI.StdMCH / (3600 * ARI.FaceM2)
        ARI.HfExternal = ARI.ExtSurfFact * ARI.HFA * (ARI.VaStd ^ ARI.HFB) * (ARI.NominalDiamIn / ARI.CoilTubeDiamIn)
        ' Tube circumference 3.14*d times length IA, converted from mm2 to m2 and divided by
        ' SurfFactVal.
        ARI.SurfOfOneTube = 3.14 * ARI.CoilTubeDiamIn * ARI.IA / (1000000 * ARI.SurfFactVal)
        ' Both conditions must hold for CalcHf and the 1.1 factor, since the colon keeps both
        ' statements inside the inner single-line If.
        If Not ARI.ExecAriCalc Then If ARI.Geometria = ARI.GeoCod.P4016 Then Call CalcHf() : ARI.SurfOfOneTube = ARI.SurfOfOneTube * 1.1
    End Sub

    Sub CondenserPower()
        ARI.DeltaTEnt = ARI.TempDiffer - ARI.DeltaTDrop - ARI.EnvelopDrop
        ' A negative entering difference makes condensation impossible, so power is zero and the
        ' current circuit count is kept as best.
        If ARI.DeltaTEnt < 0 Then ARI.BestCircuit = ARI.NC : ARI.CalcPower = 0 : Exit Sub
        ARI.MeanGasRey = ARI.MeanLiqRey * Math.Sqrt(ARI.LiqDensity / ARI.GasDensity)
        ARI.Hinternal = 23.3R * ARI.CondP01 * (ARI.MeanGasRey ^ 0.24) * ((ARI.SupIntern / ARI.ReqPowerKcalh) ^ 0.2)
        Dim WVAL As Single = 0.0631R * ARI.CondP01 * (ARI.MeanGasRey ^ 0.8) * ((ARI.SupIntern / ARI.ReqPowerKcalh) ^ 0.2)
        ' Hinternal takes the largest of three correlations before the turbo-fin factor.
        If WVAL > ARI.Hinternal Then ARI.Hinternal = WVAL
        WVAL = ARI.FreonPX * ARI.NumOfRey ^ 0.8
        If WVAL > ARI.Hinternal Then ARI.Hinternal = WVAL
        If (ARI.IsTurboFin) And (ARI.Geometria = ARI.GeoCod.P3012) Then ARI.Hinternal = ARI.Hinternal * 1.7R
        ARI.GlobalU = 1 / (ARI.FoulingFac + 1 / ARI.Hinternal + 1 / ARI.HfExternal)
        ' The log-mean difference of 15 and 5 is 10/ln 3, about 9.10; spray coils use a fixed 10.
        If ARI.IsSprayCoil Then ARI.DTM = 10.0 Else ARI.DTM = (ARI.DeltaTEnt - ARI.DU) / Math.Log(ARI.DeltaTEnt / ARI.DU)
        ARI.CalcPower = ARI.GlobalU * ARI.SupIntern * ARI.DTM
    End Sub

    Sub CrossFlowPower()
        If Not ARI.CROSS Then Exit Sub
        Dim NTU, EFFIC, Z As Single
        ' NTU is air capacity rate over liquid capacity rate, and Z is UA over air capacity rate.
        NTU = ARI.AirGC / (ARI.QW * ARI.LiqDensity * ARI.LiqHeatCapac)
        Z = ARI.GlobalU * ARI.SupIntern / ARI.AirGC
        ' For NTU 2 and Z 1, EFFIC = 1 - exp(-2*0.632), about 0.717, which scales the liquid-side
        ' maximum power.
        EFFIC = 1 - Math.Exp(-NTU * (1 - Math.Exp(-Z)))
        ARI.CalcPower = ARI.QW * ARI.LiqHeatCapac * ARI.LiqDensity * EFFIC * ARI.TempDiffer
    End Sub

    Sub EvaporatorPower()
        Const CCP01 = 0.0082, CCP02 = 0.0009
        ' DU is the leaving air temperature minus the saturation temperature raised by the
        ' temperature drop; if negative, no evaporating power is possible.
        ARI.DU = ARI.T1_Entering_DryBulb - (ARI.ReqPowerKcalh / ARI.AirGC) - (ARI.FluidSaturTempAtInlet + ARI.DeltaTDrop)
        If ARI.DU < 0 Then ARI.CalcPower = 0 : Exit Sub
        '' 1.8=(PSIA/M2)/M     0.75 = (KCAL/KG)  5.33=(KCAL/M3)*1000000 CLIMPOISE
        Dim AVal As Single = ARI.NumOfRey * ARI.NumOfRey * ARI.evapoXK
        ARI.Hinternal = CCP01 * ARI.NussParm * (AVal ^ 0.4R)
        ' Pump feed uses the square root of AVal with constant 0.0009 instead of the 0.4 power
        ' with 0.0082.
        If (ARI.CoilFeedCode = ARI.FeedCod.Pompa) Then
            ARI.Hinternal = CCP02 * ARI.NussParm * Math.Sqrt(AVal)
        End If
        ARI.GlobalU = 1 / (ARI.FoulingFac + 1 / ARI.HRExternal + 1 / ARI.Hinternal)
        ARI.DTM = (ARI.TempDiffer - ARI.DU) / Math.Log(ARI.TempDiffer / ARI.DU)
        ARI.CalcPower = ARI.GlobalU * ARI.SupIntern * ARI.DTM
    End Sub

    ''' <summary>
    ''' Returns 0 unless air is cooled, inlet humidity and temperature are known, RC differs from 1
    ''' and UR2R is nonzero.
    ''' </summary>
    Function condensed_water_kgh() As Single
        ' Calcola anche l'acqua di condensazione
        Dim Val1, Val2, P As Single
        condensed_water_kgh = 0.0
        If ARI.T2Reqrd > ARI.T1_Entering_DryBulb Then Exit Function
        If ARI.UmidRel1 = 0 Or ARI.T1_Entering_DryBulb = 0 Then Exit Function
        If ARI.RC = 1 Then Exit Function
        If Math.Abs(ARI.UR2R) < 0.01 Then Exit Function
        ' UmidRel % Umidit assoluta UA kg(histore d'aera secca)
        ' UR / (100-UR) * (18.2 / 29) / (P-UR/100*PV) 
        Val1 = VapPress(ARI.T1_Entering_DryBulb) * ARI.UmidRel1 / 100
        ' Humidity ratio is MolarWeightRatio times pv/(P - pv), with pv the saturation pressure
        ' scaled by relative humidity; outlet minus inlet is subtracted from the inlet value.
        Val2 = AirConst.MolarWeightRatio * Val1 / (ARI.PRESS_Ata - Val1)
        Val1 = VapPress(ARI.T2Reqrd) * ARI.UR2R / 100
        Val2 = Val2 - AirConst.MolarWeightRatio * Val1 / (ARI.PRESS_Ata - Val1)
        ' A negative difference means no condensation, so it is clamped to 0 before multiplying by
        ' dry air mass flow.
        If Val2 < 0 Then Val2 = 0
        '' Portata d'aera secca alla condizione iniettore
        P = ARI.DryKGH
        condensed_water_kgh = P * Val2
    End Function

End Module
