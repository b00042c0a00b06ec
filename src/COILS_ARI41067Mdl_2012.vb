' Rates a coil for the ARI standard. AriCalc loads inputs into the shared ARI object, sets
' constants, converts units and computes the geometry and entering air. It then picks a 410-5,
' 410-6, 410-8 or 410-9 routine from whether the coil is catalogued or a spray coil, the fluid
' code, and whether the surface runs wet or dry. The public psychrometric helpers each find a
' temperature by a decimal step search: they walk up from a lower bound in steps of a tenth of the
' span, back off one step at a crossing, and repeat with a step ten times smaller. All routines
' share state through ARI fields rather than arguments, so call order matters, and ARI.X and
' ARI.EnthJ act as scratch values that the searches overwrite.
Partial Module COILS_ARI41067Mdl_2012


#Region "DICHIARAZIONE VARIABILI"

    '*** CATALOGO
    Dim ShiftEntha() As Single = Nothing
    Dim ShiftEntro() As Single = Nothing

    '*** Dati Gas e Velocita
    Public FreonsSTART As Short() = Nothing
    Public FreonsLAST As Short() = Nothing
    Public FreoNames As String() = Nothing
    Public FreoLongNames As String() = Nothing
    Public FreoMinTSAT As Single() = Nothing
    Public FreoMaxTSAT As Single() = Nothing
    Public NumOfFreons As Short
    Dim FluidStart As Short
    Dim NumOfFluids As Short
    Dim IsFluidOpen As Short
    Dim FreonsFileNum As Short
    Dim FreonsFileSurr As Short


    Public FreonsUNITS As Short() = Nothing
    Public STARTSURR As Short() = Nothing
    Public IsDensity As Short() = Nothing
    Public NumTsurrisc As Short() = Nothing
    Public NumTsaturaz As Short() = Nothing

    Dim ExtraPrz As ExtraPrzVals

    '*** Dati BATTERIA
    Dim AlettaAl15 As Single
    Dim AlettaAl20 As Single
    Dim AlettaAl25 As Single
    Dim AlettaAluver15 As Single
    Dim AlettaAlMg As Single
    Dim AlettaCu12 As Single
    Dim AlettaCu20 As Single
    Dim StagnAlette As Single
    Dim StagnaTubi As Single
    Dim MoltiplMaggCost As Single
    Dim MoltiplPass16 As Single
    Dim MoltiplPass20 As Single
    Dim MoltiplPass25 As Single
    Dim MoltiplPass30 As Single
    Dim MoltiplPass40 As Single
    Dim MoltipBase As Single
    Dim DopCircFix As Single
    Dim DopCircVar As Single

    Dim PesoAlettAl015x60x30 As Single
    Dim PesoAlettAluver015x60x30 As Single
    Dim PesoAlettCu012x60x30 As Single

    Dim SfridAlette As Single
    Dim SfridTubiCu As Single

    Dim Tubo58x04Cu As Single
    Dim Tubo58x05Cu As Single
    Dim Tubo58x07Cu As Single
    Dim Tubo58x10Cu As Single

    Dim PMultiplier As Single

    '*** Dati Controllo Validita
    Public PriceInizialDone As Short
    Public PrecClie As String
    ''' <summary>
    ''' Declared with upper bound 200, so it holds 201 elements, indices 0 to 200.
    ''' </summary>
    Public ParaStart(200) As Integer
    Public PriceInizialAccettata As Short
    Public ClienAccettato As Short

#End Region


#Region "CALCOLO ARI RC-44100"

    '*****************************************************
    Public Sub AriCalc()
        'Selezione Catalogo
        TranferData()
        prelim()
        Converter()

        ' A PressedKey of 10 after conversion stops the run before any geometry or rating is done.
        If ARI.PressedKey = 10 Then Exit Sub
        'TRA PARAGRAFO 2.2.1  E paragrafo 2.2.2 ARI44100
        AriGeomCalc()
        AirInDatCalc()
        If ARI.PressedKey = 10 Then Exit Sub

        ' Catalogued coils use the tabulated 410-6 routine and then set PressedKey to 10 so the
        ' run reads as finished; none of the wet/dry logic below runs for them.
        If ARI.CATALOGO Then
            '(8)	¨Tabella catalogati        
            ARI.Program = "410-6"
            CATALOGO4106()


            ARI.PressedKey = 10
            Exit Sub
        Else
            ' Spray coils skip the wet/dry test. Other coils count as wet only when the entering
            ' dry bulb is above TW1 and below 300, and either x1 is positive or DecP of J1 is
            ' negative.
            If ARI.IsSprayCoil Then
                ' Fluid codes 5 and above, or the special fluid code, take the refrigerant path;
                ' lower codes take 410-6, whose WW result is then multiplied by 1000.
                If (ARI.FluidoInt >= 5) Or (ARI.FluidoInt = ARI.FluidCod.Speciale) Then
                    '*** FLUIDI REFRIGERANTI 410-9
                    ARI.Program = "410-9"
                    calc4109()
                Else
                    '*** FLUIDI NON REFRIGERANTI 410-6
                    ARI.Program = "410-6"
                    calc4106()
                    ARI.WW = ARI.WW * 1000
                End If

            Else
                'Check batteria asciutta o bagnata:
                If (ARI.T1_Entering_DryBulb > ARI.TW1 And ARI.T1_Entering_DryBulb < 300) _
                And (ARI.x1 > 0 Or DecP(ARI.Dati.J1) < 0) Then
                    'BAGNATA (cfr. did. ARI44100)
                    If (ARI.FluidoInt >= 5) Or (ARI.FluidoInt = ARI.FluidCod.Speciale) Then
                        'Rifrigerante 410-9
                        ARI.Program = "410-9"
                        calc4109()
                        ' After a wet calculation, a dry share ACD/AC above 98 percent reruns the
                        ' coil as fully dry; e.g. ACD 99 of AC 100 gives 99 and triggers the
                        ' rerun, while exactly 98 does not.
                        If ((ARI.ACD / ARI.AC) * 100 > 98) Then
                            'ASCIUTTA
                            'Rifrigerante 410-8
                            ARI.Program = "410-8"
                            calc4108()
                        End If


                    Else
                        'Non Rifrigerante 410-6
                        ARI.Program = "410-6"
                        calc4106()
                        ARI.WW = ARI.WW * 1000

                        ' Same 98 percent dry-share test as the refrigerant branch, here switching
                        ' to 410-5 after WW has already been scaled.
                        If ((ARI.ACD / ARI.AC) * 100 > 98) Then
                            'ASCIUTTA
                            'Non Rifrigerante 410-5
                            ARI.Program = "410-5"
                            calc4105()
                        End If


                    End If
                 
                Else
                    'ASCIUTTA (cfr. did. ARI44100)
                    If (ARI.FluidoInt >= 5) Or (ARI.FluidoInt = ARI.FluidCod.Speciale) Then
                        'Rifrigerante 410-8
                        ARI.Program = "410-8"
                        calc4108()
                    Else
                        ARI.Program = "410-5"
                        'Non Rifrigerante 410-5
                        calc4105()
                    End If
                End If
            End If
        End If
    End Sub

    '**************************************************************************************
    Private Sub prelim()
        ' Runs after TranferData, so it only sets constants and flags; the Program label set here
        ' is overwritten by the branch AriCalc takes.
        ARI.StandardCalc = -1 'Vero questa e una batteria calcolata secondo lo standard
        ARI.Program = "410-6"
        ARI.WhatCp = 1 '*** 0 = Loop NO-STD e chiede temperature; 1= Loop STD
        ARI.OutImperial = 0 '*** 0 = metric units (m2 , kg h mm ecc)
        '*** 1 = imperial units (feet2 lbs/h inch), out is in any case in Metric Units 
        '*** (not used only to compare with variable ninch comming from imperial input data)

        ARI.f3 = 3600 ''3600 per kg/h - 3785.43 per USG 
        ' Every AirEnthal result in this module is multiplied by F4 to form the H values (H21,
        ' HS1, HS2, h1), and LeavingCondit divides by it to go back.
        ARI.F4 = 4.1868 ''4.18680 Cal/ Kcal/ BTU (4.186 EN KCAL)
        ARI.PI = 3.1416
        ARI.SPIR = 0  '' vero solo se ereservato alla spirale 
    End Sub

    '**************************************************************************************
    ''' <summary>
    ''' Trasferire i dati nelle variabili usate nell'algoritmo originale tratto dalla ARI41067
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub TranferData()
        ARI.KCAL = ARI.ReqPowerKcalh   'FN
        ' Steam takes its condensing outlet from the dew point saturation temperature less
        ' DeltaTDrop, falling back to a 0.1 drop when DeltaTDrop is zero or negative; e.g. dew
        ' point 100 with no drop gives 99.9. Its evaporating inlet is the dew point itself.
        If (ARI.FluidoInt = ARI.FluidCod.Vapore) Then
            If ARI.DeltaTDrop > 0 Then
                ARI.TempCondOut = ARI.FluidSaturTempAtDewPoint - ARI.DeltaTDrop
            Else
                ARI.TempCondOut = ARI.FluidSaturTempAtDewPoint - 0.1
            End If
            ARI.TempEvapoInlet = ARI.FluidSaturTempAtDewPoint
        Else
            ' Other fluids apply DeltaTDrop both ways: below the boiling point saturation
            ' temperature for the outlet and above the inlet saturation temperature for the
            ' evaporator inlet. A negative DeltaTDrop is not clamped here.
            ARI.TempCondOut = ARI.FluidSaturTempAtBoilingPoint - ARI.DeltaTDrop
            ARI.TempEvapoInlet = ARI.FluidSaturTempAtInlet + ARI.DeltaTDrop
        End If
        ARI.LT = ARI.IA  'FN
        ARI.H = ARI.QuotB  'FN
        ARI.DI = ARI.CoilTubeDiamIn  'FN
    End Sub

#End Region


#Region "LIBRERIE FUNZIONI COMUNI DA 41067"
    '*******************************************************************
    Public Sub EnteringDewPoint()
        Dim Pa As Single
        Dim W1 As Single
        Dim j, k As Short
        'punto di rugiada entrante
        ARI.X = ARIAbsUmidity(ARI.T1_Entering_DryBulb, ARI.T1wb, ARI.Pbatter)
        ' Partial vapour pressure of the entering air; the dew point is the temperature whose
        ' saturation pressure reaches this value.
        Pa = ARI.Pbatter * ARI.X / (AirConst.MolarWeightRatio + ARI.X)
        ' Lower bound of the search, moved down to -40 or -60 for colder air so the dew point lies
        ' above it.
        ARI.T21 = -20
        If ARI.T1_Entering_DryBulb < 0 Then ARI.T21 = -40
        If ARI.T1_Entering_DryBulb < -30 Then ARI.T21 = -60
        W1 = ARI.T1wb - ARI.T21 : '  T21 inferiore di 20 gradi
        ' Four passes with steps of a tenth down to a ten-thousandth of the span from the start to
        ' the wet bulb; e.g. wet bulb 20 from -20 gives steps 4, 0.4, 0.04, 0.004. On overshoot
        ' the step is undone and k = 99 ends the inner loop.
        For j = 1 To 4
            W1 = W1 / 10
            For k = 1 To 10
                ARI.T21 = ARI.T21 + W1
                If ARISatVaporPress(ARI.T21) > Pa Then ARI.T21 = ARI.T21 - W1 : k = 99
            Next
        Next
        'Variabili esterne
        If ARI.T21 < ARI.TW1 Then
            ARI.AC = ARI.AO
            ARI.ACD = ARI.AC
            ARI.ACW = 0
            Exit Sub
        End If
        ARI.X = ARIAbsUmidity(ARI.T21, ARI.T21, ARI.Pbatter)
        ARI.EnthJ = AirEnthal(ARI.T21, ARI.X)
        'H21=ENTALPIA DOPO PASSAGGIO ARIA DA T1WB A T2WB
        ARI.H21 = ARI.EnthJ * ARI.F4   ' KJ su kg to Kcal su Kg

    End Sub
    '*****************************************************************************************************
    Public Sub FindSurfTemp()
        'Calcola la Temperatura Superficiale lato Acqua che andrà sottratta ai ranghi

        Dim h1 As Single
        Dim T1 As Single
        Dim T2 As Single
        Dim W As Single
        Dim i, j As Short

        ' The search runs upward from TWm toward T21, with the two ends swapped for spray coils.
        T1 = ARI.T21
        T2 = ARI.TWm
        If (ARI.IsSprayCoil <> 0) Then
            T2 = ARI.T21
            T1 = ARI.TWm
        End If
        W = T1 - T2
        ARI.TSM = T2
        For i = 1 To 4
            W = W / 10
            For j = 1 To 10
                ARI.TSM = ARI.TSM + W
                ARI.X = ARIAbsUmidity(ARI.TSM, ARI.TSM, ARI.Pbatter)
                ARI.EnthJ = AirEnthal(ARI.TSM, ARI.X)
                h1 = ARI.EnthJ * ARI.F4
                ' The inner loop stops at the first trial TSM that exceeds the balance
                ' temperature. The step after the loop backs off one step in every pass, even when
                ' all ten steps ran without a stop.
                If ARI.TWm + ARI.CAppr * (ARI.HM - h1) < ARI.TSM Then Exit For
            Next
            ARI.TSM = ARI.TSM - W
        Next
    End Sub

    Public Sub SurfTempAtInlet()
        Dim W3 As Single
        Dim T1 As Single
        Dim T2 As Single
        Dim i, j As Short
        T1 = ARI.T1_Entering_DryBulb
        T2 = ARI.TW2
        If (ARI.IsSprayCoil) Then
            T2 = ARI.T21
            T1 = ARI.TW1
            ' For spray coils the lower bound is the smaller of T21 and TW2.
            If ARI.TW2 < T2 Then T2 = ARI.TW2
        End If
        W3 = T1 - T2
        ARI.TS1 = T2
        For i = 1 To 4
            W3 = W3 / 10
            For j = 1 To 10
                ARI.TS1 = ARI.TS1 + W3
                ARI.X = ARIAbsUmidity(ARI.TS1, ARI.TS1, ARI.Pbatter)
                ARI.EnthJ = AirEnthal(ARI.TS1, ARI.X)
                ARI.HS1 = ARI.EnthJ * ARI.F4
                ' Unlike FindSurfTemp, the step is undone only at a crossing, and j = 99 ends the
                ' inner loop; HS1 keeps the enthalpy of the point just tried, one step above the
                ' final TS1.
                If ARI.TW2 + ARI.C * (ARI.h1 - ARI.HS1) < ARI.TS1 Then
                    ARI.TS1 = ARI.TS1 - W3 : j = 99
                End If
            Next j
        Next i
    End Sub

    Public Sub SurfTemAtOutlet()
        Dim W3 As Single
        Dim T1, T2 As Single
        Dim i, j As Short
        T1 = ARI.T1_Entering_DryBulb
        T2 = ARI.TW1
        If (ARI.IsSprayCoil) Then
            T2 = ARI.T21
            T1 = ARI.TW1
        End If
        ' Same stepping as FindSurfTemp, between TW1 and the entering dry bulb (T21 and TW1 for
        ' spray coils).
        W3 = T1 - T2
        ARI.TS2 = T2
        For i = 1 To 4
            W3 = W3 / 10
            For j = 1 To 10
                ARI.TS2 = ARI.TS2 + W3
                ARI.X = ARIAbsUmidity(ARI.TS2, ARI.TS2, ARI.Pbatter)
                ARI.EnthJ = AirEnthal(ARI.TS2, ARI.X)
                ARI.HS2 = ARI.EnthJ * ARI.F4
                If ARI.TW1 + ARI.C * (ARI.H2 - ARI.HS2) < ARI.TS2 Then Exit For
            Next
            ARI.TS2 = ARI.TS2 - W3
        Next

    End Sub
    '*****************************************************************************************************
    Public Sub EffectSurfTemp()
        'Temper superf raggiungibile con estesioni superficiali infinite
        Dim W3 As Single
        Dim T1, T2 As Single
        Dim i, J As Short
        T1 = ARI.T1_Entering_DryBulb
        'temp aria uscente batteria e temp acqua 
        T2 = ARI.TW1
        If (ARI.IsSprayCoil) Then
            T2 = ARI.T21
            T1 = ARI.TW1
        End If
        W3 = T1 - T2
        ARI.TES = T2 : ' inizializz. T superrific
        For i = 1 To 4
            W3 = W3 / 10 : '0.01, 0.00163 ecc.
            For J = 1 To 10
                ARI.TES = ARI.TES + W3
                ARI.X = ARIAbsUmidity(ARI.TES, ARI.TES, ARI.Pbatter)
                ARI.EnthJ = AirEnthal(ARI.TES, ARI.X)
                ' Stops at the first trial whose saturated enthalpy times F4 exceeds HES; the
                ' back-off after each pass leaves TES just below that point.
                If ARI.EnthJ * ARI.F4 > ARI.HES Then Exit For
            Next
            ARI.TES = ARI.TES - W3
        Next
    End Sub
    Public Sub LeavingCondit()
        ' USCITA ARIA  CONDIZIONI LOCALI
        Dim W2 As Single
        Dim T1, T2, T3 As Single
        Dim i, j As Short
        ' H2 is divided by F4 to return to AirEnthal's units before Get_Satur_Temp gives a
        ' saturation temperature at PRESS_Ata, and the leaving dry bulb is then raised to at least
        ' that value.
        T3 = ARI.H2 / ARI.F4 : '   calcola entalpia J
        'CALCOLO Temp SATURA A BASSA PRESS. DA ENTALPIA  (Pressione in ATA)
        'CON Temp DB=20°C
        T3 = Get_Satur_Temp(T3, ARI.PRESS_Ata)
        If ARI.T2_Leaving_dry_bulb < T3 Then ARI.T2_Leaving_dry_bulb = T3
        T1 = ARI.T2_Leaving_dry_bulb
        T2 = ARI.TW1
        If (ARI.IsSprayCoil) Then
            T2 = ARI.T21
            T1 = ARI.T2_Leaving_dry_bulb
        End If
        W2 = T1 - T2
        ARI.T2wb_Leaving_Air_Wet_Bulb = T2
        '*** Calcolo Temp umida T2WB
        For i = 1 To 5
            W2 = W2 / 10
            For j = 1 To 10
                ARI.T2wb_Leaving_Air_Wet_Bulb = ARI.T2wb_Leaving_Air_Wet_Bulb + W2
                ARI.X = ARIAbsUmidity(ARI.T2_Leaving_dry_bulb, ARI.T2wb_Leaving_Air_Wet_Bulb, ARI.Pbatter)
                ARI.EnthJ = AirEnthal(ARI.T2_Leaving_dry_bulb, ARI.X)
                If ARI.EnthJ * ARI.F4 > ARI.H2 Then Exit For
            Next
            ARI.T2wb_Leaving_Air_Wet_Bulb = ARI.T2wb_Leaving_Air_Wet_Bulb - W2
        Next
        ' X here comes from the last trial wet bulb and is scaled by 1000 to compare with x1.
        ARI.x2 = ARI.X * 1000
        ' Coils other than spray coils may not leave wetter than they entered, so x2 is capped at
        ' x1 and X is reset to match.
        If (ARI.IsSprayCoil = 0) Then
            If (ARI.x2 > ARI.x1) Then
                'Congelamento
                ARI.x2 = ARI.x1
                ARI.X = ARI.x2 / 1000
            End If
        End If
        '*** Calcolo Umidita Relativa
        ARI.UR2 = ARIRelHum(ARI.T2_Leaving_dry_bulb, ARI.X, ARI.Pbatter)
        '*** Verifica Saturazione
        If ARI.UR2 > 100 Or ARI.T2wb_Leaving_Air_Wet_Bulb > ARI.T2_Leaving_dry_bulb Then
            ' A relative humidity above 100 or a wet bulb above the dry bulb is clamped to
            ' saturation, with the dry bulb set equal to the wet bulb.
            ARI.UR2 = 100
            ARI.T2_Leaving_dry_bulb = ARI.T2wb_Leaving_Air_Wet_Bulb
        End If

    End Sub

#End Region


#Region "CALCULATION 410-5"  ''41067
    '**********************************************************************
    Public Sub calc4105()
        ARI.CROSS_FACTOR = 1 ''valore di normalizzazione   = 1 ASSUNTA SOLO PER TUBO RAMATO E ALMENO
        ' The dry non-refrigerant rating runs in calc4105_DO, which is called only after
        ' CROSS_FACTOR has been set.
        calc4105_DO()
    End Sub

#End Region


End Module
