' Loads the global ARI record with coil geometry, air-side pressure-drop and heat-transfer
' constants, and finds the fin pitch limits for a tube-pitch code, fin material and thickness.
' DATIFIX fills these values in one of two ways. For a specified geometry it calls GeomSpec;
' otherwise it sets fixed constants and rescales them by ARI.PA. Either way it then calls DpwParm
' for the water-side coefficients. AvailFinMat and StdFinThik try several thicknesses, writing
' each into ARI.FinCod.Thickn and calling MaxFinPitch, which reads PASSO, TubMat, FinCod.MATER and
' Thickn and writes the MaxPitch fields.
Imports PELNEDOR.COILS_AriDataTyp_2012
Imports System
Imports System.Math

Module COILS_ARI41067Mdl_2012

    ''' <summary>
    ''' Returns 0 when ARI has been filled, or -1 when the fixed-geometry inputs are rejected. That
    ''' happens either for a P30-16 RDT case with PA of 4 or more, or when PA lies outside the
    ''' accepted bands tested further down.
    ''' </summary>
    Function DATIFIX() As Integer
        Dim BLADE As Short
        Dim PremDefRapp As Single
        Dim Coef1sts As Single
        Dim NPDatDef As Single
        Dim RFAT As Single

        DATIFIX = 0 'Ok
        If (RTrim(ARI.FinMatNam) = "AlMg2.5") Then
        End If

        ' GeomSpec must run before DpwParm, because it sets CoilTubeDiamIn, which DpwParm reads.
        ' This branch always returns 0.
        If (ARI.IsGeomSpec) Then
            GeomSpec()
            DpwParm()

        Else ' F I X E D   G E O M E T R Y   C A S E 

            ' When CLIEN("AIRCOIL") is true, the first branch is empty and the P30-16 rejection is
            ' skipped.
            If (False OrElse CLIEN("AIRCOIL")) Then

            ElseIf (ARI.RDT And (Trim(ARI.PASSO) = "P30-16") And (ARI.PA >= 4.0#)) Then
                DATIFIX = -1 'COILS_ARI41067
                Exit Function

            End If

            ' With only Case Else, NominalDiamIn is 9.35 for every PASSO value.
            Select Case Trim(ARI.PASSO)
                Case Else
                    ARI.NominalDiamIn = 9.35
            End Select

            ARI.TubePitch = 25.0#
            ARI.HalfTubeHeight = 0.0#

            ' ++++ Passaggio al calcolo delle caratteristiche dei collari al plenum ++++
            ARI.DpaMinRc = 0.05#

            ' ++++ Espoonenti passaggio al calcolo "Generalizzato" ++++
            ARI.DpaVelExpo = 1.8
            ARI.DpaNrExpo = 1.0

            ' These locals mark out the PA bands tested below: a value of -1.8 (with a 0.26
            ' tolerance), or the range 1.6 to 3.
            PremDefRapp = -1.8
            Coef1sts = 1.6
            NPDatDef = 3

            '*******************************************************
            '#### PARAMETRI VALORE STANDARD ####                <-----
            ' Parametri valore di default

            ARI.HFA = 3 * 165#

            ARI.HFB = 0.45
            ARI.DpaBaseCost = 0.3

            ' With Or and And, both sides are evaluated. Since PremDefRapp is -1.8, the tolerance
            ' test can only pass for PA between -2.06 and -1.54, and only when ExecAriCalc is set.
            ' Constants are left unscaled in that case.
            If (CBool(ARI.PA = PremDefRapp Or (ARI.ExecAriCalc And Abs(ARI.PA - PremDefRapp) < 0.26))) Then
                BLADE = -1
            ElseIf (PremDefRapp < 0 And CSng(ARI.PA) >= Coef1sts And ARI.PA <= NPDatDef) Then

                ' RFAT is 1.8 / PA. For example, PA = 2 gives 0.9, so HFA goes from 495 to 445.5
                ' and DpaBaseCost from 0.3 to 0.27. PA = 3 gives 0.6, so HFA becomes 297 and
                ' DpaBaseCost 0.18.
                RFAT = -PremDefRapp / ARI.PA
                PremDefRapp = ARI.PA

                ARI.HFA = ARI.HFA * RFAT
                ARI.DpaBaseCost = ARI.DpaBaseCost * RFAT
                BLADE = -1
            End If

            ' DpwParm runs before the BLADE check, so the water-side coefficients are written even
            ' when the function then returns -1.
            DpwParm()

            ' BLADE starts at 0 and is set to -1 only by one of the two PA bands. Any other PA,
            ' such as 1.0 or 3.5, is rejected here.
            If (BLADE = 0) Then
                DATIFIX = -1
                Exit Function
            End If

            ' The turbo-fin multipliers apply on top of any RFAT scaling. Since 6 / 3 is 2, P6016
            ' multiplies HFA by 1.25 and DpaBaseCost by 1.55. For example, PA = 2 gives HFA =
            ' 445.5 × 1.25 = 556.875.
            If (CBool(ARI.IsTurboFin)) Then
                If (ARI.Geometria = ARI.GeoCod.P6016) Then
                    ARI.HFA = ARI.HFA * (6 / 3 * 0.625)
                    ARI.DpaBaseCost = ARI.DpaBaseCost * (6 / 3 * 0.775)
                End If

                If (ARI.Geometria = ARI.GeoCod.P3012) Then

                    ' For P3012, an entering dry bulb below TE gives factors of 1.25 on HFA and
                    ' 1.2 on DpaBaseCost. Otherwise the factors are 1.13 and 1.33.
                    If (ARI.T1_Entering_DryBulb < ARI.TE) Then

                        ARI.HFA = ARI.HFA * (6 / 3 * 0.625)
                        ARI.DpaBaseCost = ARI.DpaBaseCost * (6 / 3 * 0.6)

                    Else

                        ARI.HFA = ARI.HFA * 1.13
                        ARI.DpaBaseCost = ARI.DpaBaseCost * 1.33

                    End If
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Derives water-side pressure-drop constants from CoilTubeDiamIn as it stands on entry. The
    ''' fixed-geometry branch of DATIFIX sets NominalDiamIn, not CoilTubeDiamIn. For example, a
    ''' diameter of 10 gives 10^1.2 ≈ 15.85. That yields a heating coefficient of about 0.1164, a
    ''' bend length of 0.340, a header length of about 4.755 and a cooling coefficient of about
    ''' 0.1455.
    ''' </summary>
    Private Sub DpwParm()

        ARI.WaterDpCosHeating = 1.845 / ((ARI.CoilTubeDiamIn) ^ 1.2)
        ARI.BendEquLen = 0.052 + 0.0288 * (ARI.CoilTubeDiamIn)
        ARI.ColleEquLen = 0.3 * (ARI.CoilTubeDiamIn) ^ 1.2
        ARI.WaterDpCosCooling = ARI.WaterDpCosHeating * 1.25


    End Sub

    ''' <summary>
    ''' Sets the specified-geometry constants, taking tube pitch and outer diameter from
    ''' ARI.GeomSpec instead of using the fixed values in DATIFIX.
    ''' </summary>
    Sub GeomSpec()

        ARI.TubePitch = ARI.GeomSpec.TubePitch

        ARI.DpaMinRc = 0.0#

        ' ++++ Espoonenti passaggio al calcolo "Generalizzato" ++++
        ARI.DpaVelExpo = 1.84
        ARI.DpaNrExpo = 1.0

        ARI.HFA = 3 * 12

        ARI.HFB = 0.6
        ARI.DpaBaseCost = 0.05

        ARI.CoilTubeOutDiam = ARI.GeomSpec.CoilTubeOutDiam
        ' The inner diameter is the outer diameter less two wall thicknesses. For example, 12.7
        ' with TubThick 0.4 gives 11.9. NominalDiamIn then takes the same value.
        ARI.CoilTubeDiamIn = ARI.CoilTubeOutDiam - ARI.TubThick * 2
        ARI.NominalDiamIn = ARI.CoilTubeDiamIn
        ' Int truncates toward negative infinity, so any partial pitch is dropped. For example,
        ' QuotB 510 with pitch 25 gives 20.4, which becomes 20 tubes.
        ARI.NT = Int((ARI.QuotB) / ARI.TubePitch)

        ARI.HalfTubeHeight = 0.0#

        ' PA is written in both its text and numeric forms before GivePasso runs, so the call sees
        ' 0.001 in each.
        ARI.Dati.PA = ".001"
        ARI.PA = 0.001
        Call GivePasso()

    End Sub

    ''' <summary>
    ''' Returns -1 if ARI.FinMat has a positive standard maximum pitch at any of the nine listed
    ''' thicknesses, and 0 otherwise. An unrecognised PASSO makes MaxFinPitch return -1 for every
    ''' thickness, so the result is then 0.
    ''' </summary>
    Function AvailFinMat() As Short
        Dim Als() As Single
        Dim i As Short
        Dim MAT As Short
        Dim Thk As Single
        '=====================================================================

        AvailFinMat = 0 ' Generic error

        ' Element 0 of the array is never read; the loop runs from 1 to 9.
        ReDim Als(9)

        Als(1) = 0.1
        Als(2) = 0.11
        Als(3) = 0.13
        Als(4) = 0.15
        Als(5) = 0.2
        Als(6) = 0.25
        Als(7) = 0.34
        Als(8) = 0.4
        Als(9) = 0.48

        MAT = ARI.FinCod.MATER
        Thk = ARI.FinCod.Thickn

        ' MATER and Thickn are saved and overwritten for each probe. The loop stops at the first
        ' thickness whose MaxPitchSTD is above zero.
        ARI.FinCod.MATER = ARI.FinMat
        For i = 1 To 9
            ARI.FinCod.Thickn = Als(i)
            MaxFinPitch()
            If (ARI.FinCod.MaxPitchSTD > 0.0#) Then
                AvailFinMat = -1
                Exit For
            End If
        Next i
        ' Only MATER and Thickn are restored. The MaxPitch fields keep the values from the last
        ' probe.
        ARI.FinCod.MATER = MAT
        ARI.FinCod.Thickn = Thk
    End Function

    Sub StdFinThik()
        Dim kp As Short
        Dim i As Short
        '========================================================================================

        ARI.FinCod.StdThickn = 0
        ARI.FinCod.CollarType = 0
        ' StdThickn and CollarType are reset first, so these shortcut geometries return with
        ' CollarType 0. FeZn fins on the P38, P45 and P50 codes get 0.48; other materials get 0.4.
        If (CBool(ARI.Geometria = ARI.GeoCod.P2522 Or ARI.Geometria = ARI.GeoCod.P2525)) Then
            ARI.FinCod.Thickn = 0.1
            ARI.FinCod.StdThickn = ARI.FinCod.Thickn
            Exit Sub

        ElseIf (ARI.Geometria = ARI.GeoCod.P5440) Then
            ARI.FinCod.Thickn = 0.12
            ARI.FinCod.StdThickn = ARI.FinCod.Thickn
            Exit Sub

        ElseIf (Trim(ARI.PASSO) = "P38-3/8" Or Trim(ARI.PASSO) = "P45-1/2" Or Trim(ARI.PASSO) = "P50-1/2") Then
            If (ARI.FinCod.MATER = ARI.FinCod.FeZn) Then
                ARI.FinCod.Thickn = 0.48
            Else
                ARI.FinCod.Thickn = 0.4
            End If
            ARI.FinCod.StdThickn = ARI.FinCod.Thickn
            Exit Sub
        End If

        ' The first pass looks for the thinnest listed thickness whose standard pitch limit covers
        ' FinCod.Pitch. Only if none is found does the second pass use the ALT limits and set a
        ' CollarType. For example, aluminium on P60-16 with TubMat 1 and Pitch 9 fails every
        ' standard limit (the best is 7.5). It then takes 0.2 in the second pass with ALT limit 10
        ' and CollarType 1.
        For kp = 1 To 2 'ciclo pass std e pass alt

            For i = 1 To 8
                If i = 1 Then
                    'Spessori
                    ARI.FinCod.Thickn = 0.1
                End If
                If i = 2 Then
                    ARI.FinCod.Thickn = 0.11
                End If
                If i = 3 Then
                    ARI.FinCod.Thickn = 0.12
                End If
                If i = 4 Then
                    ARI.FinCod.Thickn = 0.13
                End If
                If i = 5 Then
                    ARI.FinCod.Thickn = 0.15
                End If
                If i = 6 Then
                    ARI.FinCod.Thickn = 0.2
                End If
                If i = 7 Then
                    ARI.FinCod.Thickn = 0.25
                End If
                ' If neither pass succeeds, StdThickn and CollarType stay 0 and Thickn is left at
                ' this last value, 0.4 or 0.34 for FeZn.
                If i = 8 Then
                    ARI.FinCod.Thickn = 0.4 ' spessore tipico aisi
                    If ARI.FinCod.MATER = ARI.FinCod.FeZn Then
                        ARI.FinCod.Thickn = 0.34
                    End If
                End If
                MaxFinPitch()
                If kp = 1 Then 'passi std
                    If ARI.FinCod.MaxPitchSTD >= ARI.FinCod.Pitch Then
                        ARI.FinCod.StdThickn = ARI.FinCod.Thickn
                    End If
                Else 'passi alt.
                    If ARI.FinCod.MaxPitchALT >= ARI.FinCod.Pitch Then
                        ARI.FinCod.StdThickn = ARI.FinCod.Thickn
                        If Trim(ARI.PASSO) = "P30-16" Then
                            ARI.FinCod.CollarType = 2  'nastro di PVC
                        Else
                            ARI.FinCod.CollarType = 1  'colletto di plastica
                        End If
                    End If
                End If
                ' StdThickn above zero is the success signal. Both this test and the outer one are
                ' needed to leave both loops.
                If ARI.FinCod.StdThickn > 0.0 Then
                    Exit For
                End If
            Next i

            If ARI.FinCod.StdThickn > 0.0 Then
                Exit For
            End If

        Next kp
    End Sub

    ''' <summary>
    ''' Writes the fin pitch limits in millimetres (the value divided by 100) for the current PASSO,
    ''' material and thickness. Combinations not listed leave all three limits at 0, while an
    ''' unrecognised PASSO gives -1.
    ''' </summary>
    Sub MaxFinPitch()
        '==============================================================================================

        Dim AlPlast As Short

        ' TubMat codes 5 to 8 set AlPlast. On P60-16, P40-16 and P30-16, this rules out
        ' thicknesses under 0.19 for the aluminium, AlMg and Aluver fins.
        If ARI.TubMat > 4 And ARI.TubMat < 9 Then
        ' Tipi tuba else .. piu crudo   ' Se stainless steel, a pressione danno
            AlPlast = -1
        Else
            AlPlast = 0
        End If

        ' Resetting all three limits first keeps values from an earlier call, such as one of the
        ' probe loops above, from carrying over.
        ARI.FinCod.MaxPitchSTD = 0.0
        ARI.FinCod.MaxPitchALT = 0.0
        ARI.FinCod.MaxPitchROW1 = 0.0

        If Trim(ARI.PASSO) = "P60-16" Or Trim(ARI.PASSO) = "P40-16" Then

            If ARI.FinCod.MATER = ARI.FinCod.alumin Then
                If ARI.FinCod.Thickn = 0.13 Then ARI.FinCod.MaxPitchSTD = 500.0# * 1 / 100.0# ' mm
                If ARI.FinCod.Thickn = 0.2 Then

                    ARI.FinCod.MaxPitchSTD = 700.0# * 1 / 100.0#
                    ARI.FinCod.MaxPitchALT = 1000.0# * 1 / 100.0#

                End If
                If ARI.FinCod.Thickn = 0.25 Then
                    ARI.FinCod.MaxPitchSTD = 750.0# * 1 / 100.0#
                    ARI.FinCod.MaxPitchALT = 1250.0# * 1 / 100.0#
                End If
                If ARI.FinCod.Thickn = 0.4 Then ARI.FinCod.MaxPitchSTD = 600.0# * 1 / 100.0# ' aisi

                ' AlPlast is -1 or 0, so the And is true only when it is set and the thickness is
                ' below 0.19. For example, aluminium 0.13 with TubMat 6 first gets 5 mm, which is
                ' then cleared to 0.
                If Not CBool(AlPlast And ARI.FinCod.Thickn < 0.19) Then GoTo etichetta

                ' Se uno spessore non disponibile
                ARI.FinCod.MaxPitchSTD = 0.0# ' per default
                Exit Sub

            ElseIf ARI.FinCod.MATER = ARI.FinCod.AlMg Then
                If ARI.FinCod.Thickn = 0.13 Then ARI.FinCod.MaxPitchSTD = 400.0# * 1 / 100.0# ' mm
                If ARI.FinCod.Thickn = 0.25 Then

                    ARI.FinCod.MaxPitchSTD = 400.0# * 1 / 100.0# ' std
                    ARI.FinCod.MaxPitchALT = 800.0# * 1 / 100.0# ' alt

                End If

                If Not CBool(AlPlast And ARI.FinCod.Thickn < 0.19) Then GoTo etichetta

                ' Se uno spessore non disponibile
                ARI.FinCod.MaxPitchSTD = 0.0# ' per default
                ARI.FinCod.MaxPitchALT = 0.0# ' per default
                Exit Sub


            ElseIf ARI.FinCod.MATER = ARI.FinCod.Aluver Then
                If ARI.FinCod.Thickn = 0.13 Then ARI.FinCod.MaxPitchSTD = 400.0# * 1 / 100.0# ' mm
                If ARI.FinCod.Thickn = 0.25 Then
                    ARI.FinCod.MaxPitchSTD = 600.0# * 1 / 100.0#
                    ARI.FinCod.MaxPitchALT = 1000.0# * 1 / 100.0#
                End If
                If ARI.FinCod.Thickn = 0.4 Then ARI.FinCod.MaxPitchSTD = 400.0# * 1 / 100.0# ' aisi

                If Not CBool(AlPlast And ARI.FinCod.Thickn < 0.19) Then GoTo etichetta

                ' Se uno spessore non disponibile
                ARI.FinCod.MaxPitchSTD = 0.0# ' per default
                ARI.FinCod.MaxPitchALT = 0.0#
                Exit Sub
            ElseIf ARI.FinCod.MATER = ARI.FinCod.Cu Or ARI.FinCod.MATER = ARI.FinCod.CuSn Then
                If ARI.FinCod.Thickn = 0.11 Then ARI.FinCod.MaxPitchSTD = 500.0# * 1 / 100.0# ' mm
                If ARI.FinCod.Thickn = 0.2 Then
                    ARI.FinCod.MaxPitchSTD = 700.0# * 1 / 100.0#
                    ARI.FinCod.MaxPitchALT = 1000.0# * 1 / 100.0#
                End If

            ElseIf ARI.FinCod.MATER = ARI.FinCod.Aisi304 Then
                ' Only the stainless fins set a first-row limit, and only at 0.15.
                If ARI.FinCod.Thickn = 0.15 Then
                    ARI.FinCod.MaxPitchSTD = 600.0# * 1 / 100.0#
                    ARI.FinCod.MaxPitchALT = 1000.0# * 1 / 100.0#
                    ARI.FinCod.MaxPitchROW1 = 600.0# * 1 / 100.0#
                End If
            ElseIf ARI.FinCod.MATER = ARI.FinCod.Aisi316 Then
                If ARI.FinCod.Thickn = 0.15 Then
                    ARI.FinCod.MaxPitchSTD = 600.0# * 1 / 100.0#
                    ARI.FinCod.MaxPitchALT = 800.0# * 1 / 100.0#
                    ARI.FinCod.MaxPitchROW1 = 600.0# * 1 / 100.0#
                End If
            End If

        ElseIf Trim(ARI.PASSO) = "P30-16" Then
            If ARI.FinCod.MATER = ARI.FinCod.alumin Then
                If ARI.FinCod.Thickn = 0.13 Then ARI.FinCod.MaxPitchSTD = 400.0# * 1 / 100.0# ' mm

                If ARI.FinCod.Thickn = 0.2 Then

                    ARI.FinCod.MaxPitchSTD = 400.0# * 1 / 100.0#
                    ARI.FinCod.MaxPitchALT = 700.0# * 1 / 100.0#

                End If

                If ARI.FinCod.Thickn = 0.25 Then ARI.FinCod.MaxPitchSTD = 400.0# * 1 / 100.0#
                If ARI.FinCod.Thickn = 0.25 Then ARI.FinCod.MaxPitchALT = 700.0# * 1 / 100.0#


                If Not CBool(AlPlast And ARI.FinCod.Thickn < 0.19) Then GoTo etichetta


                ' Se uno spessore non disponibile
                ARI.FinCod.MaxPitchSTD = 0.0# ' per default
                ARI.FinCod.MaxPitchALT = 0.0# ' per default
                Exit Sub
            ElseIf ARI.FinCod.MATER = ARI.FinCod.AlMg Then
                If ARI.FinCod.Thickn = 0.13 Then ARI.FinCod.MaxPitchSTD = 400 * 1 / 100 ' mm
                If ARI.FinCod.Thickn = 0.25 Then ARI.FinCod.MaxPitchSTD = 400 * 1 / 100

                If Not CBool(AlPlast And ARI.FinCod.Thickn < 0.19) Then GoTo etichetta

                ' Se uno spessore non disponibile
                ARI.FinCod.MaxPitchSTD = 0.0# ' per default
                ARI.FinCod.MaxPitchALT = 0.0# ' per default
                Exit Sub
            ElseIf ARI.FinCod.MATER = ARI.FinCod.Aluver Then
                If ARI.FinCod.Thickn = 0.13 Then ARI.FinCod.MaxPitchSTD = 400 * 1 / 100 ' mm
                If ARI.FinCod.Thickn = 0.25 Then ARI.FinCod.MaxPitchSTD = 400 * 1 / 100
                If ARI.FinCod.Thickn = 0.25 Then ARI.FinCod.MaxPitchALT = 600 * 1 / 100

                If Not CBool(AlPlast And ARI.FinCod.Thickn < 0.19) Then GoTo etichetta

                ' Se uno spessore non disponibile
                ARI.FinCod.MaxPitchSTD = 0.0# ' per default
                ARI.FinCod.MaxPitchALT = 0.0# ' per default
                Exit Sub
            ElseIf ARI.FinCod.MATER = ARI.FinCod.Cu Or ARI.FinCod.MATER = ARI.FinCod.CuSn Then
                If ARI.FinCod.Thickn = 0.11 Then ARI.FinCod.MaxPitchSTD = 400.0# * 1 / 100.0# ' mm ' era 500
                If ARI.FinCod.Thickn = 0.2 Then

                    ARI.FinCod.MaxPitchSTD = 400.0# * 1 / 100.0#
                    ARI.FinCod.MaxPitchALT = 700.0# * 1 / 100.0#

                End If
            End If

        ElseIf Trim(ARI.PASSO) = "P30-12" Then
            ' On P30-12, no ALT limit is set and AlPlast is not consulted. The Exit Sub statements
            ' here end the routine exactly as reaching the label would.
            If ARI.FinCod.MATER = ARI.FinCod.alumin Then
                If ARI.FinCod.Thickn = 0.1 Then ARI.FinCod.MaxPitchSTD = 300.0# * 1 / 100.0# ' mm
                If ARI.FinCod.Thickn = 0.13 Then ARI.FinCod.MaxPitchSTD = 500.0# * 1 / 100.0#
                If ARI.FinCod.Thickn = 0.2 Then ARI.FinCod.MaxPitchSTD = 500.0# * 1 / 100.0#
                If ARI.FinCod.Thickn = 0.25 Then
                    ARI.FinCod.MaxPitchSTD = 500.0# * 1 / 100.0#
                    Exit Sub
                End If
            ElseIf ARI.FinCod.MATER = ARI.FinCod.AlMg Then
                If ARI.FinCod.Thickn = 0.13 Then ARI.FinCod.MaxPitchSTD = 300.0# * 1 / 100.0# ' mm
                If ARI.FinCod.Thickn = 0.25 Then
                    ARI.FinCod.MaxPitchSTD = 300.0# * 1 / 100.0#
                    Exit Sub
                End If
            ElseIf ARI.FinCod.MATER = ARI.FinCod.Aluver Then
                If ARI.FinCod.Thickn = 0.13 Then ARI.FinCod.MaxPitchSTD = 500.0# * 1 / 100.0# ' mm
                If ARI.FinCod.Thickn = 0.25 Then
                    ARI.FinCod.MaxPitchSTD = 500.0# * 1 / 100.0#
                    Exit Sub
                End If
            ElseIf ARI.FinCod.MATER = ARI.FinCod.Cu Or ARI.FinCod.MATER = ARI.FinCod.CuSn Then
                If ARI.FinCod.Thickn = 0.11 Then ARI.FinCod.MaxPitchSTD = 300.0# * 1 / 100.0# ' mm ' era 500
                If ARI.FinCod.Thickn = 0.2 Then
                    ARI.FinCod.MaxPitchSTD = 500.0# * 1 / 100.0#
                    Exit Sub
                End If
            End If
        ElseIf Trim(ARI.PASSO) = "P60-21" Then
            ' On P60-21, each listed material has a single valid thickness: 0.25 for aluminium and
            ' Fe, and 0.34 for FeZn.
            If ARI.FinCod.MATER = ARI.FinCod.alumin Then
                If ARI.FinCod.Thickn = 0.25 Then
                    ARI.FinCod.MaxPitchSTD = 700.0# * 1 / 100.0# ' mm
                    ARI.FinCod.MaxPitchALT = 1000.0# * 1 / 100.0# ' mm
                    Exit Sub
                End If
            ElseIf ARI.FinCod.MATER = ARI.FinCod.Fe Then
                If ARI.FinCod.Thickn = 0.25 Then
                    ARI.FinCod.MaxPitchSTD = 700.0# * 1 / 100.0# ' mm
                    ARI.FinCod.MaxPitchALT = 1300.0# * 1 / 100.0# ' mm
                    Exit Sub
                End If
            ElseIf ARI.FinCod.MATER = ARI.FinCod.FeZn Then
                If ARI.FinCod.Thickn = 0.34 Then
                    ARI.FinCod.MaxPitchSTD = 700.0# * 1 / 100.0# ' mm
                    ARI.FinCod.MaxPitchALT = 1300.0# * 1 / 100.0# ' mm
                    Exit Sub
                End If
            End If
        Else
            ' Because -1 is never above zero, AvailFinMat and the StdFinThik loops treat this case
            ' as having no usable pitch.
            ARI.FinCod.MaxPitchSTD = -1.0# 'Rows geometry unknown
        End If

' Jumping here ends the routine with the limits as they stand.
etichetta:

    End Sub

End Module
