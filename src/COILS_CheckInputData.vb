''' <summary>
''' Reads a coil's air-side input fields, works out whether the air is being heated or cooled, and
''' fills the shared ARI state with consistent entering and leaving air conditions and the required
''' power. CheckInputData parses the raw fields into the module's private values and applies the
''' unit and sign rules. It then picks a path, from the air temperatures alone or, when a power or
''' ResaMax is set, from FluidoInt, TE and TU, and calls AirCooling or AirHeating together with
''' AcquaFredda or AcquaCalda. The helpers test the parsed values to see which quantities were given
''' and derive the missing ones into ARI. Errors are reported only through ARI.ErMesg, and a final
''' check flags power values outside the handled cases.
''' </summary>
Module COILS_CheckInputData
    ''' <summary>
    ''' The i-prefixed values keep what was parsed from the input; ARI fields receive the derived
    ''' values. Because of this split, the helpers can still tell which quantities were given after
    ''' ARI has been filled in.
    ''' </summary>
    Private UR, XS, TBU, TS_aria, iT1, iUR1, iTBU1, iJ1, iT2, iUR2, iTBU2, iJ2, iKcalh, X, T, J, HJ As Single

    Public Sub CheckInputData()

        iT1 = DecP(ARI.Dati.t1)
        iUR1 = DecP(ARI.Dati.UR1)
        iTBU1 = DecP(ARI.Dati.TBU1)
        iJ1 = DecP(ARI.Dati.J1)
        iT2 = DecP(ARI.Dati.t2)
        iUR2 = DecP(ARI.Dati.UR2)
        iTBU2 = DecP(ARI.Dati.TBU2)
        iJ2 = DecP(ARI.Dati.J2)
        iKcalh = DecP(ARI.Dati.KCALH)

        ARI.IsSprayCoil = 0    'calculation with normal Pelnedor (false) or not

        ' A leaving wet-bulb field holding the text "Spr.C." marks a sprayer coil. Such a coil is
        ' always treated as heating.
        If Not ARI.Dati.TBU2 <> "Spr.C." Then
            ARI.IsSprayCoil = -1    'calculation with sprayer coil (true)
            ARI.HeatOrCool = 1  'sprayer coils assumed as heating
            ARI.CpAriaUmid_kcal = 0.24
        End If


        ' A negative entering wet bulb carries the humid-air specific heat instead. Zeroing it
        ' stops the wet-bulb path from using it as a temperature.
        If iTBU1 < 0 Then
            ARI.CpAriaUmid_kcal = -iTBU1
            iTBU1 = 0
        End If

        If ARI.SIUnits Then
            ' Only a positive J1 is an enthalpy to convert. A negative J1 is the humidity form
            ' handled below and must keep its value. Example: 50 × 860 / 3600 ≈ 11.94.
            If iJ1 > 0 Then
                iJ1 = iJ1 * 860 / 3600
            End If
            iJ2 = iJ2 * 860 / 3600
            ' Power is multiplied by 860, so 10 becomes 8600.
            iKcalh = iKcalh * 860
        End If

        If iJ1 < 0 Then
            ' The magnitude of a negative J1 is divided by 1000 and used as the humidity ratio, so
            ' -8 gives 0.008. It becomes a relative humidity, and the later code takes the
            ' relative-humidity path.
            iUR1 = Rel_Umid(iT1, -iJ1 / 1000, ARI.PRESS_Ata)
            iJ1 = 0
        End If

        ARI.T1_Entering_DryBulb = iT1
        ARI.UmidRel1 = iUR1
        ARI.EnteringWB = iTBU1
        ARI.J1AirIn = iJ1
        ARI.AirT2 = iT2
        ARI.UmidRel2 = iUR2
        ARI.LeavingWB = iTBU2
        ARI.J2AirIn = iJ2
        ARI.ReqPowerKcalh = iKcalh

        ' When only T2 and a positive power are known and TE exceeds T2, T1 is back-calculated
        ' from sensible heat. Example: with DryKGH × DryCp = 250 and power 5000, T1 = T2 - 20. The
        ' local copy is updated as well, because the branch tests read iT1.
        If ARI.TE > ARI.AirT2 And ARI.T1_Entering_DryBulb = 0 And ARI.ReqPowerKcalh > 0 Then
            ARI.T1_Entering_DryBulb = ARI.AirT2 - ARI.ReqPowerKcalh / (ARI.DryKGH * AirConst.DryCp)
            iT1 = ARI.T1_Entering_DryBulb
        End If

        ' With no power given and ResaMax off, the direction comes from the air temperatures
        ' alone. Equal temperatures, including both being zero, cannot be classified.
        If Not ((iKcalh <> 0) Or (ARI.ResaMax)) Then
            If iT1 > iT2 Then
                AirCooling()
                AcquaFredda()
            ElseIf iT1 < iT2 Then
                AirHeating()
                AcquaCalda()
            Else
                ARI.ErMesg = "MISSING AIR TEMPERATURE"
                Exit Sub
            End If
        ElseIf ARI.FluidoInt = ARI.FluidCod.Vapore Or ARI.FluidoInt = ARI.FluidCod.Freon And ARI.T1_Entering_DryBulb < ARI.TE Then
            AirHeating()
        ElseIf iT1 = 0 And iT2 <> 0 And ARI.TE = 0 And ARI.TU <> 0 Then
            ARI.ErMesg = "PLS CHANGE LAY-OUT: CANNOT FIX HEATING OR COOLING"
            Exit Sub

        ElseIf ((iT1 <> 0 And ARI.TE <> 0 And iT1 < ARI.TE) Or (iT1 <> 0 And ARI.TU <> 0 And iT1 < ARI.TU) Or (iT2 <> 0 And ARI.TE <> 0 And iT2 < ARI.TE) Or (ARI.TE <> 0 And ARI.TU <> 0 And ARI.TE > ARI.TU)) Then

            AcquaCalda()
            AirHeating()
        ElseIf ((iT1 <> 0 And ARI.TE <> 0 And iT1 > ARI.TE) Or (iT1 <> 0 And ARI.TU <> 0 And iT1 > ARI.TU) Or (iT2 <> 0 And ARI.TE <> 0 And iT2 > ARI.TE) Or (ARI.TE <> 0 And ARI.TU <> 0 And ARI.TE < ARI.TU)) Then

            ' A sprayer coil still goes through heating even when the temperatures indicate
            ' cooling.
            If ARI.IsSprayCoil Then
                AcquaCalda()
                AirHeating()
            Else
                AcquaFredda()
                AirCooling()
            End If

        ElseIf ARI.IsSprayCoil = 0 Then
            ARI.ErMesg = "DEFECTIVE LAY-OUT/9"
            Exit Sub
        End If

        J = 0  'is not a case of saturation

        ' J marks power and temperature combinations that are flagged as out of range. It is reset
        ' on each call because it is a module field.
        If ARI.ResaMax = 0 Then
            If ARI.TE < ARI.TU And ARI.AirT2 <> 0 And (ARI.AirT2 < ARI.TE Or ARI.T1_Entering_DryBulb < ARI.TU) Then
                ' cooling case: partial or total dehumidification
                J = 1
            Else
                If ARI.AirT2 = 0 And ARI.T1_Entering_DryBulb > ARI.TE Then
                    ' HJ is the enthalpy at TE with zero humidity. If the power exceeds what
                    ' cooling the inlet air down to that enthalpy could remove, J is set.
                    HJ = Enthalpy_Val_kcal(ARI.TE, 0, ARI.PRESS_Ata)
                    If ARI.ReqPowerKcalh > (ARI.J1AirIn - HJ) * ARI.DryKGH Then
                        J = 1
                        'KcalH required too high
                        'out of current models
                    End If
                End If
                If ARI.IsSprayCoil = 0 And J = 0 Then
                    ' is not the sprayer coil
                    If ARI.TE > ARI.TU And (ARI.AirT2 > ARI.TE Or ARI.T1_Entering_DryBulb > ARI.TU) Then
                        J = 1
                    End If
                End If
            End If
        End If
        ' This runs even after AirCooling or AirHeating set ErMesg, so their message can be
        ' replaced here.
        If J > 0 Then ARI.ErMesg = "WRONG kcal/h "
    End Sub

    Private Sub AirCooling()

        ARI.HeatOrCool = 2

        ' The three blocks run in order, and each reads ARI fields that an earlier block may have
        ' recomputed. When several inlet quantities are given, the first one given (relative
        ' humidity, then wet bulb, then enthalpy) determines the state.
        If iT1 <> 0 And iUR1 <> 0 Then
            ARI.X1gg = AbsHumid(ARI.T1_Entering_DryBulb, ARI.UmidRel1, ARI.PRESS_Ata)
            ARI.J1AirIn = AirEnthal(ARI.T1_Entering_DryBulb, ARI.X1gg)
            ARI.EnteringWB = WetBulb(ARI.J1AirIn, ARI.T1_Entering_DryBulb, ARI.X1gg, ARI.PRESS_Ata)
        End If
        If iT1 <> 0 And iTBU1 <> 0 Then
            ARI.X1gg = AbsHumid1(ARI.T1_Entering_DryBulb, ARI.EnteringWB, ARI.PRESS_Ata)
            ARI.J1AirIn = AirEnthal(ARI.T1_Entering_DryBulb, ARI.X1gg)
            ARI.UmidRel1 = Rel_Umid(ARI.T1_Entering_DryBulb, ARI.X1gg, ARI.PRESS_Ata)

        End If
        If iT1 <> 0 And iJ1 <> 0 Then
            ARI.X1gg = Abs_Humid_2_kcal(ARI.T1_Entering_DryBulb, ARI.J1AirIn)
            ARI.UmidRel1 = Rel_Umid(ARI.T1_Entering_DryBulb, ARI.X1gg, ARI.PRESS_Ata)
            TBU = WetBulb(ARI.J1AirIn, ARI.T1_Entering_DryBulb, ARI.X1gg, ARI.PRESS_Ata)
            ARI.EnteringWB = TBU
        End If
        ' The raw field is re-read because iTBU1 was zeroed. Cp is recomputed from the inlet
        ' humidity unless it was supplied through a negative wet bulb, and for a sprayer coil this
        ' replaces the earlier 0.24.
        If ARI.Dati.TBU2 = "Spr.C." Or DecP(ARI.Dati.TBU1) >= 0 Then
            ARI.CpAriaUmid_kcal = AirConst.DryCp + AirConst.SteamSensible2 * ARI.X1gg
        End If

        ' This is checked only after the inlet blocks, which were all skipped when T1 is zero.
        If iT1 = 0 Then
            ARI.ErMesg = "MISSING T1"
            Exit Sub
        End If

        If ARI.ResaMax = 0 Then

            If Not iT2 = 0 And iUR2 > 0 Then
                ARI.X2gg = AbsHumid(ARI.AirT2, ARI.UmidRel2, ARI.PRESS_Ata)
                ARI.J2AirIn = AirEnthal(ARI.AirT2, ARI.X2gg)
                ARI.LeavingWB = WetBulb(ARI.J2AirIn, ARI.AirT2, ARI.X2gg, ARI.PRESS_Ata)
            End If
            If Not iT2 = 0 And iTBU2 <> 0 Then
                ARI.X2gg = AbsHumid1(ARI.AirT2, ARI.LeavingWB, ARI.PRESS_Ata)
                ARI.J2AirIn = AirEnthal(ARI.AirT2, ARI.X2gg)
                ARI.UmidRel2 = Rel_Umid(ARI.AirT2, ARI.X2gg, ARI.PRESS_Ata)
            End If
            If Not iT2 = 0 And iJ2 <> 0 Then
                ARI.X2gg = Abs_Humid_2_kcal(ARI.AirT2, ARI.J2AirIn)
                ARI.UmidRel2 = Rel_Umid(ARI.AirT2, ARI.X2gg, ARI.PRESS_Ata)
                ARI.LeavingWB = WetBulb(ARI.J2AirIn, ARI.AirT2, ARI.X2gg, ARI.PRESS_Ata)
            End If
            If iT2 = 0 And iKcalh = 0 And iJ2 = 0 Then
                ARI.ErMesg = "MISSING T2"
                Exit Sub
            End If
            ' With only the two temperatures given, the load is purely sensible. Example: 1000 ×
            ' 0.24 × (30 - 20) = 2400. Setting RC to 1 records this for later calls.
            If ARI.RC = 0 And iT1 <> 0 And iT2 <> 0 And iUR1 = 0 And iTBU1 = 0 And iJ1 = 0 And iUR2 = 0 And iTBU2 = 0 And iJ2 = 0 Then
                ARI.ReqPowerKcalh = ARI.DryKGH * ARI.CpAriaUmid_kcal * (ARI.T1_Entering_DryBulb - ARI.AirT2)
                ARI.UmidRel1 = 0
                ARI.EnteringWB = 0
                ARI.J1AirIn = 0
                ARI.UmidRel2 = 0
                ARI.LeavingWB = 0
                ARI.J2AirIn = 0
                ARI.RC = 1
                Exit Sub
            End If
            ' RC divides the sensible load, so a sensible load of 2400 with RC 0.8 gives 3000.
            If iT1 <> 0 And iT2 <> 0 And ARI.RC > 0 Then
                ARI.ReqPowerKcalh = ARI.DryKGH * ARI.CpAriaUmid_kcal * (ARI.T1_Entering_DryBulb - ARI.AirT2) / ARI.RC
                Exit Sub
            End If
            If iKcalh = 0 Then
                If ARI.J2AirIn <> 0 Then
                    ' Example: (12 - 9) × 1000 = 3000.
                    ARI.ReqPowerKcalh = ARI.DryKGH * (ARI.J1AirIn - ARI.J2AirIn)
                    Exit Sub
                End If
            Else
                'WARNING BELOW CHANGED 27/10/2008
                If iT2 = 0 And iUR2 <= 0 And iTBU2 = 0 And iJ2 = 0 And
                iT1 <> 0 And iUR1 <> 0 Then
                    ARI.ReqPowerKcalh = iKcalh
                    ARI.AirT2 = ARI.T1_Entering_DryBulb
                    ARI.UmidRel2 = 0
                    ARI.LeavingWB = 0
                    ARI.X2gg = 0
                End If

                ' RC is taken from the raw field, so only an RC that was actually given triggers
                ' this. Example: 3000 × 0.8 / (0.24 × 1000) = 10, so T2 = T1 - 10.
                If iT1 <> 0 And DecP(ARI.Dati.RC) <> 0 Then
                    ARI.AirT2 = ARI.T1_Entering_DryBulb - iKcalh * ARI.RC / (ARI.CpAriaUmid_kcal * ARI.DryKGH)
                    Exit Sub
                End If
                ' There is no exit here. The later blocks are skipped because they test iT2 and
                ' iT1, which are unchanged.
                If iT1 <> 0 And iUR1 = 0 And iTBU1 = 0 And iJ1 = 0 And iT2 = 0 Then
                    ARI.AirT2 = ARI.T1_Entering_DryBulb - ARI.ReqPowerKcalh / ARI.CpAriaUmid_kcal / ARI.DryKGH
                    ARI.UmidRel1 = 0
                    ARI.EnteringWB = 0
                    ARI.J1AirIn = 0
                    ARI.UmidRel2 = 0
                    ARI.LeavingWB = 0
                    ARI.J2AirIn = 0
                    ARI.RC = 1
                End If
                If iT2 <> 0 And iUR2 <= 0 And iTBU2 = 0 And iJ2 = 0 And iT1 = 0 Then
                    ARI.T1_Entering_DryBulb = ARI.AirT2 + ARI.ReqPowerKcalh / ARI.CpAriaUmid_kcal / ARI.DryKGH
                    ARI.UmidRel1 = 0
                    ARI.EnteringWB = 0
                    ARI.J1AirIn = 0
                    ARI.UmidRel2 = 0
                    ARI.LeavingWB = 0
                    ARI.J2AirIn = 0
                    ARI.RC = 1
                End If
                If iT1 <> 0 And iT2 <> 0 And (iUR1 <> 0 Or iTBU1 <> 0 Or iJ1 <> 0) Then
                    ' The power is taken as a total enthalpy drop. T2 and the new enthalpy then
                    ' fix the outlet humidity and wet bulb.
                    ARI.J2AirIn = ARI.J1AirIn - ARI.ReqPowerKcalh / ARI.DryKGH
                    X = Abs_Humid_2_kcal(ARI.AirT2, ARI.J2AirIn)
                    ARI.X2gg = X
                    ARI.UmidRel2 = Rel_Umid(ARI.AirT2, ARI.X2gg, ARI.PRESS_Ata)
                    TS_aria = ARI.AirT2
                    XS = ARI.X2gg
                    TBU = WetBulb(ARI.J2AirIn, TS_aria, XS, ARI.PRESS_Ata)
                    ARI.LeavingWB = TBU
                End If
                ' T2 together with an outlet humidity and a power overdetermines the state. This
                ' is checked only after the block above has already written outlet values.
                If iT2 <> 0 And (iUR2 > 0 Or iTBU2 <> 0 Or iJ2 <> 0) Then
                    ARI.ErMesg = "DEFECTIVE LAY-OUT / 6"
                    Exit Sub
                End If
            End If
        End If
    End Sub

    Private Sub AirHeating()

        ARI.HeatOrCool = 1
        ' In heating the load is all sensible, so RC is fixed at 1.
        ARI.RC = 1
        'case too many humid,tbu or j
        If iT1 <> 0 And iUR1 <> 0 Then
            ARI.X1gg = AbsHumid(ARI.T1_Entering_DryBulb, ARI.UmidRel1, ARI.PRESS_Ata)
            ARI.J1AirIn = AirEnthal(ARI.T1_Entering_DryBulb, ARI.X1gg)
            ARI.EnteringWB = WetBulb(ARI.J1AirIn, ARI.T1_Entering_DryBulb, ARI.X1gg, ARI.PRESS_Ata)
        End If
        If iT1 <> 0 And iTBU1 <> 0 Then
            ARI.X1gg = AbsHumid1(ARI.T1_Entering_DryBulb, ARI.EnteringWB, ARI.PRESS_Ata)
            ARI.J1AirIn = AirEnthal(ARI.T1_Entering_DryBulb, ARI.X1gg)
            ARI.UmidRel1 = Rel_Umid(ARI.T1_Entering_DryBulb, ARI.X1gg, ARI.PRESS_Ata)
        End If
        If iT1 <> 0 And iJ1 <> 0 Then
            ARI.X1gg = Abs_Humid_2_kcal(ARI.T1_Entering_DryBulb, ARI.J1AirIn)
            ARI.UmidRel1 = Rel_Umid(ARI.T1_Entering_DryBulb, ARI.X1gg, ARI.PRESS_Ata)
            ARI.EnteringWB = WetBulb(ARI.J1AirIn, ARI.T1_Entering_DryBulb, ARI.X1gg, ARI.PRESS_Ata)
        End If
        ' IsSprayCoil here matches the "Spr.C." test used in AirCooling.
        If ARI.IsSprayCoil Or DecP(ARI.Dati.TBU1) >= 0 Then
            ARI.CpAriaUmid_kcal = AirConst.DryCp + AirConst.SteamSensible2 * ARI.X1gg
        End If

        If ARI.ResaMax = 0 Then

            'CASE ETYA,1A OR ETYA,1B RECOGNIZED, OTHER CASES USELESS
            If iT1 <> 0 And iT2 <> 0 Then
                ' Heating uses volume flow times density instead of DryKGH. Example: 1000 × 1.2 ×
                ' 0.24 × (40 - 20) = 5760.
                ARI.ReqPowerKcalh = ARI.ActualAirMCH * ARI.CpAriaUmid_kcal * ARI.KGM3 * (ARI.AirT2 - ARI.T1_Entering_DryBulb)
            ElseIf ARI.IsSprayCoil = 0 Then
                If iT1 <> 0 And iKcalh <> 0 Then
                    ARI.AirT2 = ARI.ReqPowerKcalh / ARI.KGM3 / ARI.CpAriaUmid_kcal / ARI.ActualAirMCH + ARI.T1_Entering_DryBulb
                ElseIf iT2 <> 0 And iKcalh <> 0 Then
                    ARI.T1_Entering_DryBulb = ARI.AirT2 - ARI.ReqPowerKcalh / ARI.KGM3 / ARI.CpAriaUmid_kcal / ARI.ActualAirMCH
                Else
                    ARI.ErMesg = "Missing input data of air"
                End If
            End If

        End If

    End Sub

End Module
