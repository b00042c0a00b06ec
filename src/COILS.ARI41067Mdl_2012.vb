' Checks and prepares coil-selection input held in the shared ARI state before a calculation.
' CheckDataCycle drives the sequence. It clears earlier results, runs the preliminary conversions
' and the fluid setup, then runs a chain of checks that each write ARI.ErMesg. A message whose
' first character is not a space means a problem was found. In the driver, ARI.RDT set makes the
' first problem end the chain; otherwise warnings are shown through LOCALSMsg and cleared so
' checking goes on. The other routines derive fin-spacing ranges, the surface factor, refrigerant
' codes and the internal coefficient from the same shared fields.
Option Strict Off
Option Explicit On

Imports System.Math
Partial Module COILS_ARI41067Mdl_2012

    ''' <summary>
    ''' Reads the fin spacing into ARI.PA and flags unsuitable spacing combinations. It returns
    ''' early only when ARI.RDT is set; otherwise a later check here can overwrite the first
    ''' warning.
    ''' </summary>
    Public Sub CheckInput1()

        '9#################################################################

        ARI.PA = DecP(ARI.Dati.PA)
        ' In selection or multi-print cycles, a spacing of 0 or -1 means the spacing is not fixed,
        ' so PA is normalised to 0 and IsFixedFinSpac is cleared. Outside these cycles
        ' IsFixedFinSpac keeps its earlier value.
        If (ARI.CicloSelezione Or ARI.CicloStampaMultipla) Then
            ARI.IsFixedFinSpac = True
            If ARI.PA = 0 Or ARI.PA = -1 Then
                ARI.IsFixedFinSpac = False
                ARI.PA = 0
            End If
        End If

        If Not ARI.IsGeomSpec Then
            '2015.07.23
            If (ARI.Geometria = ARI.GeoCod.P6021 And ARI.FinCod.MATER > 1 And ARI.PA < 2.5 And ARI.IsFixedFinSpac) Or (ARI.Geometria = ARI.GeoCod.P6016 And ARI.PA > 6 And ARI.FinCod.MATER > 1 And ARI.FinCod.MATER < 8) Then
                ARI.ErMesg = "WARNING: mistaken fin spacing"
                If ARI.RDT Then
                    Exit Sub
                End If
            End If
        End If
        ' Applies only to a fixed spacing. For example, PA 3.5 with FeZn tubes and fin material 7
        ' warns, while 4.0 does not.
        If ARI.TubMat = ARI.TubCod.FeZn And ARI.FinCod.MATER = 7 And ARI.IsFixedFinSpac And ARI.PA < 3.9 Then
            ARI.ErMesg = "WARNING: fin spacing  FeZn < 4 "
            If ARI.RDT Then
                Exit Sub
            End If
        End If
    End Sub

    ''' <summary>
    ''' Checks the tube material against the internal fluid, then checks face dimensions A and B
    ''' against limits. Those limits depend on the customer name, the Overall option, the geometry
    ''' code and the number of vertical coils.
    ''' </summary>
    Public Sub CheckInput2()
        Dim s As String
        Dim MaxOver As Short
        Dim MaxHB As Short

        ' Tube material codes below 5, and aluminium, are rejected for steam.
        If ARI.FluidoInt = ARI.FluidCod.Vapore And (ARI.TubMat < 5 Or ARI.TubMat = ARI.TubCod.alum) Then
            ARI.ErMesg = "WARNING: tube material not suitable for steam"
            If ARI.RDT Then
                Exit Sub
            End If
        End If

        If ARI.FluidoInt = ARI.FluidCod.Freon Then
            If ARI.FreoNum = ARI.FreoCod.Ammonia Then
                If (ARI.TubMat = ARI.TubCod.Cu) Or (ARI.TubMat = ARI.TubCod.CuSn) Or (ARI.TubMat = ARI.TubCod.CuNi10) Or (ARI.TubMat = ARI.TubCod.CuNi30) Or (ARI.TubMat = ARI.TubCod.alum) Then
                    ARI.ErMesg = "WARNING: tube material not suitable for AMMONIA"
                    If ARI.RDT Then
                        Exit Sub
                    End If
                End If
            End If
        End If

        ' The B limit for FeZn tubes with fin material 7 is 1600 unless a specific customer name
        ' raises it.
        MaxHB = 1600
        s = RTrim(ARI.REGISTRATION.Cliente)
        If s = "DALDENIA" Then MaxHB = 2280

        If ARI.TubMat = ARI.TubCod.FeZn And ARI.FinCod.MATER = 7 And ARI.QuotB > MaxHB Then
            ARI.ErMesg = "WARNING: dimension B >" & Str(MaxHB) & " galva. not possible"
            If ARI.RDT Then
                ' A positive FiltroDimensioni turns the dimension error into a shown-and-cleared
                ' message. The routine then continues to the next check instead of exiting.
                If Val(ARI.PERM.FiltroDimensioni) > 0 Then
                    LOCALSMsg()
                    ' Thirty spaces, so the first character is a space; CheckDataCycle reads this
                    ' as "no message".
                    ARI.ErMesg = "                              "
                Else
                    Exit Sub
                End If
            End If
        End If

        ' MaxHB is reused, and here it is reset to the general B limit before the per-customer
        ' overrides are applied.
        MaxOver = 5600
        MaxHB = 2400
        If s = "VELLATRO" Or s = "WRGD" Then MaxHB = 2520
        If s = "PELDADOR" Or Clien("GARLAVIA") Then MaxHB = 5000
        ' Overall raises the A limit from 5600 to 5900 and adds 80 to the current B limit, for
        ' example 2400 becomes 2480.
        If ARI.Overall Then
            MaxOver = 5900
            MaxHB = MaxHB + 80
        End If

        ' These assignments come after the Overall step and replace its A limit. Geometry codes
        ' below 4 give 8000, and the customer-name test after that wins over both.
        If ARI.Geometria < 4 Then MaxOver = 8000
        If s = "MIDENEX" Or s = "CYVONIX" Then MaxOver = 8600

        If ARI.IA > MaxOver Then
            ARI.ErMesg = "WARNING: dimension A >" & Str(MaxOver)
            If ARI.RDT Then
                If Val(ARI.PERM.FiltroDimensioni) > 0 Then
                    LOCALSMsg()
                    ARI.ErMesg = "                              "
                Else
                    Exit Sub
                End If
            End If
        End If

        ' The B limit scales with stacked coils. For example, 2480 with two vertical coils allows
        ' B up to 4960.
        MaxHB = MaxHB * ARI.NumOfVerticCoils
        If ARI.QuotB > MaxHB Then
            ARI.ErMesg = "WARNING: dimension B >" & Str(MaxHB)
            If ARI.RDT Then
                If Val(ARI.PERM.FiltroDimensioni) > 0 Then
                    LOCALSMsg()
                    ARI.ErMesg = "                              "
                Else
                    Exit Sub
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fills ARI.FinSpcs.Vals with candidate spacings and sets IDX1..IDX2 as the index range to
    ''' try. This happens only when the spacing is not fixed; with a fixed spacing both indices stay
    ''' 1.
    ''' </summary>
    Public Sub FinSpacingValues()
        ARI.FinSpcs.IDX2 = 1 : ARI.FinSpcs.IDX1 = 1

        ' Option Strict Off allows the Boolean to be compared with 0; False matches.
        If ARI.IsFixedFinSpac = 0 Then

            '3#################################################################
            If Trim(ARI.PASSO) = "P60-21" Then
                ARI.FinSpcs.Vals(1) = 2 : ARI.FinSpcs.Vals(2) = 2.5 : ARI.FinSpcs.Vals(3) = 3 : ARI.FinSpcs.Vals(4) = 4 : ARI.FinSpcs.Vals(5) = 5
                ARI.FinSpcs.Vals(6) = 6 : ARI.FinSpcs.Vals(7) = 7 : ARI.FinSpcs.Vals(8) = 8
                ARI.FinSpcs.IDX1 = 2 : ARI.FinSpcs.IDX2 = 5

                ' A PA of -1 selects the upper part of the table. Coming afterwards, the FeZn fin
                ' rule overrides it with indices 4..8, i.e. values 4 to 8.
                If DecP(ARI.Dati.PA) = -1 Then ARI.FinSpcs.IDX1 = 5 : ARI.FinSpcs.IDX2 = 8
                If (ARI.FinCod.MATER = ARI.FinCod.FeZn) Then ARI.FinSpcs.IDX1 = 4 : ARI.FinSpcs.IDX2 = 8

                ' The exit keeps the general table below from overwriting the P60-21 values.
                Exit Sub
            Else '3################################################################

                ' Nine candidates. The default range 1..5 covers 1.6 to 4.
                ARI.FinSpcs.Vals(1) = 1.6 : ARI.FinSpcs.Vals(2) = 2 : ARI.FinSpcs.Vals(3) = 2.5 : ARI.FinSpcs.Vals(4) = 3 : ARI.FinSpcs.Vals(5) = 4
                ARI.FinSpcs.Vals(6) = 5 : ARI.FinSpcs.Vals(7) = 6 : ARI.FinSpcs.Vals(8) = 7 : ARI.FinSpcs.Vals(9) = 8
                ARI.FinSpcs.IDX1 = 1 : ARI.FinSpcs.IDX2 = 5

                ' HeatOrCool 2 drops the smallest spacing from the range.
                If ARI.HeatOrCool = 2 Then ARI.FinSpcs.IDX1 = 2

                ' Each later rule overwrites earlier indices. For example, CuSn fins on P30-12 end
                ' with 3..4, i.e. 2.5 to 3.
                If Trim(ARI.PASSO) = "P30-12" Or Trim(ARI.PASSO) = "P30-16" Then ARI.FinSpcs.IDX2 = 4
                If (ARI.FinCod.MATER = ARI.FinCod.CuSn) Then ARI.FinSpcs.IDX1 = 3

                '3*###################################################################
                If (ARI.Geometria = ARI.GeoCod.P6016 And (ARI.FinCod.MATER = ARI.FinCod.Aisi304 Or ARI.FinCod.MATER = ARI.FinCod.Aisi316)) Then
                    ARI.FinSpcs.IDX1 = 2 : ARI.FinSpcs.IDX2 = 6
                End If

                ' As the last rule, this wins over all earlier ones. Aluminium fins on these
                ' geometries with PA -1 give indices 6..9, i.e. 5 to 8.
                If ((ARI.Geometria = ARI.GeoCod.P6016 Or ARI.Geometria = ARI.GeoCod.P4016) And ARI.FinCod.MATER = ARI.FinCod.alumin And DecP(ARI.Dati.PA) = -1) Then
                    ARI.FinSpcs.IDX1 = 6 : ARI.FinSpcs.IDX2 = 9
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets ARI.SurfFactVal and ARI.PowerTolerPerc. A calculation run without factors gets the
    ''' neutral values 1 and 0. Otherwise FC is read, and when ExecAriCalc is off it is scaled by
    ''' tube material. For example, FC 1.0 with Aisi316 tubes, geometry 3 and fin material 2 gives
    ''' 1.2.
    ''' </summary>
    Public Sub SurfaceFactor()
        Dim TmpSurf As Single

        If ARI.ExecAriCalc AndAlso Not ARI.WithFactors Then
            ARI.SurfFactVal = 1
            ARI.PowerTolerPerc = 0
        Else
            TmpSurf = DecP(ARI.Dati.FC)
            If ARI.ExecAriCalc = 0 Then
                If (ARI.Geometria <= 4) And (ARI.FinCod.MATER < 6) Then
                    If (ARI.TubMat = ARI.TubCod.Fe Or ARI.TubMat = ARI.TubCod.FeZn) Then TmpSurf = TmpSurf * 1.1
                    If (ARI.TubMat = ARI.TubCod.Aisi304 Or ARI.TubMat = ARI.TubCod.Aisi316) Then TmpSurf = TmpSurf * 1.2
                    If (ARI.TubMat = ARI.TubCod.CuNi10 Or ARI.TubMat = ARI.TubCod.CuNi30) Then TmpSurf = TmpSurf * 1.15
                End If
            End If

            ' The zero test comes after the multipliers, so an FC of 0 ends as 1 regardless of
            ' tube material.
            If TmpSurf = 0 Then TmpSurf = 1
            ARI.SurfFactVal = TmpSurf
            ARI.PowerTolerPerc = DecP(ARI.Dati.TOLER)
        End If
    End Sub

    ''' <summary>
    ''' Resets the calculated values before each check cycle so results from a previous run are not
    ''' reused. PesoSpecif and CalSpecif go to 1 rather than 0.
    ''' </summary>
    Public Sub AzzerCalculatedVals()
        ARI.UmidRel1 = 0
        ARI.EnteringWB = 0
        ARI.J1AirIn = 0
        ARI.X1gg = 0
        ARI.UmidRel2 = 0
        ARI.LeavingWB = 0
        ARI.J2AirIn = 0
        ARI.X2gg = 0
        ARI.T2Reqrd = 0
        ARI.UR2R = 0
        ARI.RC = 0
        ARI.QW = 0
        ARI.VW = 0
        ARI.DPWmH2O = 0
        ARI.PesoSpecif = 1 : ARI.CalSpecif = 1
        ARI.LiqConductiv = 0
        ARI.VIS = 0
        ARI.DeltaTDrop = 0
    End Sub

    ''' <summary>
    ''' Derives ARI.NewRefNum and copies it into FreoNum. Steam gets the Steam code. For Freon,
    ''' numRefrig 15 takes the character code of NewRefr; other values are mapped from the old code
    ''' set, and unmatched values pass through unchanged. For any other fluid, NewRefNum keeps its
    ''' previous value.
    ''' </summary>
    Public Sub ConverFreoCodes()
        Dim tStr As String = Left$(Trim$(ARI.Dati.TBU1), 1)

        ARI.IsNewRefr = True
        ' A leading "?" in TBU1 marks the refrigerant as not new.
        If tStr = "?" Then ARI.IsNewRefr = False

        '3##########################################################################
        If ARI.FluidoInt = ARI.FluidCod.Vapore Then
            ARI.NewRefNum = ARI.FreoCod.Steam
        End If

        If ARI.FluidoInt = ARI.FluidCod.Freon Then
            If Val(ARI.Dati.numRefrig) = 15 Then
                ARI.NewRefNum = Asc(ARI.Dati.NewRefr)
            Else
                Dim TmpVal As Short = Val(ARI.Dati.numRefrig)
                If TmpVal = ARI.FreoCodOld.R12 Then
                    TmpVal = ARI.FreoCod.R12
                ElseIf TmpVal = ARI.FreoCodOld.R22 Then
                    TmpVal = ARI.FreoCod.R22
                ElseIf TmpVal = ARI.FreoCodOld.R502 Then
                    TmpVal = ARI.FreoCod.R502
                ElseIf TmpVal = ARI.FreoCodOld.R134a Then
                    TmpVal = ARI.FreoCod.R134a
                ElseIf TmpVal = ARI.FreoCodOld.NH3 Then
                    TmpVal = ARI.FreoCod.Ammonia
                ElseIf TmpVal = ARI.FreoCodOld.R407C Then
                    TmpVal = ARI.FreoCod.R407C
                ElseIf TmpVal = ARI.FreoCodOld.R404A Then
                    TmpVal = ARI.FreoCod.R404A
                ElseIf TmpVal = ARI.FreoCodOld.R124 Then
                    TmpVal = ARI.FreoCod.R124
                ElseIf TmpVal = ARI.FreoCodOld.R507 Then
                    TmpVal = ARI.FreoCod.R507
                ElseIf TmpVal = ARI.FreoCodOld.R410A Then
                    TmpVal = ARI.FreoCod.R410A
                ElseIf TmpVal = ARI.FreoCodOld.R718 Then
                    TmpVal = ARI.FreoCod.Steam
                ElseIf TmpVal = ARI.FreoCodOld.R402A Then
                    TmpVal = ARI.FreoCod.R402A
                ElseIf TmpVal = ARI.FreoCodOld.R227 Then
                    TmpVal = ARI.FreoCod.R227
                ElseIf TmpVal = ARI.FreoCodOld.R23 Then
                    TmpVal = ARI.FreoCod.R23
                End If

                ARI.NewRefNum = TmpVal
            End If
        End If

        ARI.FreoNum = ARI.NewRefNum
    End Sub

    ''' <summary>
    ''' The order matters: old results are cleared and ErMesg is blanked before PrelimConver, so any
    ''' message seen afterwards comes from this cycle.
    ''' </summary>
    Public Sub CheckDataCycle()
        AzzerCalculatedVals()

        ARI.ErMesg = "                              " 'Width = 30 caratteri vuoti *** : Messaggi se non ok  ****

        PrelimConver()
        ' With RDT off, the cycle continues even after a PrelimConver message. The checks below
        ' still run only if the message is blank after PrelimFLUIDS.
        If Left$(ARI.ErMesg, 1) = " " Or ARI.RDT = 0 Then '  primo giro
            ConverFreoCodes()
            PrelimFLUIDS()
            If Left$(ARI.ErMesg, 1) = " " Then    'secondo giro
                CheckInputData()

                ' This pattern repeats after each check. With RDT set, the message is kept and
                ' control jumps to the final handling. Otherwise the message is shown; an error
                ' stops the chain, and a warning is cleared so the next check runs.
                If Left$(ARI.ErMesg, 1) <> " " Then '3***********************************
                    If ARI.RDT Then GoTo EndOfChecks  '3********************************************
                    LOCALSMsg()
                    If InStr(UCase(ARI.ErMesg), "WARNING:") = 0 Then GoTo EndOfChecks
                    ARI.ErMesg = "                              "
                End If

                CheckInput1()

                If Left$(ARI.ErMesg, 1) <> " " Then '4***********************************
                    If ARI.RDT Then GoTo EndOfChecks  '4********************************************
                    LOCALSMsg()
                    If InStr(UCase(ARI.ErMesg), "WARNING:") = 0 Then GoTo EndOfChecks
                    ARI.ErMesg = "                              "
                End If

                FaceDimens()

                If Left$(ARI.ErMesg, 1) <> " " Then '5***********************************
                    If ARI.RDT Then GoTo EndOfChecks  '5********************************************
                    LOCALSMsg()
                    If InStr(UCase(ARI.ErMesg), "WARNING:") = 0 Then GoTo EndOfChecks
                    ARI.ErMesg = "                              "
                End If

                CheckInput2()
                If Left$(ARI.ErMesg, 1) <> " " Then
                    If ARI.RDT Then GoTo EndOfChecks  '3********************************************
                End If
            End If '1
        End If

EndOfChecks:
        ' In non-RDT mode a remaining warning is shown and cleared. Every other remaining message
        ' is shown and prefixed with "*", so callers can tell the cycle failed.
        If Left$(ARI.ErMesg, 1) <> " " Then   '7*********************************************
            If ARI.RDT = 0 Then
                If InStr(UCase(ARI.ErMesg), "WARNING:") Then
                    LOCALSMsg()
                    ARI.ErMesg = "                              "
                    Exit Sub
                End If
            End If
            LOCALSMsg()
            ARI.ErMesg = "*" & ARI.ErMesg
        End If   '7******************************************************************
    End Sub

    ''' <summary>
    ''' For steam or Freon, copies NewRefNum into FreoNum, which relies on ConverFreoCodes having
    ''' run. It then seeds every saturation temperature with TE and reads TU. Other fluids leave
    ''' FreoNum at 0.
    ''' </summary>
    Public Sub FreonPrelim() '**************************************************
        ARI.FreoNum = 0
        If ARI.FluidoInt = ARI.FluidCod.Vapore Or ARI.FluidoInt = ARI.FluidCod.Freon Then
            ARI.FreoNum = ARI.NewRefNum
            ARI.EnvelopDrop = 0
            ARI.TE = DecP(ARI.Dati.trtv)
            ARI.FluidSaturTempAtMidPoint = ARI.TE
            ARI.FluidSaturTempAtDewPoint = ARI.TE
            ARI.FluidSaturTempAtBoilingPoint = ARI.TE
            ARI.FluidSaturTempAtInlet = ARI.TE
            ARI.TU = DecP(ARI.Dati.TliqTsurr)
            ' Bit 1 of OPTIONS means the input temperature is not the dew point. A leading "^" in
            ' TBU2 then forces dew point regardless.
            If (ARI.Dati.OPTIONS And 1) > 0 Then
                ARI.InputIsSaturTempAtDewPoint = False
            Else
                ARI.InputIsSaturTempAtDewPoint = True
            End If
            If Left$(ARI.Dati.TBU2, 1) = "^" Then ARI.InputIsSaturTempAtDewPoint = True 'temperatura
        End If
        If ARI.FluidoInt = ARI.FluidCod.Vapore Then ARI.FreoNum = ARI.FreoCod.Steam
    End Sub

    ''' <summary>
    ''' Sets ARI.Hinternal. The non-glycol branch uses the inner tube diameter, the mean of TE and
    ''' TU, and VW^0.8. The glycol branch keeps the largest of three Reynolds-based expressions,
    ''' each scaled by FreonPX, and z is the inner diameter divided by IA.
    ''' </summary>
    Public Sub InternalCoeff()
        Dim z As Single = ARI.CoilTubeDiamIn / ARI.IA
        If Not ARI.IsGlycol Then
            ARI.Hinternal = ((15 / ARI.CoilTubeDiamIn) ^ 0.2) * (2850 + 41.6 * ((ARI.TE + ARI.TU) / 2)) * (ARI.VW ^ 0.8)
        Else
            Dim Eq2 As Single = 0.023 * (ARI.NumOfRey ^ 0.8) * ARI.FreonPX
            ' Because 125 is subtracted, Eq3 is negative below a Reynolds number of about 1400 and
            ' is then never chosen.
            Dim Eq3 As Single = 0.116 * ((ARI.NumOfRey ^ 0.666) - 125) * (1 + (z ^ 0.666)) * ARI.FreonPX
            Dim Eq4 As Single = 1.86 * ((ARI.NumOfRey * z) ^ 0.333) * ARI.FreonPX

            ARI.Hinternal = Eq2
            If Eq3 > ARI.Hinternal Then ARI.Hinternal = Eq3
            If Eq4 > ARI.Hinternal Then ARI.Hinternal = Eq4
        End If
    End Sub
End Module
