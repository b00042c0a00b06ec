' Sizes a coil for one operating point and keeps the cheapest result across fin spacings. Nucleo
' runs Section1Calc first, then the cooling or heating row calculation, the row cap and the
' pressure-drop steps. Every step shares the ARI state. A blank first character of ARI.ErMesg
' means no error so far, and each stage checks it before going on. SaveCalcValsOfFinSpac stores
' the current results into one Solution slot per fin spacing, and SelectcMostEconom later picks
' the lowest-priced slot.
Option Strict Off
Option Explicit On

Imports System


Partial Module COILS_ARI41067Mdl_2012

	Public Sub Nucleo()

        Dim HRAir1 As Single

        Section1Calc()


		' Section1Calc may already have set an error, so nothing else runs unless the message
		' still starts with a space.
		If Left(ARI.ErMesg, 1) = " " Then
			If ARI.HeatOrCool = 2 Then 
                CoolingSectionA()
                CoolingRowsCycle()

                ChkMaxRows()

				If Left(ARI.ErMesg, 1) = " " Then
                    CalcDPAria()
                    CalcAirOffConditions()
				Else
                    Exit Sub
				End If


			Else
                HeatingDTM()
                HeatingRowsCycle()

                ChkMaxRows()

                If Left(ARI.ErMesg, 1) <> " " Then Exit Sub

                ' For spray coils the leaving temperature is taken as given rather than computed.
                If ARI.IsSprayCoil Then
                    ARI.AirT2 = ARI.T2_Leaving_dry_bulb
                End If

                If ARI.IsSprayCoil = 0 AndAlso ARI.UmidRel1 > 0.0! Then
                    ' Leaving enthalpy is the entering enthalpy plus the required power spread
                    ' over the air flow, using the same 1.225 factor as Section1Calc. Relative
                    ' humidity is then derived from it, and a negative result is clamped to zero.
                    HRAir1 = ARI.J1AirIn + (ARI.ReqPowerKcalh / (1.225 * ARI.StdMCH))
                    ARI.UR2 = REL_UMID(ARI.AirT2, Abs_Humid_2_kcal(ARI.AirT2, HRAir1), ARI.PRESS_Ata)
                    If ARI.UR2 < 0.0! Then ARI.UR2 = 0.0!
                End If


                CalcDPAria()

			End If


			' The fin check is skipped only when both the customer and the reference start with
			' "6021".
			If Not (Left(ARI.Dati.Cliente, 4) = "6021" And Left(ARI.Dati.riferim, 4) = "6021") Then
				If ARI.FinCod.MATER = 7 And (ARI.Geometria = ARI.GeoCod.P6021 And ARI.PA < 4.5! And ARI.NR > 4.0!) Then
					ARI.ErMesg = "WRONG FIN SPACING FOR FE-ZN WITH NR>4"
					' When RDT is zero, the message is shown through LOCALSMsg and then reset to
					' 30 spaces, so callers testing the first character see no error.
					If ARI.RDT = 0 Then
                        LOCALSMsg()
						ARI.ErMesg = "                              "

					End If
				End If
			End If
		End If
    End Sub

    ''' <summary>
    ''' If a row limit NR2 is set and exceeded, NR is capped when rows came from input; otherwise it
    ''' becomes an error.
    ''' </summary>
    Private Sub ChkMaxRows()
        If ARI.NR2 > 0.0! Then
            If ARI.NR > ARI.NR2 Then
                If ARI.NrInput > 0 Then
                    ARI.NR = ARI.NR2
                Else
                    ARI.ErMesg = "MORE THEN 40 rows required"
                End If
            End If
        End If
    End Sub

    Public Sub SelectcMostEconom()

        If ARI.ISDLL Then

            If UCase(Left(ARI.Dati.PA, 1)) = "F" OrElse Trim(ARI.Dati.PA) = "-1" Then
                ' Not on a Boolean gives 0 only for True, so this test passes when ConPrezzi is
                ' set and the fin spacing range covers more than one index.
                If ARI.FinSpcs.IDX1 <> ARI.FinSpcs.IDX2 AndAlso (Not ARI.ConPrezzi) = 0 Then

                    Dim i As Short
                    Dim Exit2 As Short = 0
                    ' Exit2 becomes -1 as soon as any slot from 0 to IDX2-IDX1 has a nonzero
                    ' price, which lets the search below run.
                    For i = ARI.FinSpcs.IDX1 To ARI.FinSpcs.IDX2

                        If ARI.Solution(i - ARI.FinSpcs.IDX1).Prezzo Then
                            Exit2 = -1
                            Exit For
                        End If

                    Next i

                    If (Not Exit2) = 0 Then
                        Exit2 = 0
                        Dim j As Short

                        ' A linear scan keeps the first lowest Prezzo. For example, prices 500,
                        ' 420, 420 give Exit2 = 1, and that slot is copied into Solution(0). The
                        ' range is then collapsed to the single index 1.
                        For i = ARI.FinSpcs.IDX1 + 1 To ARI.FinSpcs.IDX2
                            j = i - ARI.FinSpcs.IDX1
                            If ARI.Solution(j).Prezzo < ARI.Solution(Exit2).Prezzo Then
                                Exit2 = j
                            End If
                        Next i
                        If Exit2 Then
                            ARI.Solution(0) = ARI.Solution(Exit2)
                        End If
                        ARI.FinSpcs.IDX1 = 1
                        ARI.FinSpcs.IDX2 = 1
                    End If

                End If
            End If


        End If

    End Sub


    Public Sub SaveCalcValsOfFinSpac()

        'Save calculated values of changing due to fin spacing 
        Dim IX As Short 'to avoid unwanted conversion to unsigned byte type
        IX = ARI.FinSpacIDX

        ' Each fin spacing gets its own slot, so this must run after every spacing is calculated
        ' and before SelectcMostEconom compares prices.
        With ARI.Solution(IX)
            .CapilDiamOut = ARI.Capil.DiamOut
            .CoilFTA = ARI.CoilFTA
            .CoilFTB = ARI.CoilFTB
            .CoilWeight = ARI.CoilWeight
            .DeltaTDrop = ARI.DeltaTDrop
            .DPAmmH2O = ARI.DPAmmH2O
            .DPWmH2O = ARI.DPWmH2O
            .FrameDepth = ARI.FrameDepth
            .HalfRow = ARI.HalfRow
            .IA = ARI.IA

            .InletConnection = ARI.InletConnection

            .NC = ARI.NC
            .NR = ARI.NR
            .NrReq = ARI.NrReq
            .OutConnection = ARI.OutConnection
            .PA = ARI.PA
            .Prezzo = ARI.Prezzo
            .QuotB = ARI.QuotB
            .QW = ARI.QW
            .RC = ARI.RC
            .RealTotNT = ARI.RealTotNT
            .ReqrdT2 = ARI.T2Reqrd
            .TS2 = ARI.TS2
            .TU = ARI.TU
            .UR2R = ARI.UR2R
            .VW = ARI.VW
            .ReqPowerKcalh = ARI.ReqPowerKcalh
            .YF = ARI.YF
        End With

    End Sub


    Public Sub Section1Calc()
        TubParmCalc()

        ' The air temperature change is power divided by air flow times specific heat. It is added
        ' to the inlet temperature when HeatOrCool is 1 and subtracted otherwise.
        ARI.AirT2 = ARI.ReqPowerKcalh / (1.225 * ARI.CpAriaUmid_kcal * ARI.StdMCH)
        If ARI.HeatOrCool = 1 Then
            ARI.AirT2 = ARI.AirT2 + ARI.T1_Entering_DryBulb
        Else
            ARI.AirT2 = ARI.T1_Entering_DryBulb - ARI.AirT2
        End If

        ' Refrigerant flow comes from FreonDJ. For liquids, either QW is derived from the TE–TU
        ' difference or, when QW was given, TU is derived instead. For example, 10000 power, heat
        ' capacity 1 and density 1000 give 10. With a cooling TU of 12 and TE of 7, QW is 10 / 5 =
        ' 2.
        If ARI.FreoNum > 0 Then
            ARI.QW = ARI.ReqPowerKcalh / (ARI.FreonDJ * ARI.LiqDensity)

        ElseIf Not ARI.IsQwFromInput Then
            ARI.QW = ARI.ReqPowerKcalh / (ARI.LiqHeatCapac * ARI.LiqDensity)
            If ARI.HeatOrCool = 2 Then
                ARI.QW = ARI.QW / (ARI.TU - ARI.TE)
            Else
                ARI.QW = ARI.QW / (ARI.TE - ARI.TU)
            End If

        Else
            ARI.TU = ARI.ReqPowerKcalh / (ARI.QW * ARI.LiqHeatCapac * ARI.LiqDensity)

            If ARI.HeatOrCool = 2 Then
                ARI.TU = ARI.TE + ARI.TU
            Else
                ARI.TU = ARI.TE - ARI.TU
            End If
        End If

        ARI.TubeSection = 2.82 * ARI.CoilTubeDiamIn * ARI.CoilTubeDiamIn
    End Sub

    Public Sub GivePasso()
        If ARI.IsGeomSpec Then
            ' The "0" format rounds the diameter to a whole number.
            ARI.PASSO = "P" & Format(ARI.GeomSpec.TubePitch, "") & "-" & Format(ARI.GeomSpec.CoilTubeOutDiam, "0")

        Else
            ' Fixed 7-character fields are indexed by geometry code. For example, Geometria 2
            ' starts at position 8.
            ARI.PASSO = Mid$("P60-16 P30-16 P30-12 P60-21 P38-3/8P45-1/2P50-1/2P60-16 P30-12 P40-16 P25-22 P25-25 P54-40", ARI.Geometria * 7 - 6, 7)
        End If
    End Sub


    Public Sub TubDiam()

        ' The ".001" special cases are tested before the generic geometry rules, so their
        ' diameters take precedence.
        If ARI.Dati.PA = ".001" And ARI.Geometria = ARI.GeoCod.P3838 And (ARI.TubMat = ARI.TubCod.Aisi304 Or ARI.TubMat = ARI.TubCod.Aisi316) Then
                ARI.CoilTubeOutDiam = 15.7!

        ElseIf ARI.Dati.PA = ".001" And (ARI.Geometria = ARI.GeoCod.P4016 Or ARI.Geometria = ARI.GeoCod.P6016 Or ARI.Geometria = ARI.GeoCod.P3016) Then
                ARI.CoilTubeOutDiam = 15.7!

        ElseIf ARI.Dati.PA = ".001" And ARI.Geometria = ARI.GeoCod.P6021 Then
                ARI.CoilTubeOutDiam = 21.3!

        ElseIf ARI.Dati.PA = ".001" And ARI.Geometria = ARI.GeoCod.P3012 Then
                ARI.CoilTubeOutDiam = 11.5!

        ElseIf ARI.Geometria = ARI.GeoCod.P3838 And ARI.TubMat < 3 Then
                ARI.CoilTubeOutDiam = 16.0!

        ElseIf ARI.Geometria = ARI.GeoCod.P6021 And ARI.TubMat = ARI.TubCod.FeZn Then
                ARI.CoilTubeOutDiam = 21.0!

        ElseIf ARI.Geometria = ARI.GeoCod.P2522 Or ARI.Geometria = ARI.GeoCod.P2525 Then
                ARI.CoilTubeOutDiam = 9.95!

        ElseIf ARI.Geometria = ARI.GeoCod.P5440 Then
                ARI.CoilTubeOutDiam = 22.0!

        Else
                ' This is the fallback: a fixed 5-character field converted by Val. For example,
                ' Geometria 3 reads positions 11 to 15.
                ARI.CoilTubeOutDiam = Val(Mid$("16.5016.5012.2021.7017.2021.3021.3016.5012.2 16.50", ARI.Geometria * 5 - 4, 5))
        End If

        ''''''''''''''''''''' Matrice   ''''''''''''''''
        Rem 1  16.50    3/4 X 0.016 rame
        Rem 2  16.50    3/4 X 0.016 rame bright
        Rem 3  12.20      1/2 X 0.016       /rame
        Rem 4  21.70      7/8 X0.019  /rame
        Rem 5  17.20      1/2 X 1/2 X 0.016  /alluminio
        Rem 6  21.30      7/8 X 0.016 /alluminio
        Rem 7  21.30      7/8 X 0,02  /alluminio non usare
        Rem 8  16.50      5/8 X 0.016 /alluminio
        Rem 9  12.20      1/2 X 0.016 /alluminio
        Rem 10 16.50      5/8 X 0.016 OXY hard KI
        Rem from 11 added on Jan-28-2003
        Rem 11  ?       AISI 304 (capillary dtm n inches)
        Rem End of 11
        Rem from 12 added on Aug-2003
        Rem 12  Geom.= 6021
        Rem 13  Geom. = 2522,2525
        Rem 14  Geom. = 5440
        Rem end added
    End Sub

    Public Sub ReadGeomSpec()
    End Sub
End Module
