Option Explicit On
Imports System.Math
Module COILS_Converter


    ''' <summary>
    ''' Holds -1 or 0, so the bitwise Not in Converter works as a logical test.
    ''' </summary>
    Private AllowedARIGeom As Short
    Private I As Short
    Private F As String

    Public Sub Converter()

        ' VENTILATION COILS - OEM4 PROGRAM
        ' CONVERTER ROUTINES
        ' December 2014

        ARI.PressedKey = 4
        ARI.QUEF = 0.0
        ARI.QADRY = 0.0
        ' Cleared here because TakeDataFromDatiDat leaves X at zero when no humidity is given, and
        ' DatiAtExit adds to FF.
        ARI.X = 0.0
        ARI.FF = 0.0

        ' TAKE NECESSARY VARIABLES FROM DATI CLASS 
        TakeDataFromDatiDat()

        ' SET VARIABLES TO NEEDED FORM  AT EXIT FROM CONVERTER
        DatiAtExit()

        ARI.IsSteamCoil = 0

        ' Runs after the inputs are read, so for steam or Freon it overwrites TW1, TW2 and WWI.
        HiPrefixed()

        If ARI.FinSpac < 0.1 Then
            BareTubeParm()
        End If

        'UPGRADE SUPPORT 06/02/2015
        AllowedGeom()

        ' When AllowedARIGeom is False (0), Not gives -1, which counts as True.
        If (Not AllowedARIGeom) Then
            NotAllowedGeom()
        End If

    End Sub              'CONVERTER

    Private Sub WrongMat()

        ARI.ErMesg = "NOT ALLOWED: COIL MATERIAL"
        ARI.PressedKey = 10

    End Sub

    Private Sub NotAllowedGeom()

        ARI.ErMesg = "NOT ALLOWED: COIL GEOMETRY"
        ARI.PressedKey = 10

    End Sub

    Private Sub TakeDataFromDatiDat()

        ' A result of 1 means a geometry rejection and 2 a material rejection; any other value
        ' carries on.
        I = ConvGeoData()

        If I = 1 Then
            NotAllowedGeom()
            Exit Sub
        ElseIf I = 2 Then
            WrongMat()
            Exit Sub
        End If

        ' A negative entering wet-bulb value sets the special flag. That flag later zeroes both
        ' UR1I and T1wb.
        If DecP(ARI.Dati.TBU1) < 0.0 Then
            ARI.IsSpecialCp = -1
        Else
            ARI.IsSpecialCp = 0
        End If

        If DecP(ARI.Dati.RC) <> 0.0 Then
            ARI.ErMesg = "Rc fix not admitted"
            ARI.PressedKey = 10
            Exit Sub
        End If

        If ARI.FluidoInt = ARI.FluidCod.Olio Then
            ' OLIO
            ARI.DensGlycol = ARI.PesoSpecif
            ARI.CpGlycol = ARI.CalSpecif * 4.186
            ARI.kGlycol = ARI.LiqConductiv / 0.86
            ARI.VisGlycol = ARI.VIS
            ARI.TubeWallVisc = ARI.VIS
        ElseIf ARI.FluidoInt = ARI.FluidCod.Speciale Then
            ConverPhysicalProp()
        ElseIf Not (ARI.FluidoInt = ARI.FluidCod.Vapore Or ARI.FluidoInt = ARI.FluidCod.Freon Or ARI.FluidoInt = ARI.FluidCod.Acqua Or ARI.FluidoInt >= 5) Then
            FluidNotAdmitted()
            Exit Sub
        End If

        ARI.UR1I = DecP(ARI.Dati.UR1) ' IF STEAM COIL UR1=0.

        If ARI.IsSpecialCp Then ARI.UR1I = 0.0

        ARI.T1wb = DecP(ARI.Dati.TBU1)
        If ARI.Dati.TBU2 = "Spr.C." Then
            ARI.IsSprayCoil = -1
        Else
            ARI.IsSprayCoil = 0
        End If
        If ARI.IsSpecialCp Then ARI.T1wb = 0.0

        ARI.TW1 = DecP(ARI.Dati.TE)

        ' An empty or zero inlet temperature falls back to ARI.TE.
        If ARI.TW1 = 0.0 Then ARI.TW1 = ARI.TE

        ARI.TW2 = DecP(ARI.Dati.TU)
        ARI.PS = DecP(ARI.Dati.PRESSARIA)
        ARI.UDB = DecP(ARI.Dati.t2)
        ARI.URH = DecP(ARI.Dati.UR2)
        ' NEW 4121
        If ARI.PS > 100.0 Then
            ' Values above 100 are mapped through an exponential rather than read as a pressure.
            ' For example, 333 gives 0.9671, which becomes about 979.9 after the scaling below.
            ARI.PS = 0.9671052631578947 * Exp(-0.000112809 * (ARI.PS - 333.0))
        ElseIf ARI.SIUnits Then
            ARI.PS = ARI.PS / 1.01325 ' bar  to atmosphere
        End If

        ' This step scales to the 1013.25 basis. With SI input of 1 bar: 1/1.01325 = 0.987, times
        ' 1013.25 gives 1000.
        ARI.PS = ARI.PS * 1013.25

        If ARI.PS <= 0.0 Then ARI.PS = 1013.25

        ' A negative J1 is read directly as humidity divided by 1000. A positive J1 is passed
        ' through Abs_Humid_2_kcal. Either way, relative humidity is then recomputed at the coil
        ' pressure and replaces UR1I.
        ARI.X = -DecP(ARI.Dati.J1) / 1000.0
        If ARI.X > 0.0 Then
            ARI.Pbatter = ARI.PS
            ARI.UR = ARIRelHum(ARI.T1_Entering_DryBulb, ARI.X, ARI.Pbatter)
            ARI.UR1I = ARI.UR
        ElseIf ARI.X < 0.0 Then
            ARI.J1 = DecP(ARI.Dati.J1)

            If ARI.SIUnits Then ARI.J1 = ARI.J1 / 4.186

            ARI.X = Abs_Humid_2_kcal(ARI.T1_Entering_DryBulb, ARI.J1)
            ARI.Pbatter = ARI.PS
            ARI.UR = ARIRelHum(ARI.T1_Entering_DryBulb, ARI.X, ARI.Pbatter)
            ARI.UR1I = ARI.UR
        Else
            ARI.X = 0.0
        End If

        '''''''''' TAKE AIR FLOW 
        If DecP(ARI.Dati.kgh) > 0.0 Then
            If ARI.SIUnits Then

                ARI.WA60 = DecP(ARI.Dati.kgh) * 1000.0

            Else

                ARI.WA60 = DecP(ARI.Dati.kgh) / 3.6
            End If
        Else
            If ARI.UNITS = 1 Then

                ARI.QADRY = DecP(ARI.Dati.m3h) * ARI.KGM3 / 1.2 * 3600.0
                ARI.WA60 = DecP(ARI.Dati.m3h) * ARI.KGM3 * 1000.0

            Else
                ARI.QADRY = DecP(ARI.Dati.m3h) * ARI.KGM3 / 1.2

                ARI.WA60 = DecP(ARI.Dati.m3h) * ARI.KGM3 / 3.6
            End If
        End If

        If ARI.SIUnits Then
            ARI.FF = DecP(ARI.Dati.FF) ' SI UNITS M2 C W-1
        Else
            ARI.FF = DecP(ARI.Dati.FF) * .86 ' SI UNITS M2 C W-1
        End If

        If ARI.SIUnits Then
            ARI.WWI = DecP(ARI.Dati.litrih) '  KG /S
        Else
            ARI.WWI = DecP(ARI.Dati.litrih) / 3600.0 '  KG /S
        End If

        If ARI.SIUnits Then
            ARI.QT = DecP(ARI.Dati.KCALH) * 1000.0
        Else
            ARI.QT = DecP(ARI.Dati.KCALH) / 0.86
        End If

        ' When no capacity is given, ARI.KCAL is used instead. For cooling, this happens only if
        ' no outlet humidity is set; for heating, it happens in every case.
        If ARI.QT <= 0.0 And ARI.TW1 < ARI.T1_Entering_DryBulb And ARI.URH = 0.0 Then ARI.QT = ARI.KCAL / 0.86

        If ARI.QT <= 0.0 And ARI.TW1 > ARI.T1_Entering_DryBulb Then ARI.QT = ARI.KCAL / 0.86 ' NO HUMIDITY AVAILABLE

        ARI.GycolPerc = DecP(ARI.Dati.Perc)
        ARI.GlycolTwmInp = ARI.TempMed


    End Sub          ' TAKEDATAFROMDATI

    Private Sub ConverPhysicalProp()

        ARI.DensGlycol = DecP(ARI.Dati.PesoSpec)

        ' A negative density is taken as a value that needs dividing by 1000, with the sign
        ' dropped.
        If ARI.DensGlycol < 0.0 Then ARI.DensGlycol = -ARI.DensGlycol / 1000.0

        ARI.CpGlycol = DecP(ARI.Dati.calSpec)
        ARI.kGlycol = DecP(ARI.Dati.conducib)
        ARI.VisGlycol = DecP(ARI.Dati.viscos)
        ARI.TubeWallVisc = ARI.VisGlycol
        ' Only non-SI input is rescaled; SI values are stored as entered.
        If ARI.SIUnits = False Then
            ARI.CpGlycol = ARI.CpGlycol * 4.186
            ARI.kGlycol = ARI.kGlycol / 0.86
        End If

    End Sub          ' CONVERPHYSICALPROP


    Private Sub FluidNotAdmitted()

        ARI.ErMesg = "TUBE SIDE FLUID TYPE NOT ADMITTED"
        ARI.PressedKey = 10
        Exit Sub

    End Sub

    Private Sub DatiAtExit()

        '''''''''''''''''''''''''''
        ' SET CLASS DATI VARIABLES
        ' AT END OF DATI CLASS 

        CalcBondResistance()

        ' The bond-resistance routine can signal a material problem by putting WRONGMAT in ErMesg.
        ' That is replaced here by the standard material rejection.
        F = UCase(ARI.ErMesg)
        I = InStr(F, "WRONGMAT")

        If I > 0 Then WrongMat()

        ARI.FF = ARI.BondResistance + ARI.FF


    End Sub

    Private Sub HiPrefixed()

        ARI.HiInput = 0.0


        'condensing or evaporating
        If ARI.FluidoInt = ARI.FluidCod.Vapore Then ARI.IsSteamCoil = -1


        ' For condensing or evaporating fluids, the flow rate is cleared and the temperatures come
        ' from saturation values. Heating uses the saturation temperature as the inlet; cooling
        ' uses it as the outlet.
        If ARI.FluidoInt = ARI.FluidCod.Vapore Or ARI.FluidoInt = ARI.FluidCod.Freon Then

            ARI.WWI = 0.0

            If ARI.HeatOrCool = ARI.HC_Modes.Heating Then

                ARI.TW1 = ARI.FluidSaturTempAtDewPoint

                ARI.TW2 = ARI.TempCondOut

                ARI.HiInput = ARI.Hinternal / 0.86

            Else
                ARI.TW1 = ARI.TempEvapoInlet

                ARI.TW2 = ARI.FluidSaturTempAtDewPoint

                ARI.HiInput = ARI.Hinternal / 0.86
            End If
        End If

    End Sub


    Private Sub AllowedGeom()

        'CHECK FOR ALLOWED GEOMETRY IN DOCUMENT (ARI_4121.doc)
        AllowedARIGeom = True
        ' A zero ARI.NF skips every check, so the geometry counts as allowed.
        If ARI.NF = 0.0 Then Exit Sub

        If ARI.IsTurboFin Then
            ' No later branch resets the flag to True. A turbo fin therefore stays rejected, even
            ' on the P2522, P2525 and P5440 geometries that otherwise pass.
            AllowedARIGeom = False
        End If

        If ARI.Geometria = ARI.GeoCod.P6016 Or ARI.Geometria = ARI.GeoCod.P4016 Then
            ' Each family allows a closed range of fin spacing. For example, a P3016 coil at 6.0
            ' is over 5.1, so it is rejected.
            If ARI.FinSpac > 8.1 Then AllowedARIGeom = False
            If ARI.FinSpac < 1.5 Then
                AllowedARIGeom = False
                Exit Sub
            End If
        ElseIf (ARI.Geometria = ARI.GeoCod.P2522) Or (ARI.Geometria = ARI.GeoCod.P2525) Or (ARI.Geometria = ARI.GeoCod.P5440) Then
            Exit Sub
        ElseIf ARI.Geometria = ARI.GeoCod.P3016 Then
            If ARI.FinSpac > 5.1 Then AllowedARIGeom = False
            If ARI.FinSpac < 1.5 Then
                AllowedARIGeom = False
                Exit Sub
            End If
        ElseIf ARI.Geometria = ARI.GeoCod.P3012 Then
            If ARI.FinSpac > 4.1 Then AllowedARIGeom = False
            If ARI.FinSpac < 1.5 Then
                AllowedARIGeom = False
                Exit Sub
            End If
        ElseIf ARI.Geometria = ARI.GeoCod.P6021 Then
            ' For P6021 the lower limit depends on material. FeZn tube allows down to 3.9; Fe or
            ' stainless fins down to 2.4; everything else down to 1.9.
            If ARI.TubMat = ARI.TubCod.FeZn Then
                If ARI.FinSpac > 13.1 Then AllowedARIGeom = False
                If ARI.FinSpac < 3.9 Then
                    AllowedARIGeom = False
                    Exit Sub
                End If
            ElseIf ARI.FinMat = ARI.FinCod.Fe Or ARI.FinMat = ARI.FinCod.Aisi304 Or ARI.FinMat = ARI.FinCod.Aisi316 Then
                If ARI.FinSpac > 13.1 Then AllowedARIGeom = False
                If ARI.FinSpac < 2.4 Then
                    AllowedARIGeom = False
                    Exit Sub
                End If
            Else
                If ARI.FinSpac > 13.1 Then AllowedARIGeom = False
                If ARI.FinSpac < 1.9 Then
                    AllowedARIGeom = False
                    Exit Sub
                End If
            End If
        Else
            ' Any geometry code not listed is rejected.
            AllowedARIGeom = False
            Exit Sub
        End If

    End Sub


End Module
