' Data of the coil model (the ARI 410-67 method in the COILS_* modules): the ARI record shared by
' its routines, the part records inside it, and the air constants AirConst. Pure data; the
' routines that fill it are in COILS_ARI41067Mdl_2012 and the other COILS_* modules.
Module COILS_AriDataTyp_2012

    ' Fluid properties at TMED for the code in FluidoInt (ARI.TubeSide, ARI.AirSide; see FluidProps).
    Public Structure AriFluidSide
        Dim ErMesg As String
        Dim FluidoInt, TABLETYPE As Short
        Dim CalSpecif, LiqConductiv, Perc, PesoSpecif, TE, TMED, TU, VIS As Single
    End Structure

    Public Structure AriAvailFin
        Dim NumOf As Short
        Dim CollarType() As Short
        Dim Thickn() As Single
    End Structure

    Public Structure AriAvailTub
        Dim NumOf As Short
        Dim Thickn() As Single
    End Structure

    Public Structure AriBTUB
        Dim GEO, ranghi As Short
        Dim conducib, CP, DI, DiamE, GAM, MU, RowSpac, TubeSpac As Single
    End Structure

    Public Structure AriCapil
        Dim DiamOut As Single
    End Structure

    ' Construction option bits: one-character strings read with Asc(), two numeric bits of Dati.OPTIONS.
    Public Structure AriCOpt
        Dim ARIWithFactors, ARIWithoutFactors, CollMatCu, CollSizeByVel, Frame304, Frame316 As String
        Dim FrameAlu, FrameCopper, HHModel1, HHModel2, HHModel3, HHModel4, QualityStep1 As String
        Dim QualityStep2, Victaulic, WithCFlanges, WithFlanges As String
        Dim HHbacinella316, HHEliminatorFrameFor As Short
    End Structure

    ' The input record in text form (IndataToDati); OPTIONS is a bit set (ARI.COpt.HH*).
    ' COILS_Module1_2012 reads it with FileGet from dati.dat, a path the program does not take.
    Public Structure AriDati
        Dim a, b, calSpec, Cliente, CoeffPrezzo, conducib, ConstrOpt, ConstrOpt1, CROSS, DATA2 As String
        Dim DpwMax, FA, FC, FF, FluidoInt, Geometria, J1, J2, KCALH, kgh, KGM3, litrih, m3h As String
        Dim MatAlet, MatTubi, NcGas, NCI, NewRefr, NR, numRefrig, OverallFinned, PA, Perc As String
        Dim PesoSpec, PosizVap, PRESSARIA, PressVapore, ProgVersion, RC, Ricircolo, rifDisk As String
        Dim riferim, SpessAle, SpessTub, t1, t2, TBU1, TBU2, TE, TECorSI, TliqTsurr, TMED As String
        Dim TOLER, trtv, TU, UNITS, UR1, UR2, VA, viscos As String
        Dim OPTIONS As Short
    End Structure

    Public Structure AriFeedCod
        Dim Nullo, Pompa, ValvolaEspansione As Short
    End Structure

    ' Fin material codes 1..9 (set in GetTubFinCodes), plus the fin in work; Thickn is matched
    ' against literals in MaxFinPitch, hence Double.
    Public Structure AriFinCod
        Dim Aisi304, Aisi316, AlMg, alumin, Aluver, CollarType, Cu, CuSn, Fe, FeZn, MATER As Short
        Dim Thickn As Double
        Dim MaxPitchALT, MaxPitchROW1, MaxPitchSTD, Pitch, StdThickn As Single
        Dim ConducFin() As Single
    End Structure

    ' Fin spacings Vals(IDX1..IDX2) tried when the spacing is not fixed.
    Public Structure AriFinSpcs
        Dim IDX1, IDX2 As Short
        Dim Vals() As Single
    End Structure

    Public Structure AriFluidCod
        Dim Acqua, Freon, Glycol, Olio, Speciale, Vapore As Short
    End Structure

    Public Structure AriFreoCod
        Dim Ammonia, R12, R124, R134a, R22, R227, R23, R402A, R404A, R407C, R410A, R502, R507 As Short
        Dim Steam As Short
    End Structure

    Public Structure AriFreoCodOld
        Dim NH3, R12, R124, R134a, R22, R227, R23, R402A, R404A, R407C, R410A, R502, R507, R718 As Short
    End Structure

    ' Geometry codes (set in GetTubFinCodes).
    Public Structure AriGeoCod
        Dim GeomSpec, P2522, P2525, P3012, p3012T, P3016, P3838, P4016, P4512, P5012, P5440 As Short
        Dim P6016, p6016T, P6021 As Short
    End Structure

    Public Structure AriGeomSpec
        Dim InLinea1Alternati2 As Short
        Dim CoilTubeOutDiam, RowSpac, TubePitch As Single
    End Structure

    ' HeatOrCool value for heating (HeatOrCool is 1 for heating, 2 for cooling).
    Public Structure AriHCModes
        Dim Heating As Short
    End Structure

    Public Structure AriPERM
        Dim FiltroDimensioni, User As String
    End Structure

    Public Structure AriRegistration
        Dim Cliente As String
    End Structure

    ' Results saved per fin spacing (SaveCalcValsOfFinSpac).
    Public Structure AriSolution
        Dim InletConnection, OutConnection As String
        Dim HalfRow, NC As Short
        Dim CapilDiamOut, CoilFTA, CoilFTB, CoilWeight, DeltaTDrop, DPAmmH2O, DPWmH2O As Single
        Dim FrameDepth, IA, NR, NrReq, PA, Prezzo, QuotB, QW, RC, RealTotNT, ReqPowerKcalh As Single
        Dim ReqrdT2, TS2, TU, UR2R, VW, YF As Single
    End Structure

    ' Tube material codes 1..9 (set in GetTubFinCodes) and conductivities by code.
    Public Structure AriTubCod
        Dim Aisi304, Aisi316, alum, Cu, CuNi10, CuNi30, CuSn, Fe, FeZn As Short
        Dim ConducTub() As Single
    End Structure

    ' The record of the coil model. Flags set with True/False are Boolean; flags set with -1/0 and
    ' integer codes are Short; PA is matched against 0.001, hence Double.
    Public Structure AriData
        Dim BAGN, CommandArgs, ErMesg, Faco, FinMatNam, FunctionString, glycEr As String
        Dim InletConnection, OutConnection, PASSO, Program, RefrigNam, SpessTubStd, VALUTA1 As String
        Dim AriCycles, CATALOGO, CicloSelezione, CicloStampa, CicloStampaMultipla As Short
        Dim CircNotPossib, CoilFeedCode, ConPrezzi, CROSS, ExtFrame, f3, FinMat, FinSpacIDX As Short
        Dim FluidoInt, FreoNum, Geometria, HalfRow, HeaderSizeIdx, HeatOrCool, HHbacinella316 As Short
        Dim HHEliminatorFrameFor, HHModel, HHSubModel, IsCHC410Program, ISDLL, IsSpecialCp As Short
        Dim IsSprayCoil, IsSteamCoil, MissingTubes, NC, NewRefNum, NF, NrInput, NT, NtPerRow As Short
        Dim NumOfVerticCoils, OutImperial, OverallB, PosizVap, PressedKey, RDT, revisinput As Short
        Dim revisione, SIUnits, SPIR, StandardCalc, StandardMatTub, SteamHighVel, TubMat As Short
        Dim TwinCoil, UNITS, WaterHighVel, WhatCp As Short
        Dim CalculationMadeInCrossFlow, CircuitSelectdByCoilHeigth, ExecAriCalc As Boolean
        Dim HHLowTempExecution, InputIsSaturTempAtDewPoint, ISDLLTWINCOIL, IsFixedFinSpac As Boolean
        Dim IsGeomSpec, IsGlycol, IsNewRefr, IsQwFromInput, IsRefrSpec, IsRF, IsSolventConden As Boolean
        Dim IsSpecialGas, IsTurboFin, IsWithAirOffTemp, IsWithRcFix, Overall, PARALLEL As Boolean
        Dim ResaMax, WithFactors As Boolean
        Dim PA As Double
        Dim AB, AC, ACD, ActualAirMCH, ACW, AF, AI, AirEntalpy1, AirEnthAtTgm, AirG, AirG0 As Single
        Dim AirGC, AirPressDrop, AirT2, AirTempAtTgm, AIX, AO, AP, ASUP, b, BendEquLen As Single
        Dim BestCircuit, BondResistance, C, C0, CalcPower, CalSpecif, Cambio, CAppr, CC As Single
        Dim CircValLoop, CoilFTA, CoilFTB, CoilTubeDiamIn, CoilTubeOutDiam, CoilWeight As Single
        Dim Colburn, ColleEquLen, Condensed_water, CondP01, CP, CpARI, CpAriaUmid_kcal, CPG As Single
        Dim CpGlycol, CROSS_FACTOR, DeltaTDrop, DeltaTEnt, DensGlycol, DF, DHM, DI, DiamE, DN As Single
        Dim DpaBaseCost, DPAJ, DpaMinRc, DPAmmH2O, DpaNrExpo, DpaVelExpo, DpParmP7, DpParmP8 As Single
        Dim DpParmP9, DPST, DPSW, dpw, DPW0, DPWmH2O, DryKGH, DTA, DTM, DtPrec, DTW, DU, E, EC As Single
        Dim EffectiveFaceHi, EnteringWB, EnthJ, EnvelopDrop, evapoXK, ExtSurfFact, f, F4, FA As Single
        Dim FaceM2, FattDpw, FattSicu, FAW, FF, FinSpac, FluidSaturTempAtBoilingPoint As Single
        Dim FluidSaturTempAtDewPoint, FluidSaturTempAtInlet, FluidSaturTempAtMidPoint As Single
        Dim FoulingFac, FrameDepth, FrazTrattata, FreonDJ, FreonDPW, FreonPX, FW, GAMMASEC As Single
        Dim GAMMAU, GasDensity, GasInFract, GasOutFract, GasVelocity, GlobalU, glycCON, glycCS As Single
        Dim GlycolFricFac, GlycolMassVel, GlycolTwmInp, glycPERC, glycPS, glycTE, glycTU As Single
        Dim glycVIS, GycolPerc, H, h1, H2, H21, HalfTubeHeight, HB, HB1, HES, HFA, HFB As Single
        Dim HfExternal, HiInput, Hinternal, HM, HRExternal, HS1, HS2, IA, InputDiam, J1 As Single
        Dim J1AirIn, J2, J2AirIn, KB, KCAL, KF, KGARIAS, KGARIAU, kGlycol, KGM3, KT, l, LC, LD As Single
        Dim LE, LeavingWB, LF, LiqConduct, LiqConductiv, LiqDensity, LiqHeatCapac, LS, LT As Single
        Dim LungEquiv, M2CP, MaxDPW, MaxPossibPower, MaxTubInSer, MeanAirEnth, MeanGasFract As Single
        Dim MeanGasRey, MeanLiqFract, MeanLiqRey, mH2oPerGrado, MinCircNum, NcGas, NH As Single
        Dim NominalDiamIn, NR, NR1, NR2, NrReq, NumOfRey, NussParm, OrifDiamMm, OrifDpkPa As Single
        Dim OverallA, Pbatter, PesoSpecif, PI, PowerTolerPerc, Prandtl, PrecCircNum, PrecPower As Single
        Dim PrefixedCirc, PRESS_Ata, Prezzo, PS, QA, QADRY, QS, QT, QTD, QTW, QUEF, QuotB, QW As Single
        Dim RaD, RatioM, RaW, RC, RealTotNT, ReqPowerKcalh, Reynolds, RF, RMD, RMW, RowSpac As Single
        Dim RR, RT, RW, SEZFRONT, SpecGasConduc, SpecGasCP, SpecGasDpaMult, SpecGasESF As Single
        Dim SpecGasGam, SpecGasVisc, SpessAleStd, StdMCH, SUP1, Superf, SupIntern, SurfFactVal As Single
        Dim SurfOfOneTube, SurfTempAtTgm, T, T1_Entering_DryBulb, T1wb, T21 As Single
        Dim T2_Leaving_dry_bulb, T2Reqrd, T2wb_Leaving_Air_Wet_Bulb, TB, TE, TempCondOut As Single
        Dim TempDiffer, TempEvapoInlet, TempMed, TES, TOLER, TotEquivLen, TotNT, TS1, TS2, TSM As Single
        Dim TU, TubePitch, TubeSection, TubeSpac, TubeWallTemp, TubeWallVisc, TubParmF1 As Single
        Dim TubParmF2, TubParmP1, TubParmP2, TubParmPL, TubParmPT, TubThick, TW1, TW2, TWB As Single
        Dim TWB1, TWm, TWMforFW, UDB, UmidRel1, UmidRel2, UR, UR1, UR1I, UR2, UR2R, URH, VA As Single
        Dim VaEffect, VaStd, VIS, ViscoPoise, ViscRatio, VisGlycol, Volint, VW, w, WA, WA60 As Single
        Dim WaterDpCosCooling, WaterDpCosHeating, WW, WWI, X, x1, X1gg, x2, X2gg, XB, XE, y As Single
        Dim YE, YF, YN, YR As Single
        Dim AirSide As AriFluidSide
        Dim AvailFin As AriAvailFin
        Dim AvailTub As AriAvailTub
        Dim BTUB As AriBTUB
        Dim Capil As AriCapil
        Dim COpt As AriCOpt
        Dim Dati As AriDati
        Dim FeedCod As AriFeedCod
        Dim FinCod As AriFinCod
        Dim FinSpcs As AriFinSpcs
        Dim FluidCod As AriFluidCod
        Dim FreoCod As AriFreoCod
        Dim FreoCodOld As AriFreoCodOld
        Dim GeoCod As AriGeoCod
        Dim GeomSpec As AriGeomSpec
        Dim HC_Modes As AriHCModes
        Dim PERM As AriPERM
        Dim REGISTRATION As AriRegistration
        Dim Solution() As AriSolution
        Dim TubCod As AriTubCod
        Dim TubeSide As AriFluidSide

        ' Called at the start of each calculation (COIL_CALC): new arrays, sized by the largest
        ' index the model uses; the other fields keep their values until the model sets them.
        Public Sub Initialize()
            ReDim FinSpcs.Vals(9)
            ReDim AvailFin.Thickn(7), AvailFin.CollarType(7)  ' at most one entry per thickness (7)
            ReDim AvailTub.Thickn(5)
            ReDim FinCod.ConducFin(9), TubCod.ConducTub(9)  ' by material code 1..9
            ReDim Solution(8)  ' by FinSpacIDX = spacing index - FinSpcs.IDX1 (0..8)
            HC_Modes.Heating = 1
        End Sub
    End Structure

    ' Moist-air constants, filled by SetAirConstsWithSolvent (COILS3.0_ARI41067Mdl_2012.vb).
    Public Structure AirConstants
        Dim WaterName, TemperatureRange As String
        Dim ChemicalCode As Short
        Dim MolarWeightAir, MolarWeightRatio, DryCp, SteamLatent1, SteamLatent2 As Single
        Dim SteamSensible1, SteamSensible2, SatA, SatB As Single
    End Structure

    Public ARI As AriData
    Public AirConst As AirConstants
End Module
