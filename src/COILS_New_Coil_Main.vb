''' <summary>
''' Prepares the input record for the shared coil solver Faco from the current unit's entry in inp
''' and from the global selection values, runs the solver, and copies power, water pressure drop,
''' water flow or temperature, leaving air temperature and condensate back into PUBLIC_DEFS.
''' COIL_CALC drives the sequence. It fills COILS_Module1_2012.InData, calls SafetyFactors to scale
''' InData.FC before the solve, calls Faco, then calls DpwMultipliers to scale OutData.w after it,
''' so each helper must stay on its side of Faco. Both helpers choose their factors from the fan
''' type of the unit at ActualPos, the Fun and NR globals, the coil count and whether a glycol index
''' is set. Both fold several fan types into one default set of factors. All state is shared through
''' module-level records, so the routines return nothing and rely on ActualPos pointing at the unit
''' being computed.
''' </summary>
Module COILS_New_Coil_Main
    '-------------------------------------------------------------------------------
    'COILS - Main Module
    '-------------------------------------------------------------------------------
    Public Sub COILS_Main()


    End Sub


    ''' <summary>
    ''' Scales the correction InData.FC in place before Faco runs, choosing multipliers from the fan
    ''' type of the unit at ActualPos, the Fun and NR globals, the coil count and whether
    ''' GlycolConcIdx is above zero. Factors within a branch multiply together. For example, fan
    ''' type 6 with Fun = 1, NR = 1 and glycol gives FC × 0.91 × 0.98, about FC × 0.892. Fan types
    ''' that reach no branch leave FC unchanged.
    ''' </summary>
    Private Sub SafetyFactors(ByVal GlycolConcIdx As Int16)
        ' The fan type is copied into a local Int16, so the remapping below changes only this
        ' routine's choice of factors and not the stored unit data.
        Dim FanType As Int16 = PELNEDOR.PUBLIC_DEFS.inp(PELNEDOR.PUBLIC_DEFS.ActualPos).FanType
        Select Case FanType
            ' ES and ESR fans return before any factor, so FC keeps the value COIL_CALC built.
            ' This exit also comes ahead of the series-under-development override below.
            Case 15, 16 : Exit Sub ' ES, ESR fans
            Case 17, 18 : FanType = 0           ' Limolo

        End Select

        ' Types 7, 14, 21, 4, 23, 24, 25, 19 and 20 are set to 0, so they take the default factors
        ' in the FanType <= 0 block.
        If FanType = 7 Then FanType = 0
        If FanType = 14 Then FanType = 0
        If FanType = 21 Then FanType = 0
        If FanType = 4 Then FanType = 0
        If FanType = 23 Then FanType = 0 ' K
        If FanType = 24 Then FanType = 0 ' O
        If FanType = 25 Then FanType = 0 ' BARSS
        'MEMO PSE CHANGES 9.2.1
        If FanType = 19 Then FanType = 0 ' Depression
        If FanType = 20 Then FanType = 0 ' Depression


        ' NumOfCoils matters only in branches that test for 1 or 2 coils. Any other count follows
        ' the path written for the non-matching case.
        Dim NumOfCoils As Int16 = PELNEDOR.PUBLIC_DEFS.inp(PELNEDOR.PUBLIC_DEFS.ActualPos).NumOfCoils

        ' When the series is flagged as under development, every fan type except ES and ESR takes
        ' the default factors.
        If PELNEDOR.PUBLIC_DEFS.Is_SERIES_UNDER_DEVELOPEMENT Then FanType = 0 : '12.0.1.0 ABOLISH FACTORS FOR SERIES UNDER DEV
        ' Default factors: Fun = 1 gives FC × 0.82, times 1.1 more when NR = 1 (0.902 overall),
        ' whether or not glycol is used. Fun = 2 gives 0.74 with glycol and 0.94 with water. Other
        ' Fun values leave FC untouched. The Exit Sub keeps the fan-specific blocks below from
        ' stacking on top.
        If FanType <= 0 Then
            If GlycolConcIdx > 0 Then

                If PELNEDOR.PUBLIC_DEFS.Fun = 1 Then
                    PELNEDOR.COILS_Module1_2012.InData.FC = PELNEDOR.COILS_Module1_2012.InData.FC * 0.82
                    If PELNEDOR.PUBLIC_DEFS.NR = 1 Then PELNEDOR.COILS_Module1_2012.InData.FC = PELNEDOR.COILS_Module1_2012.InData.FC * 1.1
                ElseIf PELNEDOR.PUBLIC_DEFS.Fun = 2 Then
                    PELNEDOR.COILS_Module1_2012.InData.FC = PELNEDOR.COILS_Module1_2012.InData.FC * 0.74
                End If

            Else

                If PELNEDOR.PUBLIC_DEFS.Fun = 1 Then
                    PELNEDOR.COILS_Module1_2012.InData.FC = PELNEDOR.COILS_Module1_2012.InData.FC * 0.82
                    If PELNEDOR.PUBLIC_DEFS.NR = 1 Then PELNEDOR.COILS_Module1_2012.InData.FC = PELNEDOR.COILS_Module1_2012.InData.FC * 1.1
                ElseIf PELNEDOR.PUBLIC_DEFS.Fun = 2 Then
                    PELNEDOR.COILS_Module1_2012.InData.FC = PELNEDOR.COILS_Module1_2012.InData.FC * 0.94
                End If

            End If

            Exit Sub
        End If

        ' Fan types 12 and 25 get a first factor from Fun and NR, then a glycol factor on top;
        ' water gets no second factor. Example: Fun = 1, NR = 4, glycol and two coils gives 0.96 ×
        ' 0.97 × 1.03 ≈ 0.959.
        If FanType = 12 Or FanType = 25 Then
            ' Safety factors for "K" axial fan, Depression
            If PELNEDOR.PUBLIC_DEFS.Fun = 1 Then
                ' NR 1, 2 and 3 all give 0.94. Any other NR, including a fractional value such as
                ' 2.5, falls to 0.96.
                If PELNEDOR.PUBLIC_DEFS.NR = 1 Then
                    PELNEDOR.COILS_Module1_2012.InData.FC = PELNEDOR.COILS_Module1_2012.InData.FC * 0.94
                ElseIf PELNEDOR.PUBLIC_DEFS.NR = 2 Then
                    PELNEDOR.COILS_Module1_2012.InData.FC = PELNEDOR.COILS_Module1_2012.InData.FC * 0.94
                ElseIf PELNEDOR.PUBLIC_DEFS.NR = 3 Then
                    PELNEDOR.COILS_Module1_2012.InData.FC = PELNEDOR.COILS_Module1_2012.InData.FC * 0.94
                Else
                    PELNEDOR.COILS_Module1_2012.InData.FC = PELNEDOR.COILS_Module1_2012.InData.FC * 0.96
                End If
            Else
                ' With Fun other than 1, NR = 3 takes 0.92 and every other NR takes 0.96.
                If PELNEDOR.PUBLIC_DEFS.NR = 3 Then 'memo PSE cambiato da 0.96 a 0.92
                    PELNEDOR.COILS_Module1_2012.InData.FC = PELNEDOR.COILS_Module1_2012.InData.FC * 0.92
                Else
                    PELNEDOR.COILS_Module1_2012.InData.FC = PELNEDOR.COILS_Module1_2012.InData.FC * 0.96
                End If
            End If

            If GlycolConcIdx > 0 Then
                ' Safety factors for "K" axial fan, glycol
                If PELNEDOR.PUBLIC_DEFS.Fun = 1 Then
                    PELNEDOR.COILS_Module1_2012.InData.FC = PELNEDOR.COILS_Module1_2012.InData.FC * 0.97
                    ' The 1.03 is applied after 0.97, so the glycol step for a two-coil unit nets
                    ' 0.97 × 1.03 ≈ 0.999.
                    If NumOfCoils = 2 Then PELNEDOR.COILS_Module1_2012.InData.FC = PELNEDOR.COILS_Module1_2012.InData.FC * 1.03
                Else
                    PELNEDOR.COILS_Module1_2012.InData.FC = PELNEDOR.COILS_Module1_2012.InData.FC * 0.94
                End If

            Else
                ' Safety factors for "K" axial fan, Depression
                ' Depression calculations are only water
                ' N/A
            End If
        ElseIf FanType = 6 Or FanType = 11 Then
            ' Safety factors for AKB, BKR (ECS & WH) axial fan, Depression
            If PELNEDOR.PUBLIC_DEFS.Fun = 1 Then
                ' For fan types 6 and 11, Fun = 1 reduces FC: 0.91 when NR = 1, 0.8 otherwise.
                ' Other Fun values raise it: 1.02 when NR = 3, 1.05 otherwise.
                If PELNEDOR.PUBLIC_DEFS.NR = 1 Then
                    PELNEDOR.COILS_Module1_2012.InData.FC = PELNEDOR.COILS_Module1_2012.InData.FC * 0.91
                Else
                    PELNEDOR.COILS_Module1_2012.InData.FC = PELNEDOR.COILS_Module1_2012.InData.FC * 0.8
                End If

            Else
                If PELNEDOR.PUBLIC_DEFS.NR = 3 Then
                    PELNEDOR.COILS_Module1_2012.InData.FC = PELNEDOR.COILS_Module1_2012.InData.FC * 1.02
                Else
                    PELNEDOR.COILS_Module1_2012.InData.FC = PELNEDOR.COILS_Module1_2012.InData.FC * 1.05
                End If
            End If

            If GlycolConcIdx > 0 Then
                ' Safety factors for AKB, BKR (ECS & WH) axial fan, glycol

                If PELNEDOR.PUBLIC_DEFS.Fun = 1 Then
                    ' The glycol factor multiplies the one already applied. For example, Fun = 2
                    ' with NR = 3 gives 1.02 × 0.93 ≈ 0.949.
                    PELNEDOR.COILS_Module1_2012.InData.FC = PELNEDOR.COILS_Module1_2012.InData.FC * 0.98
                Else
                    PELNEDOR.COILS_Module1_2012.InData.FC = PELNEDOR.COILS_Module1_2012.InData.FC * 0.93
                End If

            Else
                ' Safety factors for AKB, BKR (ECS & WH) axial fan, Depression
                ' Depression calculations are only water ' N/A
            End If

        ElseIf FanType = 2 Or FanType = 8 Then
            ' Safety factors for BSKR (ECS & WH) axial fan, Depression
            If PELNEDOR.PUBLIC_DEFS.Fun = 1 Then
                ' For fan types 2 and 8, both NR cases give 0.9, so Fun = 1 lowers FC by 10% for
                ' any NR. Other Fun values get no first factor.
                If PELNEDOR.PUBLIC_DEFS.NR = 1 Then
                    PELNEDOR.COILS_Module1_2012.InData.FC = PELNEDOR.COILS_Module1_2012.InData.FC * 0.9
                Else
                    PELNEDOR.COILS_Module1_2012.InData.FC = PELNEDOR.COILS_Module1_2012.InData.FC * 0.9
                End If
            End If

            If GlycolConcIdx > 0 Then
                ' Safety factors for BSKR (ECS & WH) axial fan, glycol
                If PELNEDOR.PUBLIC_DEFS.Fun = 2 Then
                    PELNEDOR.COILS_Module1_2012.InData.FC = PELNEDOR.COILS_Module1_2012.InData.FC * 0.9
                Else
                    PELNEDOR.COILS_Module1_2012.InData.FC = PELNEDOR.COILS_Module1_2012.InData.FC * 0.9
                    ' A two-coil glycol unit with Fun other than 2 nets 0.9 × 1.09 = 0.981 from
                    ' this step. With the earlier 0.9 for Fun = 1, that is about 0.883 in total.
                    If NumOfCoils = 2 Then PELNEDOR.COILS_Module1_2012.InData.FC = PELNEDOR.COILS_Module1_2012.InData.FC * 1.09
                End If
            ElseIf NumOfCoils = 1 Then
                ' Safety factors for BSKR (ECS & WH) axial fan, Depression
                If PELNEDOR.PUBLIC_DEFS.Fun = 2 Then
                    ' Water units with exactly one coil take 0.97 when Fun = 2 and 0.92 otherwise.
                    ' Water units with any other coil count get no factor here.
                    PELNEDOR.COILS_Module1_2012.InData.FC = PELNEDOR.COILS_Module1_2012.InData.FC * 0.97
                Else
                    PELNEDOR.COILS_Module1_2012.InData.FC = PELNEDOR.COILS_Module1_2012.InData.FC * 0.92
                End If
            End If

        ElseIf FanType = 3 Then
            ' Safety factors for H centrifugal fan, Depression
            If PELNEDOR.PUBLIC_DEFS.Fun = 1 Then
                ' Fan type 3 always receives a first factor: 0.9 or 0.86 for Fun = 1 depending on
                ' NR, and 0.94 otherwise. A glycol factor follows when GlycolConcIdx > 0.
                If PELNEDOR.PUBLIC_DEFS.NR = 1 Then
                    PELNEDOR.COILS_Module1_2012.InData.FC = PELNEDOR.COILS_Module1_2012.InData.FC * 0.9
                Else
                    PELNEDOR.COILS_Module1_2012.InData.FC = PELNEDOR.COILS_Module1_2012.InData.FC * 0.86
                End If
            Else
                PELNEDOR.COILS_Module1_2012.InData.FC = PELNEDOR.COILS_Module1_2012.InData.FC * 0.94
            End If

            If GlycolConcIdx > 0 Then
                ' Safety factors for H centrifugal fan, glycol
                If PELNEDOR.PUBLIC_DEFS.Fun = 2 Then
                    PELNEDOR.COILS_Module1_2012.InData.FC = PELNEDOR.COILS_Module1_2012.InData.FC * 0.92
                Else
                    PELNEDOR.COILS_Module1_2012.InData.FC = PELNEDOR.COILS_Module1_2012.InData.FC * 0.93
                End If
            Else
                ' N/A
            End If

        ElseIf FanType = 1 Or FanType = 10 Then
            ' Safety factors for ALG, ALJ (ECS & WH) centrifugal fan, Depression
            If PELNEDOR.PUBLIC_DEFS.Fun = 1 Then
                ' Fan types 1 and 10 get a first factor only for Fun = 1. With glycol, a second
                ' factor of 0.95 (Fun = 2) or 0.98 is applied.
                If PELNEDOR.PUBLIC_DEFS.NR = 1 Then
                    PELNEDOR.COILS_Module1_2012.InData.FC = PELNEDOR.COILS_Module1_2012.InData.FC * 0.9
                Else
                    PELNEDOR.COILS_Module1_2012.InData.FC = PELNEDOR.COILS_Module1_2012.InData.FC * 0.8
                End If
            End If

            If GlycolConcIdx > 0 Then
                ' Safety factors for ALG, ALJ (ECS & WH) centrifugal fan, glycol
                If PELNEDOR.PUBLIC_DEFS.Fun = 2 Then
                    PELNEDOR.COILS_Module1_2012.InData.FC = PELNEDOR.COILS_Module1_2012.InData.FC * 0.95
                Else
                    PELNEDOR.COILS_Module1_2012.InData.FC = PELNEDOR.COILS_Module1_2012.InData.FC * 0.98
                End If
            Else
                ' N/A
            End If

        ElseIf FanType = 5 Or FanType = 13 Then
            ' Safety factors for BSNT (ECS & WH) centrifugal fan, Depression
            PELNEDOR.COILS_Module1_2012.InData.FC = PELNEDOR.COILS_Module1_2012.InData.FC / 1.05
            ' FC was already divided by 1.05 for every Fun. Fun = 2 then multiplies by 1.01,
            ' giving about 0.962 of the incoming value before any glycol factor.
            If PELNEDOR.PUBLIC_DEFS.Fun = 2 Then PELNEDOR.COILS_Module1_2012.InData.FC = PELNEDOR.COILS_Module1_2012.InData.FC * 1.01

            If GlycolConcIdx > 0 Then
                ' Safety factors for BSNT (ECS & WH) centrifugal fan, glycol
                If PELNEDOR.PUBLIC_DEFS.Fun = 2 Then
                    PELNEDOR.COILS_Module1_2012.InData.FC = PELNEDOR.COILS_Module1_2012.InData.FC * 0.96
                Else
                    PELNEDOR.COILS_Module1_2012.InData.FC = PELNEDOR.COILS_Module1_2012.InData.FC * 0.98
                End If
            Else
                ' N/A
            End If

        ElseIf FanType = 4 Or FanType = 9 Then
            ' Safety factors for BSEW (ECS & WH) centrifugal fan, Depression
            If PELNEDOR.PUBLIC_DEFS.Fun = 2 Then PELNEDOR.COILS_Module1_2012.InData.FC = PELNEDOR.COILS_Module1_2012.InData.FC * 0.93 'memo PSE

            ' In the block for types 4 and 9, the Fun = 2 factor of 0.93 above and this Fun = 1
            ' block exclude each other, so each unit gets only one of them.
            If PELNEDOR.PUBLIC_DEFS.Fun = 1 Then
                If PELNEDOR.PUBLIC_DEFS.NR = 1 Then
                    PELNEDOR.COILS_Module1_2012.InData.FC = PELNEDOR.COILS_Module1_2012.InData.FC * 0.91
                Else
                    PELNEDOR.COILS_Module1_2012.InData.FC = PELNEDOR.COILS_Module1_2012.InData.FC * 0.83
                End If
            End If

            ' With glycol and Fun = 2, the 0.93 factor is applied a second time, giving 0.93 ×
            ' 0.93 ≈ 0.865 overall. Water units with two coils and Fun = 1 take an extra 0.97.
            If GlycolConcIdx > 0 Then
                ' Safety factors for BSEW (ECS & WH) centrifugal fan, glycol
                If PELNEDOR.PUBLIC_DEFS.Fun = 2 Then
                    PELNEDOR.COILS_Module1_2012.InData.FC = PELNEDOR.COILS_Module1_2012.InData.FC * 0.93
                Else
                    PELNEDOR.COILS_Module1_2012.InData.FC = PELNEDOR.COILS_Module1_2012.InData.FC * 0.97
                End If
            Else
                ' Safety factors for BSEW (ECS & WH) centrifugal fan, Depression
                If NumOfCoils = 2 AndAlso PELNEDOR.PUBLIC_DEFS.Fun = 1 Then PELNEDOR.COILS_Module1_2012.InData.FC = PELNEDOR.COILS_Module1_2012.InData.FC * 0.97
            End If
        End If
    End Sub
    ' -------------------------------------------------------------------------------
    Private Sub DpwMultipliers(ByVal GlycolConcIdx As Int16)
        ' Rescales the water-side result OutData.w after Faco. It uses the same fan-type
        ' remapping, ES/ESR exit and series-under-development override as SafetyFactors, so a
        ' change to the fan-type mapping has to be made in both routines. Most steps divide by a
        ' factor below 1, which raises w, and COIL_CALC then turns the adjusted w into dpw. Fan
        ' types that reach no branch leave w as Faco returned it.
        Dim FanType As Int16 = PELNEDOR.PUBLIC_DEFS.inp(PELNEDOR.PUBLIC_DEFS.ActualPos).FanType
        Select Case FanType
            Case 15, 16 : Exit Sub ' ES, ESR fans
            Case 17, 18 : FanType = 0           ' Limolo
        End Select


        If FanType = 7 Then FanType = 0
        If FanType = 14 Then FanType = 0
        If FanType = 21 Then FanType = 0
        If FanType = 4 Then FanType = 0
        If FanType = 23 Then FanType = 0 ' K
        If FanType = 24 Then FanType = 0 ' O
        If FanType = 25 Then FanType = 0 ' BARSS
        'MEMO PSE CHANGES 9.2.1
        If FanType = 19 Then FanType = 0 ' Depression
        If FanType = 20 Then FanType = 0 ' Depression


        Dim NumOfCoils As Int16 = PELNEDOR.PUBLIC_DEFS.inp(PELNEDOR.PUBLIC_DEFS.ActualPos).NumOfCoils

        If PELNEDOR.PUBLIC_DEFS.Is_SERIES_UNDER_DEVELOPEMENT Then FanType = 0 : '12.0.1.0 ABOLISH FACTORS FOR SERIES UNDER DEV
        ' Default divisors: Fun = 1 divides by 0.8 with glycol and by 0.736 with water, and Fun =
        ' 2 divides by 0.69 either way. Example: w = 10 with water and Fun = 1 becomes 10 / 0.736
        ' ≈ 13.59.
        If FanType <= 0 Then
            If GlycolConcIdx > 0 Then

                ' Glycol multipliers
                If PELNEDOR.PUBLIC_DEFS.Fun = 1 Then
                    PELNEDOR.COILS_Module1_2012.OutData.w = PELNEDOR.COILS_Module1_2012.OutData.w / 0.8

                ElseIf PELNEDOR.PUBLIC_DEFS.Fun = 2 Then
                    PELNEDOR.COILS_Module1_2012.OutData.w = PELNEDOR.COILS_Module1_2012.OutData.w / 0.69
                End If

            Else

                ' Water multipliers
                If PELNEDOR.PUBLIC_DEFS.Fun = 1 Then
                    PELNEDOR.COILS_Module1_2012.OutData.w = PELNEDOR.COILS_Module1_2012.OutData.w / 0.736

                ElseIf PELNEDOR.PUBLIC_DEFS.Fun = 2 Then
                    PELNEDOR.COILS_Module1_2012.OutData.w = PELNEDOR.COILS_Module1_2012.OutData.w / 0.69
                End If


            End If

            Exit Sub 'ADJUST FOR BATTERY
        End If

        ' Fan types 6 and 11 with Fun = 1, two coils and water run w = 10 through 10 / 0.75 / 1.07
        ' / 0.85 / 1.0038 ≈ 14.60. Fun = 1 with glycol divides further by 1.06, and by 0.76 more
        ' for one coil. Fun = 2 gets only 0.75 and 0.9.
        If FanType = 6 Or FanType = 11 Then
            If PELNEDOR.PUBLIC_DEFS.Fun = 2 Then PELNEDOR.COILS_Module1_2012.OutData.w = PELNEDOR.COILS_Module1_2012.OutData.w / 0.75 / 0.9
            If PELNEDOR.PUBLIC_DEFS.Fun = 1 Then
                PELNEDOR.COILS_Module1_2012.OutData.w = PELNEDOR.COILS_Module1_2012.OutData.w / 0.75 / 1.07
                If NumOfCoils = 2 Then PELNEDOR.COILS_Module1_2012.OutData.w = PELNEDOR.COILS_Module1_2012.OutData.w / 0.85
            End If

            If GlycolConcIdx > 0 Then
                If PELNEDOR.PUBLIC_DEFS.Fun = 1 Then
                    PELNEDOR.COILS_Module1_2012.OutData.w = PELNEDOR.COILS_Module1_2012.OutData.w / 1.06
                    If NumOfCoils = 1 Then PELNEDOR.COILS_Module1_2012.OutData.w = PELNEDOR.COILS_Module1_2012.OutData.w / 0.76
                End If

            Else
                If NumOfCoils = 1 Then
                    If PELNEDOR.PUBLIC_DEFS.Fun = 1 Then
                        PELNEDOR.COILS_Module1_2012.OutData.w = PELNEDOR.COILS_Module1_2012.OutData.w / 0.8684
                    End If
                ElseIf PELNEDOR.PUBLIC_DEFS.Fun = 1 Then
                    PELNEDOR.COILS_Module1_2012.OutData.w = PELNEDOR.COILS_Module1_2012.OutData.w / 1.0038
                End If
            End If

        ElseIf FanType = 1 Or FanType = 10 Then
            ' Fan types 1 and 10 multiply w by 1.45 for Fun 1 or 2 before the fluid-specific
            ' divisors.
            If PELNEDOR.PUBLIC_DEFS.Fun = 2 Then PELNEDOR.COILS_Module1_2012.OutData.w = PELNEDOR.COILS_Module1_2012.OutData.w * 1.45 ' CAMBIATO DA 1.41 CON AUMENTO DELLA DP2
            If PELNEDOR.PUBLIC_DEFS.Fun = 1 Then PELNEDOR.COILS_Module1_2012.OutData.w = PELNEDOR.COILS_Module1_2012.OutData.w * 1.45
            If GlycolConcIdx > 0 Then
                If PELNEDOR.PUBLIC_DEFS.Fun = 2 Then PELNEDOR.COILS_Module1_2012.OutData.w = PELNEDOR.COILS_Module1_2012.OutData.w / 0.98
                If PELNEDOR.PUBLIC_DEFS.Fun = 1 Then
                    PELNEDOR.COILS_Module1_2012.OutData.w = PELNEDOR.COILS_Module1_2012.OutData.w / 0.94
                    If NumOfCoils = 2 Then PELNEDOR.COILS_Module1_2012.OutData.w = PELNEDOR.COILS_Module1_2012.OutData.w / 1.14 'memo PSE cambiato da 1.27 a 1.14
                End If
            Else
                If PELNEDOR.PUBLIC_DEFS.Fun = 2 Then PELNEDOR.COILS_Module1_2012.OutData.w = PELNEDOR.COILS_Module1_2012.OutData.w / 0.98
                If PELNEDOR.PUBLIC_DEFS.Fun = 1 Then PELNEDOR.COILS_Module1_2012.OutData.w = PELNEDOR.COILS_Module1_2012.OutData.w / 1.01
                ' Water units without exactly two coils stop here. Two-coil water units take one
                ' more divisor: 0.994 for Fun = 2 or 1.029 for Fun = 1.
                If Not NumOfCoils = 2 Then Exit Sub
                If PELNEDOR.PUBLIC_DEFS.Fun = 2 Then PELNEDOR.COILS_Module1_2012.OutData.w = PELNEDOR.COILS_Module1_2012.OutData.w / 0.994
                If PELNEDOR.PUBLIC_DEFS.Fun = 1 Then PELNEDOR.COILS_Module1_2012.OutData.w = PELNEDOR.COILS_Module1_2012.OutData.w / 1.029
            End If

        ElseIf FanType = 3 Then
            ' For fan type 3, Fun = 1 with water divides by 0.81 and 0.9, so w = 10 becomes about
            ' 13.72. Fun = 2 divides only by 0.69 whatever the fluid.
            If PELNEDOR.PUBLIC_DEFS.Fun = 2 Then PELNEDOR.COILS_Module1_2012.OutData.w = PELNEDOR.COILS_Module1_2012.OutData.w / 0.69
            If PELNEDOR.PUBLIC_DEFS.Fun = 1 Then PELNEDOR.COILS_Module1_2012.OutData.w = PELNEDOR.COILS_Module1_2012.OutData.w / 0.81

            If GlycolConcIdx > 0 Then
                If PELNEDOR.PUBLIC_DEFS.Fun = 1 Then PELNEDOR.COILS_Module1_2012.OutData.w = PELNEDOR.COILS_Module1_2012.OutData.w / 0.82
            Else
                If PELNEDOR.PUBLIC_DEFS.Fun = 1 Then PELNEDOR.COILS_Module1_2012.OutData.w = PELNEDOR.COILS_Module1_2012.OutData.w / 0.9
            End If

        ElseIf FanType = 2 Or FanType = 8 Then
            ' Fan types 2 and 8 always divide by 0.66 first. With Fun = 1 a second divisor
            ' follows: 1.07 when NR = 1 and 1.15 when NR > 1, while NR below 1 gets neither.
            PELNEDOR.COILS_Module1_2012.OutData.w = PELNEDOR.COILS_Module1_2012.OutData.w / 0.66 'memo PSE
            If PELNEDOR.PUBLIC_DEFS.Fun = 1 Then
                If PELNEDOR.PUBLIC_DEFS.NR = 1 Then PELNEDOR.COILS_Module1_2012.OutData.w = PELNEDOR.COILS_Module1_2012.OutData.w / 1.07
                If PELNEDOR.PUBLIC_DEFS.NR > 1 Then PELNEDOR.COILS_Module1_2012.OutData.w = PELNEDOR.COILS_Module1_2012.OutData.w / 1.15 'memo PSE
            End If

            If GlycolConcIdx > 0 Then
                If PELNEDOR.PUBLIC_DEFS.Fun = 2 Then
                    PELNEDOR.COILS_Module1_2012.OutData.w = PELNEDOR.COILS_Module1_2012.OutData.w / 1.05
                Else
                    PELNEDOR.COILS_Module1_2012.OutData.w = PELNEDOR.COILS_Module1_2012.OutData.w / 0.88
                    If NumOfCoils = 2 Then PELNEDOR.COILS_Module1_2012.OutData.w = PELNEDOR.COILS_Module1_2012.OutData.w / 1.15 'memo PSE
                End If

            ElseIf NumOfCoils <> 2 Then
                ' Water units with a coil count other than two divide by 1.03, and also by 0.9155
                ' when Fun = 1. Two-coil water units get nothing further.
                PELNEDOR.COILS_Module1_2012.OutData.w = PELNEDOR.COILS_Module1_2012.OutData.w / 1.03 'memo PSE
                If PELNEDOR.PUBLIC_DEFS.Fun = 1 Then PELNEDOR.COILS_Module1_2012.OutData.w = PELNEDOR.COILS_Module1_2012.OutData.w / 0.9155
            End If

        ElseIf FanType = 5 Or FanType = 13 Then

            ' For fan types 5 and 13, glycol multiplies w by 1.1 for every Fun before the Fun = 1
            ' divisors. Water multiplies by 1.1 only for Fun = 2, and for Fun = 1 divides by
            ' 0.897855 (two coils) or 0.8955.
            If GlycolConcIdx > 0 Then
                PELNEDOR.COILS_Module1_2012.OutData.w = PELNEDOR.COILS_Module1_2012.OutData.w * 1.1
                If PELNEDOR.PUBLIC_DEFS.Fun = 1 Then
                    PELNEDOR.COILS_Module1_2012.OutData.w = PELNEDOR.COILS_Module1_2012.OutData.w / 0.905
                    If NumOfCoils = 2 Then PELNEDOR.COILS_Module1_2012.OutData.w = PELNEDOR.COILS_Module1_2012.OutData.w / 1.15 'memo PSE cambiato da 1.13 a 1.15

                End If

            Else
                If PELNEDOR.PUBLIC_DEFS.Fun = 2 Then PELNEDOR.COILS_Module1_2012.OutData.w = PELNEDOR.COILS_Module1_2012.OutData.w * 1.1 'memo PSE cambiato da 1.05 a 1.1
                If PELNEDOR.PUBLIC_DEFS.Fun = 1 Then
                    If NumOfCoils = 2 Then
                        PELNEDOR.COILS_Module1_2012.OutData.w = PELNEDOR.COILS_Module1_2012.OutData.w / 0.897855
                    Else
                        PELNEDOR.COILS_Module1_2012.OutData.w = PELNEDOR.COILS_Module1_2012.OutData.w / 0.8955
                    End If
                End If
                'Xmoduli inutili perche' supera la dpw sempre.
            End If

        ElseIf FanType = 4 Or FanType = 9 Then
            ' Fan types 4 and 9 start from a Fun-dependent pair of divisors: 0.75 and 0.91, or 0.9
            ' and 0.91. Two-coil units with Fun = 1 also divide by 0.86.
            If PELNEDOR.PUBLIC_DEFS.Fun = 2 Then PELNEDOR.COILS_Module1_2012.OutData.w = PELNEDOR.COILS_Module1_2012.OutData.w / 0.75 / 0.91

            If PELNEDOR.PUBLIC_DEFS.Fun = 1 Then PELNEDOR.COILS_Module1_2012.OutData.w = PELNEDOR.COILS_Module1_2012.OutData.w / 0.9 / 0.91
            If PELNEDOR.PUBLIC_DEFS.Fun = 1 AndAlso NumOfCoils = 2 Then PELNEDOR.COILS_Module1_2012.OutData.w = PELNEDOR.COILS_Module1_2012.OutData.w / 0.86

            ' Glycol leaves the routine in this block in every case. Fun other than 1 exits with
            ' no glycol divisor, while Fun = 1 divides by 0.82 and, for two coils, by 1.29.
            If GlycolConcIdx > 0 Then
                If PELNEDOR.PUBLIC_DEFS.Fun = 1 Then
                    PELNEDOR.COILS_Module1_2012.OutData.w = PELNEDOR.COILS_Module1_2012.OutData.w / 0.82
                Else
                    Exit Sub
                End If
                If NumOfCoils = 2 Then PELNEDOR.COILS_Module1_2012.OutData.w = PELNEDOR.COILS_Module1_2012.OutData.w / 1.29
                Exit Sub
            End If

            ' Water path only: TypeCorrector is chosen by coil count and applied just for Fun = 1.
            ' Example: Fun = 1, one coil, w = 10 gives 10 / 0.9 / 0.91 / 0.8643671 ≈ 14.13.
            Dim TypeCorrector As Double
            If NumOfCoils = 2 Then
                TypeCorrector = 1.032
            Else
                TypeCorrector = 0.8643671
            End If
            If PELNEDOR.PUBLIC_DEFS.Fun = 1 Then PELNEDOR.COILS_Module1_2012.OutData.w = PELNEDOR.COILS_Module1_2012.OutData.w / TypeCorrector

        ElseIf FanType = 12 Or FanType = 25 Then
            ' For fan types 12 and 25, Fun = 2 divides by 0.89. Any other Fun divides by 0.88, but
            ' only for two coils.
            If PELNEDOR.PUBLIC_DEFS.Fun = 2 Then
                PELNEDOR.COILS_Module1_2012.OutData.w = PELNEDOR.COILS_Module1_2012.OutData.w / 0.89
            ElseIf NumOfCoils = 2 Then
                PELNEDOR.COILS_Module1_2012.OutData.w = PELNEDOR.COILS_Module1_2012.OutData.w / 0.88
            End If

            ' With glycol, Fun = 1 divides by 0.834 (and by 1.26 more for two coils), and other
            ' Fun values divide by 1.04. With water, only a single coil with Fun = 1 divides by
            ' 0.87525.
            If GlycolConcIdx > 0 Then
                If PELNEDOR.PUBLIC_DEFS.Fun = 1 Then
                    PELNEDOR.COILS_Module1_2012.OutData.w = PELNEDOR.COILS_Module1_2012.OutData.w / 0.834
                    If NumOfCoils = 2 Then PELNEDOR.COILS_Module1_2012.OutData.w = PELNEDOR.COILS_Module1_2012.OutData.w / 1.26
                    Exit Sub
                Else
                    PELNEDOR.COILS_Module1_2012.OutData.w = PELNEDOR.COILS_Module1_2012.OutData.w / 1.04
                End If
            ElseIf NumOfCoils = 1 AndAlso PELNEDOR.PUBLIC_DEFS.Fun = 1 Then
                PELNEDOR.COILS_Module1_2012.OutData.w = PELNEDOR.COILS_Module1_2012.OutData.w / 0.87525
                Exit Sub

            End If
        End If

    End Sub
    ' -------------------------------------------------------------------------------
    Public Sub COIL_CALC(ByRef Local_GlycolConcIdx As Int16)
        ' Runs one coil calculation for the unit at ActualPos: builds InData from the global
        ' selection values, applies safety factors, calls Faco, then writes results back to
        ' PUBLIC_DEFS. ARI is initialized before anything else, and its Condensed_water is read
        ' only at the end. Local_GlycolConcIdx is ByRef but only read here. A value of 0 or less
        ' means water, 1 to 9 selects FluidNum 1, and above 9 selects FluidNum 2.
        PELNEDOR.COILS_AriDataTyp_2012.ARI.Initialize()
        Dim Local_ActualPos As Int64, CurrInp As PELNEDOR.PUBLIC_DEFS.InpDatEachUnit

        Local_ActualPos = PELNEDOR.PUBLIC_DEFS.ActualPos
        CurrInp = PELNEDOR.PUBLIC_DEFS.inp(Local_ActualPos)

        On Error Resume Next

        Dim UR1 As Single
        Dim nr As Single, mancami As Int16
        Dim cm1 As Int16

        ' UR1 stays 0 when Fun = 1. That also makes the vapour term pvJ84 zero further down, so
        ' the air density then depends only on TS.
        If PELNEDOR.PUBLIC_DEFS.Fun = 1 Then
            UR1 = 0
        Else
            UR1 = PELNEDOR.PUBLIC_DEFS.inp(Local_ActualPos).UR1
        End If

        PELNEDOR.COILS_Module1_2012.InData.NCI = PELNEDOR.PUBLIC_DEFS.NC
        ' NR may be fractional. NRI takes its integer part, raised by one when a fraction remains,
        ' and the shortfall is turned into the count mancami that is added to MissingTubes.
        ' Example: NR = 2.5 and NT = 10 give NRI = 3, nr = 0.5 and mancami = 5. Math.Round rounds
        ' halves to even, so 2.5 would become 2.
        PELNEDOR.COILS_Module1_2012.InData.NRI = Int(PELNEDOR.PUBLIC_DEFS.NR)
        nr = PELNEDOR.PUBLIC_DEFS.NR - PELNEDOR.COILS_Module1_2012.InData.NRI
        mancami = 0
        If nr > 0 Then
            PELNEDOR.COILS_Module1_2012.InData.NRI = PELNEDOR.COILS_Module1_2012.InData.NRI + 1
            mancami = Math.Round((1 - nr) * PELNEDOR.PUBLIC_DEFS.NT)
        End If 'nr > 0
        ' NRI ends at 0 or below only when NR is 0 or negative, because any positive fraction is
        ' raised to at least 1. The routine then sets the error text, leaves P and PSE at 0 and
        ' returns before Faco.
        If PELNEDOR.COILS_Module1_2012.InData.NRI <= 0 Then
            PELNEDOR.COILS_Module1_2012.OutData.er = "NR=0"
            PELNEDOR.PUBLIC_DEFS.P = PELNEDOR.PUBLIC_DEFS.PR * 0.001
            PELNEDOR.PUBLIC_DEFS.P = 0
            PELNEDOR.PUBLIC_DEFS.PSE = 0
            Exit Sub
        End If


        ' CROSS is set to -1, the Visual Basic value of True, only when CalcH2O_Batt_ec is 2.
        If PELNEDOR.PUBLIC_DEFS.CalcH2O_Batt_ec = 2 Then
            PELNEDOR.COILS_Module1_2012.InData.CROSS = -1
        Else
            PELNEDOR.COILS_Module1_2012.InData.CROSS = 0
        End If
        ' FixedCOILGEOM is set only for CalcH2OOttim 5, 8, 13 and 14. For any other value the
        ' shared field keeps whatever it held before this call.
        If PELNEDOR.PUBLIC_DEFS.CalcH2OOttim = 5 Then
            PELNEDOR.COILS_Module1_2012.InData.FixedCOILGEOM = 11 'ER110
        End If
        If PELNEDOR.PUBLIC_DEFS.CalcH2OOttim = 8 Then
            PELNEDOR.COILS_Module1_2012.InData.FixedCOILGEOM = 12 'ER101
        End If

        If PELNEDOR.PUBLIC_DEFS.CalcH2OOttim = 13 Then
            PELNEDOR.COILS_Module1_2012.InData.FixedCOILGEOM = 13
        End If

        If PELNEDOR.PUBLIC_DEFS.CalcH2OOttim = 14 Then
            PELNEDOR.COILS_Module1_2012.InData.FixedCOILGEOM = 13
        End If
        ' Tube and fin data follow the same selector. CalcH2OOttim 13 and 14 use IBI = NT × 54,
        ' tube thickness 0.75 or 1 and fin thickness 0.12. Every other value uses IBI = NT × 25,
        ' tube thickness 0.3 and fin thickness 0.1.
        If PELNEDOR.PUBLIC_DEFS.CalcH2OOttim = 13 Then
            PELNEDOR.COILS_Module1_2012.InData.TubeMaterial = 1
            PELNEDOR.COILS_Module1_2012.InData.TUBETHICK = 0.75
            PELNEDOR.COILS_Module1_2012.InData.FINTHICK = 0.12
            PELNEDOR.COILS_Module1_2012.InData.FinMaterial = 1
            PELNEDOR.COILS_Module1_2012.InData.IBI = PELNEDOR.PUBLIC_DEFS.NT * 54
        Else
            If PELNEDOR.PUBLIC_DEFS.CalcH2OOttim = 14 Then
                PELNEDOR.COILS_Module1_2012.InData.TubeMaterial = 5
                PELNEDOR.COILS_Module1_2012.InData.TUBETHICK = 1
                PELNEDOR.COILS_Module1_2012.InData.FINTHICK = 0.12
                PELNEDOR.COILS_Module1_2012.InData.FinMaterial = 1
                PELNEDOR.COILS_Module1_2012.InData.IBI = PELNEDOR.PUBLIC_DEFS.NT * 54
            Else
                If Not ((PELNEDOR.PUBLIC_DEFS.CalcH2OOttim = 13) Or (PELNEDOR.PUBLIC_DEFS.CalcH2OOttim = 14)) Then
                    PELNEDOR.COILS_Module1_2012.InData.TubeMaterial = 1
                    PELNEDOR.COILS_Module1_2012.InData.TUBETHICK = 0.3
                    PELNEDOR.COILS_Module1_2012.InData.FINTHICK = 0.1
                    PELNEDOR.COILS_Module1_2012.InData.FinMaterial = 1
                    PELNEDOR.COILS_Module1_2012.InData.IBI = PELNEDOR.PUBLIC_DEFS.NT * 25
                End If
            End If
        End If

        PELNEDOR.COILS_Module1_2012.InData.FixedFINSPACING = PELNEDOR.PUBLIC_DEFS.PassoAlette
        PELNEDOR.COILS_Module1_2012.InData.IA = PELNEDOR.PUBLIC_DEFS.Lpacco
        PELNEDOR.COILS_Module1_2012.InData.Val1 = 0
        PELNEDOR.COILS_Module1_2012.InData.PRI = 0
        ' QAI and QWI are AirFlow and QW divided by 3600. QW read back after Faco is multiplied by
        ' 3600 to match.
        PELNEDOR.COILS_Module1_2012.InData.QAI = PELNEDOR.PUBLIC_DEFS.AirFlow / 3600
        PELNEDOR.COILS_Module1_2012.InData.VAI = 0
        PELNEDOR.COILS_Module1_2012.InData.t1 = PELNEDOR.PUBLIC_DEFS.TS
        PELNEDOR.COILS_Module1_2012.InData.UR = UR1
        PELNEDOR.COILS_Module1_2012.InData.WB = 0
        PELNEDOR.COILS_Module1_2012.InData.t2i = 0
        PELNEDOR.COILS_Module1_2012.InData.U2I = 0
        PELNEDOR.COILS_Module1_2012.InData.TE = PELNEDOR.PUBLIC_DEFS.TE
        PELNEDOR.COILS_Module1_2012.InData.QWI = 0
        PELNEDOR.COILS_Module1_2012.InData.TU = 0
        ' Only one of QWI or TU is fed. A water flow is given unless IsWaterTemp is set while
        ' AutoWaterFlow is 0; in that case TU is given and QWI stays 0.
        If PELNEDOR.PUBLIC_DEFS.AutoWaterFlow <> 0 Then
            ' OK
            PELNEDOR.COILS_Module1_2012.InData.QWI = PELNEDOR.PUBLIC_DEFS.QW / 3600
        ElseIf Not PELNEDOR.PUBLIC_DEFS.IsWaterTemp = 0 Then
            PELNEDOR.COILS_Module1_2012.InData.TU = PELNEDOR.PUBLIC_DEFS.TU
        ElseIf Not PELNEDOR.PUBLIC_DEFS.IsWaterDrop = 0 Then
            PELNEDOR.COILS_Module1_2012.InData.QWI = PELNEDOR.PUBLIC_DEFS.QW / 3600
        Else
            PELNEDOR.COILS_Module1_2012.InData.QWI = PELNEDOR.PUBLIC_DEFS.QW / 3600
        End If
        ' MissingTubes combines the TubiSaltati count with the fractional-NR shortfall mancami.
        PELNEDOR.COILS_Module1_2012.InData.MissingTubes = PELNEDOR.PUBLIC_DEFS.TubiSaltati + mancami
        ' FC starts as the reciprocal of FattSicu and collects every correction before Faco.
        ' Example: FattSicu = 1.1 with CalcH2OApplicazione = 0 gives 1 / 1.1 × 1.05 ≈ 0.955.
        PELNEDOR.COILS_Module1_2012.InData.FC = 1 / PELNEDOR.PUBLIC_DEFS.FattSicu
        If PELNEDOR.PUBLIC_DEFS.CalcH2OApplicazione = 0 Then
            PELNEDOR.COILS_Module1_2012.InData.FC = PELNEDOR.COILS_Module1_2012.InData.FC * 1.05
        End If
        ' A fractional NR raises FC by NRI / NR, for example 3 / 2.5 = 1.2.
        If nr > 0 Then
            PELNEDOR.COILS_Module1_2012.InData.FC = PELNEDOR.COILS_Module1_2012.InData.FC * (PELNEDOR.COILS_Module1_2012.InData.NRI / PELNEDOR.PUBLIC_DEFS.NR)
        End If
        ' Skipped tubes lower FC by the tenth root of the remaining share. For example, NRI = 3,
        ' NT = 10 and TubiSaltati = 3 give (27 / 30) ^ 0.1 ≈ 0.9895. Only TubiSaltati counts here,
        ' not mancami.
        If PELNEDOR.PUBLIC_DEFS.TubiSaltati > 0 Then
            PELNEDOR.COILS_Module1_2012.InData.FC = PELNEDOR.COILS_Module1_2012.InData.FC * ((PELNEDOR.COILS_Module1_2012.InData.NRI * PELNEDOR.PUBLIC_DEFS.NT - PELNEDOR.PUBLIC_DEFS.TubiSaltati) / (PELNEDOR.COILS_Module1_2012.InData.NRI * PELNEDOR.PUBLIC_DEFS.NT)) ^ 0.1
        End If
        ' SafetyFactors must run after all FC setup above and before Faco. Starting the program
        ' with <SENZA-FC> on the command line skips it, while DpwMultipliers still runs later.
        If InStr(Command(), "<SENZA-FC>") = 0 Then Call SafetyFactors(Local_GlycolConcIdx)


        PELNEDOR.COILS_Module1_2012.InData.DWI = 0
        PELNEDOR.COILS_Module1_2012.InData.LungEquiv = PELNEDOR.PUBLIC_DEFS.LungEquiv
        PELNEDOR.COILS_Module1_2012.InData.FunctionType = 1
        PELNEDOR.COILS_Module1_2012.InData.FluidNum = 0
        ' The glycol index maps to FluidNum and a concentration. Values 1 to 9 give FluidNum 1
        ' with cm1 × 5 + 5 (1 → 10, 9 → 50). Values above 9 give FluidNum 2 with cm1 × 5 − 40 (10
        ' → 10, 12 → 20). Zero or less keeps FluidNum 0 and FunctionType 1.
        cm1 = Local_GlycolConcIdx
        If cm1 > 9 Then
            PELNEDOR.COILS_Module1_2012.InData.FluidNum = 2
            PELNEDOR.COILS_Module1_2012.InData.FunctionType = 2
            PELNEDOR.COILS_Module1_2012.InData.GLYCOLCONC = cm1 * 5 - 40
        ElseIf cm1 > 0 Then
            'CM1 GlycolConcIdx from COIL_EDIT
            PELNEDOR.COILS_Module1_2012.InData.FluidNum = 1
            PELNEDOR.COILS_Module1_2012.InData.FunctionType = 2
            PELNEDOR.COILS_Module1_2012.InData.GLYCOLCONC = cm1 * 5 + 5
        End If
        PELNEDOR.COILS_Module1_2012.InData.Overall = 0
        PELNEDOR.COILS_Module1_2012.InData.KI = 0.5
        PELNEDOR.COILS_Module1_2012.InData.CPI = 4.18
        PELNEDOR.COILS_Module1_2012.InData.VLI = 1
        PELNEDOR.COILS_Module1_2012.InData.gl = 1
        PELNEDOR.COILS_Module1_2012.InData.ConnDiam = 0
        Dim pvJ84 As Single, PSatAria1 As Single, Urx As Single, ratio2 As Single
        ' Air density: with UR1 = 0, pvJ84 is 0 and the formula reduces to 352.8 / (273 + TS),
        ' about 1.204 at TS = 20. A positive pvJ84 lowers it through the (1 − pvJ84) factor.
        PSatAria1 = PELNEDOR.CALC_0.VaporPress(PELNEDOR.PUBLIC_DEFS.TS)
        ratio2 = 0.6219779
        Urx = UR1 / 100
        pvJ84 = Urx * ratio2 / (1 / PSatAria1 - Urx)
        PELNEDOR.COILS_Module1_2012.InData.AirDens = 352.8 / (273 + PELNEDOR.PUBLIC_DEFS.TS) * (1 - pvJ84)
        PELNEDOR.COILS_Module1_2012.InData.HeaderSizeIdx = 0
        PELNEDOR.COILS_Module1_2012.InData.Flang = 0
        PELNEDOR.COILS_Module1_2012.InData.CFlang = 0
        PELNEDOR.COILS_Module1_2012.InData.PosizVap = 0
        PELNEDOR.COILS_Module1_2012.InData.CollMat = 0
        PELNEDOR.COILS_Module1_2012.InData.ARI410 = 1
        PELNEDOR.COILS_Module1_2012.InData.FrameMat = 0
        PELNEDOR.COILS_Module1_2012.InData.Quality = 0
        PELNEDOR.COILS_Module1_2012.InData.TOLER = 0
        PELNEDOR.COILS_Module1_2012.InData.OWNER = "GARLAVIA"
        ' The error and info texts are cleared before Faco, so the check after the call sees only
        ' messages set during this run.
        PELNEDOR.COILS_Module1_2012.OutData.er = ""
        PELNEDOR.COILS_Module1_2012.OutData.Info1 = ""
        PELNEDOR.COILS_AriDataTyp_2012.ARI.PERM.User = "GARLAVIA"

        ' Faco reads InData and fills OutData, and everything after this line works from its
        ' results.
        COILS_Module1_2012.Faco(COILS_Module1_2012.InData, COILS_Module1_2012.OutData)

        ' Messages starting with WARNING, in any letter case, are ignored and the results are
        ' used. Any other non-empty message zeroes P and PSE and returns, so dpw, TU, QW and
        ' LeavingAirTemp keep their previous values.
        If UCase(Left(PELNEDOR.COILS_Module1_2012.OutData.er, 7)) = "WARNING" Then
            ' WARNING
        ElseIf PELNEDOR.COILS_Module1_2012.OutData.er <> "" Then
            PELNEDOR.PUBLIC_DEFS.P = PELNEDOR.PUBLIC_DEFS.PR * 0.001
            PELNEDOR.PUBLIC_DEFS.P = 0
            PELNEDOR.PUBLIC_DEFS.PSE = 0
            Exit Sub
        End If

        ' P is OutData.P times 860. PSE is written only when Fun = 2, as that product scaled by
        ' OutData.RC, so with Fun = 1 it keeps whatever value it had.
        PELNEDOR.PUBLIC_DEFS.P = PELNEDOR.COILS_Module1_2012.OutData.P * 860
        If PELNEDOR.PUBLIC_DEFS.Fun = 2 Then
            PELNEDOR.PUBLIC_DEFS.PSE = PELNEDOR.COILS_Module1_2012.OutData.P * 860 * PELNEDOR.COILS_Module1_2012.OutData.RC
        End If
        ' DpwMultipliers must run after Faco and before dpw is read, because it rewrites OutData.w
        ' in place.
        Call DpwMultipliers(Local_GlycolConcIdx)


        PELNEDOR.PUBLIC_DEFS.dpw = PELNEDOR.COILS_Module1_2012.OutData.w
        ' The IS_CFF_ECM adjustment adds 2 before the division by 9.81. So w = 19.62 gives dpw =
        ' 2.0, or about 2.204 with the adjustment.
        If Utils.IS_CFF_ECM() Then PELNEDOR.PUBLIC_DEFS.dpw = PELNEDOR.PUBLIC_DEFS.dpw + 2

        PELNEDOR.PUBLIC_DEFS.dpw = PELNEDOR.PUBLIC_DEFS.dpw / 9.81
        ' Results follow the input choice made before Faco. When water temperature was the input,
        ' QW is read back from OutData.QW; in every other case TU is copied from InData.TU as it
        ' stands after Faco.
        If Not PELNEDOR.PUBLIC_DEFS.AutoWaterFlow = 0 Then
            PELNEDOR.PUBLIC_DEFS.TU = PELNEDOR.COILS_Module1_2012.InData.TU
        ElseIf Not PELNEDOR.PUBLIC_DEFS.IsWaterTemp = 0 Then
            PELNEDOR.PUBLIC_DEFS.QW = PELNEDOR.COILS_Module1_2012.OutData.QW * 3600
        ElseIf Not PELNEDOR.PUBLIC_DEFS.IsWaterDrop = 0 Then
            PELNEDOR.PUBLIC_DEFS.TU = PELNEDOR.COILS_Module1_2012.InData.TU
        Else
            PELNEDOR.PUBLIC_DEFS.TU = PELNEDOR.COILS_Module1_2012.InData.TU
        End If
        PELNEDOR.PUBLIC_DEFS.LeavingAirTemp = PELNEDOR.COILS_Module1_2012.OutData.t2

        ' Condensed water comes from the ARI record initialized at the start of this routine and
        ' is divided by 1.1 before being stored.
        PELNEDOR.PUBLIC_DEFS.Condensed_water = PELNEDOR.COILS_AriDataTyp_2012.ARI.Condensed_water / 1.1

    End Sub
End Module
