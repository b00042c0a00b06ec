Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Partial Module COILS_ARI41067Mdl_2012
    Public Sub PrelimConver()

        '*******************************************************************************
        '*                                                                             *
        '*                      PROGRAM: COILS_ARI_4106_7.FRM                      *
        '*                                                                             *
        '*              CONVER - General Subroutines and Functions for              *
        '*                       Converting the input units                            *
        '*                                                                             *
        '*******************************************************************************

        '
        '************ SPECIAL GAS CHECK
        '

        If VB.Left(Trim(ARI.Dati.TBU1), 1) = "%" Then
            ARI.IsSpecialGas = True
            ARI.ExecAriCalc = True
            ARI.WithFactors = True
        Else
            ARI.IsSpecialGas = False
        End If

        '
        '************ SPECIAL SOLVENT CHECK ****************************************
        '
        If VB.Left(Trim(ARI.Dati.TBU1), 1) = "*" Then
            ARI.IsSolventConden = True
            ARI.ExecAriCalc = True
            ARI.WithFactors = True
        Else
            ARI.IsSolventConden = False
            AirConst.ChemicalCode = 1
        End If

        SetAirConstsWithSolvent()

        ' The geometry character is turned into its digit value, so "3" gives 3.
        ARI.Geometria = Asc(ARI.Dati.Geometria) - 48

        If ARI.Geometria = ARI.GeoCod.GeomSpec Then
            ARI.IsGeomSpec = True
            ReadGeomSpec()
            ARI.ExecAriCalc = True
            ARI.WithFactors = True
        Else
            ARI.IsGeomSpec = False
        End If

        If ARI.Dati.OverallFinned = "O" Then ARI.Overall = True Else ARI.Overall = False
        'DIFFERENTE IN RELEASE 41067A
        ARI.MaxDPW = DecP(ARI.Dati.DpwMax) * 1.2

        If ARI.SIUnits Then ARI.MaxDPW = ARI.MaxDPW / 9.81
        ARI.IsQwFromInput = DecP(ARI.Dati.litrih) > 0.0

        ARI.FluidoInt = Asc(ARI.Dati.FluidoInt) - 48

        '* Number of identical gases in air (used if %CO2, for example, gt 0)
        ARI.NcGas = Val(ARI.Dati.NcGas)
        ' A blank or non-positive gas count becomes 1.
        If ARI.NcGas < 1 Then ARI.NcGas = 1
        '*
        ' le variabili TEMP e PRESSARIA sono a seconda in
        ' SI rispettivamente C e Pa o GAS e kg/cm2
        ' con UNITS = 1 tutto deve essere in SI
        ARI.PRESS_Ata = DecP(ARI.Dati.PRESSARIA)

        If ARI.PRESS_Ata > 100 Then 'mm slm
            ' A value above 100 is read as altitude, not pressure, and turned into atmospheres:
            ' 333 gives 0.9671 and 1333 gives 0.9671*exp(-0.1128) ≈ 0.864.
            ARI.PRESS_Ata = 0.9671052631578947 * Math.Exp(-0.000112809 * (ARI.PRESS_Ata - 333))
        ElseIf ARI.SIUnits Then
            ' SI pressure is taken in bar, so 1.01325 becomes 1 atmosphere.
            ARI.PRESS_Ata = ARI.PRESS_Ata / 1.01325
        End If

        ' Zero pressure defaults to 1 atmosphere, so the density scaling further down never
        ' becomes zero.
        If ARI.PRESS_Ata = 0 Then ARI.PRESS_Ata = 1

        ARI.CROSS = Val(ARI.Dati.CROSS) = 1
        ARI.PARALLEL = Val(ARI.Dati.CROSS) = 2

        If Not (RTrim(ARI.PERM.User) = "GARLAVIA" Or ARI.ISDLL = 0) Then
            If Not (ARI.Geometria = ARI.GeoCod.P3012) Then
                If ARI.Geometria = ARI.GeoCod.P6016 Or ARI.Geometria = ARI.GeoCod.P3016 Then
                    Dim STDT As String = DateString
                    Dim gg As Short = Val(Mid(STDT, 1, 2))
                    Dim aa2 As Short = Val(Mid(STDT, Len(STDT) - 1, 2))
                    If aa2 > 0 And aa2 < 99 Then ARI.Geometria = 0
                    If aa2 = 0 And gg > 3 Then ARI.Geometria = 0
                ElseIf Not (ARI.Geometria = ARI.GeoCod.P4016 Or ARI.Geometria = ARI.GeoCod.P2522 Or ARI.Geometria = ARI.GeoCod.P2525 Or ARI.Geometria = ARI.GeoCod.P5440) Then
                    ARI.Geometria = 0
                End If
            End If
        End If
        ' Any geometry code of 0 or less stops the preparation here, before tube, fin and air
        ' values are derived.
        If ARI.Geometria <= 0 Then
            ARI.ErMesg = "WRONG COIL GEOMETRY CODE"
            Exit Sub
        End If

        '
        '* Check turbulars
        '
        ARI.IsTurboFin = False

        ' Turbo-fin codes are replaced by their base geometry, with only the flag kept, so
        ' GivePasso and TubDiam see the base code.
        If ARI.Geometria = ARI.GeoCod.p6016T Then
            ARI.Geometria = ARI.GeoCod.P6016
            ARI.IsTurboFin = True
        End If

        If ARI.Geometria = ARI.GeoCod.p3012T Then
            ARI.Geometria = ARI.GeoCod.P3012
            ARI.IsTurboFin = True
        End If

        GivePasso()

        '* GET TUBE DIAMETER AND THICKNESS: THEY CAN ONLY BE COMPUTED
        '* AS STANDARD IF THE MATERIAL IS AVAILABLE

        '* Material
        ARI.TubMat = Val(ARI.Dati.MatTubi)
        If Not ARI.IsGeomSpec Then TubDiam()
        ARI.TubThick = DecP(ARI.Dati.SpessTub)
        ' A zero thickness is replaced by the material standard, which works only if ChkTubMat
        ' accepts the tube material.
        If ARI.TubThick = 0 Then
            If Not ChkTubMat() Then
                ARI.ErMesg = "Cannot calculate standard thickness"
                Exit Sub
            Else
                ARI.TubThick = DecP(ARI.SpessTubStd)
            End If
        End If
        ' Inner diameter is the outer diameter less two walls, e.g. 12.7 - 2*0.4 = 11.9.
        ARI.CoilTubeDiamIn = ARI.CoilTubeOutDiam - ARI.TubThick * 2
        '* Material and thickness of fins
        ARI.FinCod.MATER = Val(ARI.Dati.MatAlet)
        ARI.FinMat = Val(ARI.Dati.MatAlet)
        ARI.YF = DecP(ARI.Dati.SpessAle)
        ARI.SpessAleStd = CalcSpessAleStd()
        ' A zero or negative fin thickness falls back to the standard fin thickness.
        If ARI.YF <= 0 Then ARI.YF = ARI.SpessAleStd

        ARI.ExtSurfFact = DecP(ARI.Dati.FA)
        ' A zero factor means no correction of the external surface.
        If ARI.ExtSurfFact = 0 Then ARI.ExtSurfFact = 1

        ARI.RC = DecP(ARI.Dati.RC)
        ' RC above 2 is read as scaled by 10000, so 3 becomes 0.0003.
        If ARI.RC > 2 Then ARI.RC = ARI.RC / 10000

        '*
        ' NR is the actual spacing in either Inches or mm

        ARI.NR = DecP(ARI.Dati.NR)
        ' CInt rounds to the nearest integer. A positive value here later selects the
        ' maximum-capacity rating.
        ARI.NrInput = CInt(ARI.NR)

        ARI.FinMatNam = FinMat(ARI.FinCod.MATER)
        '
        '* EVENTUALLY COMPUTES TE OR TU. THE COMPUTED VARIABLE IS IN TMED, SO FOR
        '* OIL FLUID IS TE (OR TU), IF TE AND TU ARE BOTH ZERO

        If ARI.FluidoInt = ARI.FluidCod.Olio Then
            '* controlla se è stata fornita TMED e la usa per il calcolo delle proprietà
            Dim v As Single
            v = DecP(ARI.Dati.TMED)
            ' TMED takes precedence for oil. Without it, the mean of TE and TU is used. If either
            ' is zero, an error is set, but the properties are still computed at 0.
            If v = 0 Then
                ARI.TE = DecP(ARI.Dati.TE)
                ARI.TU = DecP(ARI.Dati.TU)

                If ARI.TE <> 0 And ARI.TU <> 0 Then
                    v = (ARI.TE + ARI.TU) / 2
                Else
                    ARI.ErMesg = "Missing oil temp."
                End If
            End If

            ' For example, at 50 degrees this gives a density of 0.835, a cp of 0.498 and a
            ' conductivity of 0.111.
            ARI.PesoSpecif = 0.865 - 0.0006000001 * v
            ARI.CalSpecif = 0.454 + 0.0008733 * v
            ARI.LiqConductiv = 0.1143 - v / 16855
            ARI.VIS = ARI.PesoSpecif / 10 * Math.Exp(Math.Exp(-0.730314 + 771.016 / (v + 273)))
        End If

        ARI.IsRefrSpec = 0
        If ARI.FluidoInt = ARI.FluidCod.Freon Then
            ARI.IsRefrSpec = True
        End If

        'If Calculation not requested : cannot balance
        ARI.ResaMax = 0
        ' With a fin spacing given but neither outlet temperature nor capacity, the coil is rated
        ' at maximum capacity.
        If ARI.NrInput > 0 And DecP(ARI.Dati.t2) = 0 And DecP(ARI.Dati.KCALH) = 0 Then
            ARI.ResaMax = True
        End If

        'Calculates density at process condition !! BUT DENSITY IS NOT A CONST. SERVES ONLY FOR VOLUME --> MASS

        If DecP(ARI.Dati.KGM3) = 0 Then
            ' A missing density defaults to 1.225 kg/m3 before the pressure correction.
            ARI.KGM3 = 1.225
        Else
            ARI.KGM3 = DecP(ARI.Dati.KGM3)
        End If

        If Not ARI.IsSpecialGas Then 'calcola in funzione della pressione. Il caso speciale il fattore è corretto per la pressione
            ' Density scales linearly with pressure in atmospheres. A special gas input is already
            ' corrected, so it is left unscaled.
            ARI.KGM3 = ARI.KGM3 * ARI.PRESS_Ata
        End If

        'Calculates KGH (DryAirFlow) and m3h (actual Air flow). KGH/ KGM3 == m3h

        If DecP(ARI.Dati.m3h) = 0 Then
            'KGH is (DRY!) mass air flow in KG/H
            ARI.DryKGH = DecP(ARI.Dati.kgh)
            ' SI mass flow is per second and is converted to per hour.
            If ARI.SIUnits Then ARI.DryKGH = ARI.DryKGH * 3600
            'ActualAirMCH is the ACTUAL air flow
            ARI.ActualAirMCH = ARI.DryKGH / ARI.KGM3

            ' Standard volume always uses 1.225 kg/m3, so 1225 kg/h gives 1000 m3/h whatever the
            ' actual density is.
            ARI.StdMCH = ARI.DryKGH / 1.225
        ElseIf DecP(ARI.Dati.kgh) = 0 Then
            ARI.ActualAirMCH = DecP(ARI.Dati.m3h)
            If ARI.UNITS = 1 Then ARI.ActualAirMCH = ARI.ActualAirMCH * 3600
            ARI.DryKGH = ARI.ActualAirMCH * ARI.KGM3

            ARI.StdMCH = ARI.DryKGH / 1.225
        Else
            ' Giving both a volume and a mass flow is an error. Giving neither falls into the mass
            ' branch with zero flow.
            ARI.ErMesg = "air quantity"
        End If
    End Sub

    Public Sub PrelimFLUIDS()
        '*******************************************************************************
        '*                                                                             *
        '*                 PROGRAM: COILS_ARI_4106_7.FRM                      *
        '*                                                                             *
        '* FLUIDS - Fluid properties subroutine. The choices available are:            *
        '*          Water, User Specified properties, Super Heated Gas (Freon)     *
        '*                                                                             *
        '*******************************************************************************


        ARI.GasDensity = 1
        ARI.IsRF = 0 ' Rough Fluide
        Dim PortH, CalU As Single
        Dim ii As Short
        ' This Short is used as a flag, and True stores -1.
        ii = 0 'indica se bisogna calcolare le temperature di ingresso o uscita
        If ARI.FluidoInt = ARI.FluidCod.Acqua Then
            '*this should be updated in release 4.1 to consider non freezing mixes.
            ARI.PesoSpecif = 1
            ARI.CalSpecif = 1
            ARI.TE = DecP(ARI.Dati.TE)
            ARI.TU = DecP(ARI.Dati.TU)
            ARI.TempMed = (ARI.TE + ARI.TU) / 2

            ARI.VIS = 0.00161 * Math.Exp(1879.37 / (273 + ARI.TempMed))
            '*this equation becomes, at 100% water and Tmed = 50, 1.61/1000*Exp(1879.37/(273+50)) =
            '*.00081944 kg/m/s

        ElseIf ARI.FluidoInt = ARI.FluidCod.Speciale Then

            ARI.PesoSpecif = DecP(ARI.Dati.PesoSpec)
            ARI.CalSpecif = DecP(ARI.Dati.calSpec)
            ARI.LiqConductiv = DecP(ARI.Dati.conducib)
            ARI.VIS = DecP(ARI.Dati.viscos)
            ARI.TE = DecP(ARI.Dati.TE)
            ARI.TU = DecP(ARI.Dati.TU)

            ' A negative specific weight marks a rough fluid entered in g/l, so -1200 becomes 1.2.
            If ARI.PesoSpecif < 0 Then
                ARI.PesoSpecif = -ARI.PesoSpecif / 1000
                ARI.IsRF = True 'ROUGH FLUIDS ARE ENTERED IN G/L
            End If

            If ARI.SIUnits Then
                ' Specific heat is converted with 860/3600, so 4.186 becomes 1.0.
                ARI.CalSpecif = ARI.CalSpecif * 860 / 3600 'Assume that in Wm/C
                ARI.LiqConductiv = ARI.LiqConductiv * 0.86                'Changed 2015.01.09
            End If
        ElseIf ARI.FluidoInt = ARI.FluidCod.Vapore Then
            ' A steam position above 6 is cleared, and a cleared or zero position defaults to 1
            ' for geometry codes below 4, and to 6 otherwise.
            If DecP(ARI.Dati.PosizVap) > 6 Then ARI.Dati.PosizVap = " "
            If DecP(ARI.Dati.PosizVap) = 0 Then
                If ARI.Geometria < 4 Then
                    ARI.Dati.PosizVap = "1"
                Else
                    ARI.Dati.PosizVap = "6"
                End If
            End If
            ARI.PosizVap = CInt(DecP(ARI.Dati.PosizVap))
            ARI.TE = DecP(ARI.Dati.trtv)
            ' For steam, inlet and outlet both take the trtv temperature.
            ARI.TU = ARI.TE

        ElseIf ARI.FluidoInt = ARI.FluidCod.Freon Then
            ARI.TE = DecP(ARI.Dati.trtv)
            ARI.TU = ARI.TE
        Else
            ARI.TE = DecP(ARI.Dati.TE)
            ARI.TU = DecP(ARI.Dati.TU)
        End If

        ' Glycol maps to TubeSide code 1, and each code above 6 maps to its code minus 5, so 7
        ' becomes 2.
        If ARI.FluidoInt = ARI.FluidCod.Glycol Or ARI.FluidoInt > 6 Then
            Dim perc As Single
            perc = DecP(ARI.Dati.Perc)
            ARI.TubeSide.Perc = perc           'in percent
            'Prepare initialization parameters for Glycol
            If ARI.FluidoInt = ARI.FluidCod.Glycol Then
                ARI.TubeSide.FluidoInt = 1
            Else
                ARI.TubeSide.FluidoInt = ARI.FluidoInt - 5
            End If
            ' A missing inlet or outlet temperature means a balanced case, so properties are taken
            ' at TMED, or at whichever temperature is known.
            If ARI.TE = 0 Or ARI.TU = 0 Then  'caso bilanciato
                'the case of a balanced coil with Glycol is fully embedded into this routine, and indeed
                'CoilsAri is supposed to calculate TE and TU, as for Air in Balanced Coils

                ARI.TempMed = DecP(ARI.Dati.TMED)
                ARI.TubeSide.TE = ARI.TempMed
                ARI.TubeSide.TU = ARI.TempMed

                If ARI.TempMed = 0 Then
                    'kcal and lpm can be used in order to calculate TE and TU for Balanced Cases.
                    CalU = DecP(ARI.Dati.litrih)
                    If ARI.SIUnits Then CalU = CalU * 3600 'from seconds to hours
                    PortH = DecP(ARI.Dati.KCALH)
                    If ARI.SIUnits Then PortH = PortH * 860 'from kW to kcal/h

                    ' The outlet temperature is solved only when the inlet temperature, capacity
                    ' and flow are all given and positive.
                    If ARI.TE <> 0 AndAlso PortH > 0 AndAlso CalU > 0 Then ii = True


                    If ii Then 'Vogliamo calcolare anche la t uscita
                        ARI.TU = ARI.TE
                        ARI.TempMed = ARI.TE

                        ARI.TubeSide.TE = ARI.TE
                        ARI.TubeSide.TU = ARI.TU
                    ElseIf ARI.TE = 0 Then  't uscita data e t ingresso no
                        ARI.TempMed = ARI.TU
                        ARI.TubeSide.TE = ARI.TU
                        ARI.TubeSide.TU = ARI.TU
                    ElseIf ARI.TU = 0 Then  't ingresso  presente ma uscita no
                        ARI.TempMed = ARI.TE
                        ARI.TubeSide.TE = ARI.TE
                        ARI.TubeSide.TU = ARI.TE
                    Else
                        ARI.TempMed = (ARI.TE + ARI.TU) / 2
                        ARI.TubeSide.TE = ARI.TE
                        ARI.TubeSide.TU = ARI.TU
                    End If
                End If
            Else
                ARI.TempMed = (ARI.TE + ARI.TU) / 2
                ARI.TubeSide.TE = ARI.TE
                ARI.TubeSide.TU = ARI.TU
            End If
            ARI.TubeSide.TMED = ARI.TempMed

            'reset variables
            FluidProps(ARI.TubeSide, False)
            ' This loop recomputes the outlet temperature as PortH/(CalU*density*cp), e.g.
            ' 8600/(1000*1.05*0.9) ≈ 9.1 degrees. It stops when the change is under 0.1, on a
            ' FluidProps error, or after 20 passes.
            If ii Then
                'an iteration for checking possible results' convergence
                Dim nIter As Short = 0
                Dim TArif, Tentative As Single
                ARI.T1_Entering_DryBulb = DecP(ARI.Dati.t1)

                While True
                    nIter = nIter + 1

                    TArif = ARI.TU 'returned from subroutine via ARI structure.
                    If nIter > 20 Then
                        Exit While 'do not iterate infinitely (ed evitiamo ciclaggi se qualcosa va storto!)
                    End If

                    ARI.TempMed = (ARI.TE + ARI.TU) / 2
                    ARI.TubeSide.TU = ARI.TU
                    ARI.TubeSide.TMED = ARI.TempMed

                    FluidProps(ARI.TubeSide, False)

                    If Trim(ARI.TubeSide.ErMesg) <> "" Then
                        Exit While 'stop iteration in case of error.
                    End If

                    Tentative = PortH / (CalU * ARI.TubeSide.PesoSpecif * ARI.TubeSide.CalSpecif)

                    ' If the air enters hotter than the fluid, the fluid warms up, so the rise is
                    ' added; otherwise it is subtracted.
                    If ARI.T1_Entering_DryBulb > ARI.TE Then
                        ARI.TU = ARI.TE + Tentative
                    Else
                        ARI.TU = ARI.TE - Tentative
                    End If
                    If Math.Abs(ARI.TU - TArif) < 0.1 Then Exit While  'had already converged. Break
                End While

            End If

            ' Any error from FluidProps replaces the message set earlier.
            ARI.ErMesg = ARI.TubeSide.ErMesg
            ARI.VIS = ARI.TubeSide.VIS

            'If a rough fluid, shows properties automatically calculated
            ARI.PesoSpecif = ARI.TubeSide.PesoSpecif
            ARI.LiqConductiv = ARI.TubeSide.LiqConductiv
            ARI.CalSpecif = ARI.TubeSide.CalSpecif
            ' A density below 0.1 is flagged as a rough fluid.
            If ARI.PesoSpecif < 0.1 Then ARI.IsRF = True Else ARI.IsRF = 0
        End If
    End Sub


End Module
