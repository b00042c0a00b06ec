' Fills ARI's lists of available fin and tube wall thicknesses, picks one standard thickness, and
' copies secondary-fluid properties into ARI, all through the shared COILS_AriDataTyp_2012.ARI
' state rather than parameters or return values (except CalcSpessAleStd). GiveAllFinThick and
' GiveAllTubThick reset a NumOf counter and then fill Thickn slots 1 to NumOf according to
' Geometria, PASSO and material codes. GiveAllFinThick also calls MaxFinPitch for each candidate
' thickness. CalcSpessAleStd returns a single thickness from a chain of overriding rules on PASSO
' and materials. glycolARI hands AirSide or TubeSide to COILS_FluidProps.FluidProps and copies the
' results back into the glyc fields, so Geometria, PASSO, material codes and the glyc temperatures
' must be set in ARI before calling.
Imports VB = Microsoft.VisualBasic
Imports System.Math

Partial Module COILS_ARI41067Mdl_2012

    '     THICKNESS AVAILABLES AND STANDARD

    '     **********************************************************************
    Public Sub GiveAllFinThick()
        '      Called by: COILS_GiveStd41067, ProgrESS
        '     **********************************************************************
        COILS_AriDataTyp_2012.ARI.AvailFin.NumOf = 0
        '     LAMINE STANDARD
        If COILS_AriDataTyp_2012.ARI.Geometria = COILS_AriDataTyp_2012.ARI.GeoCod.P2522 Or COILS_AriDataTyp_2012.ARI.Geometria = COILS_AriDataTyp_2012.ARI.GeoCod.P2525 Then
            ' The three special cases each store one fixed entry in slot 1 and skip the pitch
            ' check; only the final Else branch tests candidate thicknesses against FinCod.Pitch.
            COILS_AriDataTyp_2012.ARI.AvailFin.NumOf = 1
            COILS_AriDataTyp_2012.ARI.AvailFin.Thickn(1) = 0.1
        ElseIf COILS_AriDataTyp_2012.ARI.Geometria = COILS_AriDataTyp_2012.ARI.GeoCod.P5440 Then
            COILS_AriDataTyp_2012.ARI.AvailFin.NumOf = 1
            COILS_AriDataTyp_2012.ARI.AvailFin.Thickn(1) = 0.12
        ElseIf VB.Trim(COILS_AriDataTyp_2012.ARI.PASSO) = "P38-3/8" Or VB.Trim(COILS_AriDataTyp_2012.ARI.PASSO) = "P45-1/2" Or VB.Trim(COILS_AriDataTyp_2012.ARI.PASSO) = "P50-1/2" Then 'HIGH EMISSIVITY COATED
            COILS_AriDataTyp_2012.ARI.AvailFin.NumOf = 1
            If COILS_AriDataTyp_2012.ARI.FinCod.MATER = COILS_AriDataTyp_2012.ARI.FinCod.FeZn Then
                COILS_AriDataTyp_2012.ARI.AvailFin.Thickn(COILS_AriDataTyp_2012.ARI.AvailFin.NumOf) = 0.48
            Else
                COILS_AriDataTyp_2012.ARI.AvailFin.Thickn(COILS_AriDataTyp_2012.ARI.AvailFin.NumOf) = 0.4
            End If
        Else
            '     ONLY STANDARD FINS - CHECK IF IT IS POSSIBLE TO USE BASIC/ALTERNATIVE COLLAR
            For I As Short = 1 To 7
                For J As Short = 1 To 2 'BASIC/ALTERNATIVE COLLAR
                    ' FinCod.Thickn is overwritten on every pass and is left at the last candidate
                    ' tried (0.4, or 0.34 for FeZn) when the loops finish.
                    If I = 1 Then COILS_AriDataTyp_2012.ARI.FinCod.Thickn = 0.1
                    If I = 2 Then COILS_AriDataTyp_2012.ARI.FinCod.Thickn = 0.11
                    If I = 3 Then COILS_AriDataTyp_2012.ARI.FinCod.Thickn = 0.13
                    If I = 4 Then COILS_AriDataTyp_2012.ARI.FinCod.Thickn = 0.15
                    If I = 5 Then COILS_AriDataTyp_2012.ARI.FinCod.Thickn = 0.2
                    If I = 6 Then COILS_AriDataTyp_2012.ARI.FinCod.Thickn = 0.25
                    If I = 7 Then
                        COILS_AriDataTyp_2012.ARI.FinCod.Thickn = 0.4
                        If COILS_AriDataTyp_2012.ARI.FinCod.MATER = COILS_AriDataTyp_2012.ARI.FinCod.FeZn Then
                            COILS_AriDataTyp_2012.ARI.FinCod.Thickn = 0.34
                        End If
                    End If
                    '     GET DATA ABOUT PITCH
                    MaxFinPitch()
                    '     BASIC COLLAR
                    If J = 1 Then
                        ' The comparison uses whatever MaxPitchSTD and MaxPitchALT hold right
                        ' after the MaxFinPitch call, which comes after FinCod.Thickn is set.
                        ' Example: with Pitch 2.5 and MaxPitchSTD 2.8, the thickness is stored
                        ' with CollarType 0. If MaxPitchSTD is 2.2 and MaxPitchALT is 2.6, the J =
                        ' 2 pass stores it instead.
                        If COILS_AriDataTyp_2012.ARI.FinCod.MaxPitchSTD >= COILS_AriDataTyp_2012.ARI.FinCod.Pitch Then
                            COILS_AriDataTyp_2012.ARI.AvailFin.NumOf = COILS_AriDataTyp_2012.ARI.AvailFin.NumOf + 1
                            COILS_AriDataTyp_2012.ARI.AvailFin.Thickn(COILS_AriDataTyp_2012.ARI.AvailFin.NumOf) = COILS_AriDataTyp_2012.ARI.FinCod.Thickn
                            COILS_AriDataTyp_2012.ARI.AvailFin.CollarType(COILS_AriDataTyp_2012.ARI.AvailFin.NumOf) = 0
                            Exit For
                        End If
                        '     ALTERNATIVE COLLAR
                    Else
                        ' Equal values pass, since the test is >=. CollarType 2 is used only for
                        ' PASSO P30-16; every other layout gets 1.
                        If COILS_AriDataTyp_2012.ARI.FinCod.MaxPitchALT >= COILS_AriDataTyp_2012.ARI.FinCod.Pitch Then
                            COILS_AriDataTyp_2012.ARI.AvailFin.NumOf = COILS_AriDataTyp_2012.ARI.AvailFin.NumOf + 1
                            COILS_AriDataTyp_2012.ARI.AvailFin.Thickn(COILS_AriDataTyp_2012.ARI.AvailFin.NumOf) = COILS_AriDataTyp_2012.ARI.FinCod.Thickn
                            If VB.Trim(COILS_AriDataTyp_2012.ARI.PASSO) = "P30-16" Then
                                COILS_AriDataTyp_2012.ARI.AvailFin.CollarType(COILS_AriDataTyp_2012.ARI.AvailFin.NumOf) = 2
                            Else
                                COILS_AriDataTyp_2012.ARI.AvailFin.CollarType(COILS_AriDataTyp_2012.ARI.AvailFin.NumOf) = 1
                            End If
                        End If
                    End If
                Next
            Next
        End If
    End Sub
    ''' <summary>
    ''' Builds the result as text in DLTRA and converts it once at the end, so each rule just
    ''' overwrites the string; the blocks run in order and the last matching one wins. Trace: PASSO
    ''' P30-16, fin alumin, tube Cu and PA 6 give .13 in the aluminium-fin block, then .25 because
    ''' PA exceeds 4.99. The later blocks do not match alumin, so 0.25 is returned.
    ''' </summary>
    Public Function CalcSpessAleStd() As Single
        Dim DLTRA As String
        '     **********************************************************************
        '     GIVE STANDARD MATERIAL THICKNESS
        '     **********************************************************************
        '     RETURNED:
        '     DLTRA     COPPER WALL THRICKNESS
        '     CALLED BY: GiveLamMat
        '               EvalPauli
        If COILS_AriDataTyp_2012.ARI.Geometria = 11 Then
            ' Geometria 11 bypasses every PASSO rule, and PA is never read.
            CalcSpessAleStd = 0.1
            Exit Function
        End If
        Dim PA As Single = CSng(Utils.DecP(COILS_AriDataTyp_2012.ARI.Dati.PA))
        ' DLTRA keeps this blank text when no rule below matches.
        DLTRA = "   " 'GIVE STANDARD THICKNESS -
        '     ALUMINIUM TUBE
        If VB.Trim(COILS_AriDataTyp_2012.ARI.PASSO) = "P60-16" Or VB.Trim(COILS_AriDataTyp_2012.ARI.PASSO) = "P40-16" Then
            ' For P60-16 and P40-16 with Aisi304 or Aisi316 fins, .15 survives, because the
            ' following blocks override only for alumin, Cu, CuSn, Aluver or AlMg fins.
            If COILS_AriDataTyp_2012.ARI.FinCod.MATER = COILS_AriDataTyp_2012.ARI.FinCod.Aisi304 Or COILS_AriDataTyp_2012.ARI.FinCod.MATER = COILS_AriDataTyp_2012.ARI.FinCod.Aisi316 Then
                DLTRA = ".15"
            End If
        End If
        If VB.Trim(COILS_AriDataTyp_2012.ARI.PASSO) = "P60-16" Or VB.Trim(COILS_AriDataTyp_2012.ARI.PASSO) = "P40-16" Or VB.Trim(COILS_AriDataTyp_2012.ARI.PASSO) = "P30-16" Then
            If COILS_AriDataTyp_2012.ARI.FinCod.MATER = COILS_AriDataTyp_2012.ARI.FinCod.alumin Then
                ' Fe, Aisi304 or Aisi316 tubes give .20 and any other tube material gives .13,
                ' before the PA test below can raise either to .25.
                If COILS_AriDataTyp_2012.ARI.TubMat = COILS_AriDataTyp_2012.ARI.TubCod.Fe Or COILS_AriDataTyp_2012.ARI.TubMat = COILS_AriDataTyp_2012.ARI.TubCod.Aisi304 Or COILS_AriDataTyp_2012.ARI.TubMat = COILS_AriDataTyp_2012.ARI.TubCod.Aisi316 Then
                    DLTRA = ".20"
                Else
                    DLTRA = ".13"
                End If
                '     COPPER TUBE
                If PA > 4.99 Or PA = -1 Then DLTRA = ".25"
            End If
        End If
        ' P30-12 joins this block, but here only Cu, CuSn, Aluver and AlMg fins are set; an alumin
        ' fin on P30-12 is handled by the next block.
        If VB.Trim(COILS_AriDataTyp_2012.ARI.PASSO) = "P60-16" Or VB.Trim(COILS_AriDataTyp_2012.ARI.PASSO) = "P40-16" Or VB.Trim(COILS_AriDataTyp_2012.ARI.PASSO) = "P30-16" Or VB.Trim(COILS_AriDataTyp_2012.ARI.PASSO) = "P30-12" Then
            If COILS_AriDataTyp_2012.ARI.FinCod.MATER = COILS_AriDataTyp_2012.ARI.FinCod.Cu Or COILS_AriDataTyp_2012.ARI.FinCod.MATER = COILS_AriDataTyp_2012.ARI.FinCod.CuSn Then DLTRA = ".11"
            If COILS_AriDataTyp_2012.ARI.FinCod.MATER = COILS_AriDataTyp_2012.ARI.FinCod.Aluver Or COILS_AriDataTyp_2012.ARI.FinCod.MATER = COILS_AriDataTyp_2012.ARI.FinCod.AlMg Then DLTRA = ".13"
        End If
        If VB.Trim(COILS_AriDataTyp_2012.ARI.PASSO) = "P30-12" Then
            If COILS_AriDataTyp_2012.ARI.FinCod.MATER = COILS_AriDataTyp_2012.ARI.FinCod.alumin Then DLTRA = ".1"
        End If
        ' For P60-21, FeZn gets .34 and alumin or Fe gets .25; other fin materials keep whatever
        ' earlier blocks left.
        If VB.Trim(COILS_AriDataTyp_2012.ARI.PASSO) = "P60-21" Then
            If COILS_AriDataTyp_2012.ARI.FinCod.MATER = COILS_AriDataTyp_2012.ARI.FinCod.FeZn Then DLTRA = ".34"
            If COILS_AriDataTyp_2012.ARI.FinCod.MATER = COILS_AriDataTyp_2012.ARI.FinCod.alumin Or COILS_AriDataTyp_2012.ARI.FinCod.MATER = COILS_AriDataTyp_2012.ARI.FinCod.Fe Then DLTRA = ".25"
        End If
        ' These three PASSO codes use the same .48/.40 split on FeZn as the coated-fin branch of
        ' GiveAllFinThick.
        If VB.Trim(COILS_AriDataTyp_2012.ARI.PASSO) = "P38-3/8" Or VB.Trim(COILS_AriDataTyp_2012.ARI.PASSO) = "P45-1/2" Or VB.Trim(COILS_AriDataTyp_2012.ARI.PASSO) = "P50-1/2" Then
            If COILS_AriDataTyp_2012.ARI.FinCod.MATER = COILS_AriDataTyp_2012.ARI.FinCod.FeZn Then
                DLTRA = ".48"
            Else
                DLTRA = ".40"
            End If
        End If

        ' Val reads the text with a period as decimal separator whatever the culture, so ".25"
        ' becomes 0.25; CSng then narrows it to Single.
        CalcSpessAleStd = CSng(Val(DLTRA))
    End Function

    ''' <summary>
    ''' Resets AvailTub.NumOf and refills Thickn slots 1 to NumOf from TubMat and Geometria; a
    ''' pairing not listed below leaves NumOf at 0. Slots above NumOf are not cleared, so readers
    ''' must stop at NumOf.
    ''' </summary>
    Public Sub GiveAllTubThick()
        '     AVAILABLE THICKNESSES AND STANDARD

        '     **********************************************************************
        COILS_AriDataTyp_2012.ARI.AvailTub.NumOf = 0
        ' Tube material is tested first, then geometry; Cu and CuSn share one table.
        If COILS_AriDataTyp_2012.ARI.TubMat = COILS_AriDataTyp_2012.ARI.TubCod.Cu Or COILS_AriDataTyp_2012.ARI.TubMat = COILS_AriDataTyp_2012.ARI.TubCod.CuSn Then
            If COILS_AriDataTyp_2012.ARI.Geometria = COILS_AriDataTyp_2012.ARI.GeoCod.P3012 Then
                COILS_AriDataTyp_2012.ARI.AvailTub.NumOf = 2
                COILS_AriDataTyp_2012.ARI.AvailTub.Thickn(1) = 0.35
                COILS_AriDataTyp_2012.ARI.AvailTub.Thickn(2) = 0.5
            ElseIf COILS_AriDataTyp_2012.ARI.Geometria = COILS_AriDataTyp_2012.ARI.GeoCod.P2522 Or COILS_AriDataTyp_2012.ARI.Geometria = COILS_AriDataTyp_2012.ARI.GeoCod.P2525 Then
                COILS_AriDataTyp_2012.ARI.AvailTub.NumOf = 1
                COILS_AriDataTyp_2012.ARI.AvailTub.Thickn(1) = 0.3
            ElseIf COILS_AriDataTyp_2012.ARI.Geometria = COILS_AriDataTyp_2012.ARI.GeoCod.P5440 Then
                COILS_AriDataTyp_2012.ARI.AvailTub.NumOf = 1
                COILS_AriDataTyp_2012.ARI.AvailTub.Thickn(1) = 0.75
            ElseIf COILS_AriDataTyp_2012.ARI.Geometria <= 2 Or COILS_AriDataTyp_2012.ARI.Geometria = COILS_AriDataTyp_2012.ARI.GeoCod.P4016 Then
                COILS_AriDataTyp_2012.ARI.AvailTub.NumOf = 5
                COILS_AriDataTyp_2012.ARI.AvailTub.Thickn(1) = 0.4
                COILS_AriDataTyp_2012.ARI.AvailTub.Thickn(2) = 0.5
                COILS_AriDataTyp_2012.ARI.AvailTub.Thickn(3) = 0.7
                COILS_AriDataTyp_2012.ARI.AvailTub.Thickn(4) = 1.0
                COILS_AriDataTyp_2012.ARI.AvailTub.Thickn(5) = 1.25
            End If
            'STEEL
        ElseIf COILS_AriDataTyp_2012.ARI.TubMat = COILS_AriDataTyp_2012.ARI.TubCod.Fe Then
            If COILS_AriDataTyp_2012.ARI.Geometria = COILS_AriDataTyp_2012.ARI.GeoCod.P6016 Or COILS_AriDataTyp_2012.ARI.Geometria = COILS_AriDataTyp_2012.ARI.GeoCod.P4016 Then
                COILS_AriDataTyp_2012.ARI.AvailTub.NumOf = 1
                COILS_AriDataTyp_2012.ARI.AvailTub.Thickn(1) = 1.5
            ElseIf COILS_AriDataTyp_2012.ARI.Geometria = COILS_AriDataTyp_2012.ARI.GeoCod.P6021 Then
                COILS_AriDataTyp_2012.ARI.AvailTub.NumOf = 2
                COILS_AriDataTyp_2012.ARI.AvailTub.Thickn(1) = 1.5
                COILS_AriDataTyp_2012.ARI.AvailTub.Thickn(2) = 2.0
            ElseIf COILS_AriDataTyp_2012.ARI.Geometria = COILS_AriDataTyp_2012.ARI.GeoCod.P5440 Then
                COILS_AriDataTyp_2012.ARI.AvailTub.NumOf = 1
                COILS_AriDataTyp_2012.ARI.AvailTub.Thickn(1) = 1.0
            End If
            'ZINK PLATED STEEL
        ElseIf COILS_AriDataTyp_2012.ARI.TubMat = COILS_AriDataTyp_2012.ARI.TubCod.FeZn Then
            ' FeZn tubes have entries only for P6021; any other geometry leaves the list empty.
            If COILS_AriDataTyp_2012.ARI.Geometria = COILS_AriDataTyp_2012.ARI.GeoCod.P6021 Then
                COILS_AriDataTyp_2012.ARI.AvailTub.NumOf = 2
                COILS_AriDataTyp_2012.ARI.AvailTub.Thickn(1) = 1.5
                COILS_AriDataTyp_2012.ARI.AvailTub.Thickn(2) = 2.0
            End If
            'STAINLESS 304
        ElseIf COILS_AriDataTyp_2012.ARI.TubMat = COILS_AriDataTyp_2012.ARI.TubCod.Aisi304 Then
            If COILS_AriDataTyp_2012.ARI.Geometria = COILS_AriDataTyp_2012.ARI.GeoCod.P6016 Or COILS_AriDataTyp_2012.ARI.Geometria = COILS_AriDataTyp_2012.ARI.GeoCod.P4016 Then
                COILS_AriDataTyp_2012.ARI.AvailTub.NumOf = 2
                ' Entries are not sorted here: for Aisi304 on P6016 or P4016, slot 1 holds 1.0 and
                ' slot 2 holds 0.6, so callers must not assume ascending order.
                COILS_AriDataTyp_2012.ARI.AvailTub.Thickn(1) = 1.0
                COILS_AriDataTyp_2012.ARI.AvailTub.Thickn(2) = 0.6
            ElseIf COILS_AriDataTyp_2012.ARI.Geometria = COILS_AriDataTyp_2012.ARI.GeoCod.P6021 Then
                COILS_AriDataTyp_2012.ARI.AvailTub.NumOf = 2
                COILS_AriDataTyp_2012.ARI.AvailTub.Thickn(1) = 1.0
                COILS_AriDataTyp_2012.ARI.AvailTub.Thickn(2) = 1.5
            End If
            'STAINLESS 316
        ElseIf COILS_AriDataTyp_2012.ARI.TubMat = COILS_AriDataTyp_2012.ARI.TubCod.Aisi316 Then
            If COILS_AriDataTyp_2012.ARI.Geometria = COILS_AriDataTyp_2012.ARI.GeoCod.P6016 Or COILS_AriDataTyp_2012.ARI.Geometria = COILS_AriDataTyp_2012.ARI.GeoCod.P4016 Then
                COILS_AriDataTyp_2012.ARI.AvailTub.NumOf = 1
                COILS_AriDataTyp_2012.ARI.AvailTub.Thickn(1) = 1.0
            ElseIf COILS_AriDataTyp_2012.ARI.Geometria = COILS_AriDataTyp_2012.ARI.GeoCod.P6021 Then
                COILS_AriDataTyp_2012.ARI.AvailTub.NumOf = 2
                COILS_AriDataTyp_2012.ARI.AvailTub.Thickn(1) = 1.0
                COILS_AriDataTyp_2012.ARI.AvailTub.Thickn(2) = 1.5
            End If
            'ALUMINIUM
        ElseIf COILS_AriDataTyp_2012.ARI.TubMat = COILS_AriDataTyp_2012.ARI.TubCod.alum Then
            If COILS_AriDataTyp_2012.ARI.Geometria = COILS_AriDataTyp_2012.ARI.GeoCod.P6016 Or COILS_AriDataTyp_2012.ARI.Geometria = COILS_AriDataTyp_2012.ARI.GeoCod.P6021 Or COILS_AriDataTyp_2012.ARI.Geometria = COILS_AriDataTyp_2012.ARI.GeoCod.P4016 Then
                COILS_AriDataTyp_2012.ARI.AvailTub.NumOf = 2
                COILS_AriDataTyp_2012.ARI.AvailTub.Thickn(1) = 1.0
                COILS_AriDataTyp_2012.ARI.AvailTub.Thickn(2) = 1.5
            End If
            'CUPRO-NICKEL WALL
        ElseIf COILS_AriDataTyp_2012.ARI.TubMat = COILS_AriDataTyp_2012.ARI.TubCod.CuNi10 Or COILS_AriDataTyp_2012.ARI.TubMat = COILS_AriDataTyp_2012.ARI.TubCod.CuNi30 Then
            If COILS_AriDataTyp_2012.ARI.Geometria = COILS_AriDataTyp_2012.ARI.GeoCod.P6016 Or COILS_AriDataTyp_2012.ARI.Geometria = COILS_AriDataTyp_2012.ARI.GeoCod.P4016 Then
                COILS_AriDataTyp_2012.ARI.AvailTub.NumOf = 1
                COILS_AriDataTyp_2012.ARI.AvailTub.Thickn(1) = 1.0
            End If
        End If
    End Sub
    Private Sub OpenFluids()
        'OBSOLETE
    End Sub

    Public Sub GiveFluidNam()

    End Sub


    ''' <summary>
    ''' Chooses a branch from the first three characters of glycEr, then overwrites glycEr with the
    ''' error text from FluidProps, so each call consumes the selector. When neither branch matches,
    ''' nothing in ARI changes and the glyc outputs keep earlier values.
    ''' </summary>
    Public Sub glycolARI()

        'if secondary fluid selected is air

        If VB.Left(COILS_AriDataTyp_2012.ARI.glycEr, 3) = "AIR" Then
            COILS_AriDataTyp_2012.ARI.AirSide.FluidoInt = 21
            ' Properties are evaluated at the mean of glycTE and glycTU; for example, 7 and 12
            ' give 9.5.
            COILS_AriDataTyp_2012.ARI.AirSide.TMED = (COILS_AriDataTyp_2012.ARI.glycTE + COILS_AriDataTyp_2012.ARI.glycTU) / 2
            ' The fields copied below are read from AirSide after this call returns.
            COILS_FluidProps.FluidProps(COILS_AriDataTyp_2012.ARI.AirSide, False)
            COILS_AriDataTyp_2012.ARI.glycEr = VB.RTrim(COILS_AriDataTyp_2012.ARI.AirSide.ErMesg)
            COILS_AriDataTyp_2012.ARI.glycVIS = COILS_AriDataTyp_2012.ARI.AirSide.VIS
            COILS_AriDataTyp_2012.ARI.glycPS = COILS_AriDataTyp_2012.ARI.AirSide.PesoSpecif
            ' Conductivity is divided by 0.86 and specific heat multiplied by 4.186 in both
            ' branches, so the glyc fields use the same scaling whichever fluid is chosen.
            COILS_AriDataTyp_2012.ARI.glycCON = COILS_AriDataTyp_2012.ARI.AirSide.LiqConductiv / 0.86
            COILS_AriDataTyp_2012.ARI.glycCS = COILS_AriDataTyp_2012.ARI.AirSide.CalSpecif * 4.186
            'if secondary fluid selected is water/glycol/ethylene etc
        ElseIf COILS_AriDataTyp_2012.ARI.FluidoInt = COILS_AriDataTyp_2012.ARI.FluidCod.Glycol Or COILS_AriDataTyp_2012.ARI.FluidoInt > 6 Then
            COILS_AriDataTyp_2012.ARI.TubeSide.TMED = (COILS_AriDataTyp_2012.ARI.glycTE + COILS_AriDataTyp_2012.ARI.glycTU) / 2
            ' TE and TU are both set to the mean, so FluidProps sees a single temperature.
            COILS_AriDataTyp_2012.ARI.TubeSide.TE = COILS_AriDataTyp_2012.ARI.TubeSide.TMED
            COILS_AriDataTyp_2012.ARI.TubeSide.TU = COILS_AriDataTyp_2012.ARI.TubeSide.TMED
            COILS_AriDataTyp_2012.ARI.TubeSide.Perc = COILS_AriDataTyp_2012.ARI.glycPERC
            If COILS_AriDataTyp_2012.ARI.FluidoInt = COILS_AriDataTyp_2012.ARI.FluidCod.Glycol Then
                COILS_AriDataTyp_2012.ARI.TubeSide.FluidoInt = 1
            Else
                ' Codes above 6 are shifted down by 5 (7 becomes 2, 9 becomes 4), while Glycol is
                ' mapped to 1.
                COILS_AriDataTyp_2012.ARI.TubeSide.FluidoInt = COILS_AriDataTyp_2012.ARI.FluidoInt - 5
            End If
            COILS_FluidProps.FluidProps(COILS_AriDataTyp_2012.ARI.TubeSide, False)
            COILS_AriDataTyp_2012.ARI.glycEr = VB.RTrim(COILS_AriDataTyp_2012.ARI.TubeSide.ErMesg)
            COILS_AriDataTyp_2012.ARI.glycVIS = COILS_AriDataTyp_2012.ARI.TubeSide.VIS
            COILS_AriDataTyp_2012.ARI.glycPS = COILS_AriDataTyp_2012.ARI.TubeSide.PesoSpecif
            COILS_AriDataTyp_2012.ARI.glycCON = COILS_AriDataTyp_2012.ARI.TubeSide.LiqConductiv / 0.86
            COILS_AriDataTyp_2012.ARI.glycCS = COILS_AriDataTyp_2012.ARI.TubeSide.CalSpecif * 4.186
            ' IsRF takes -1 or 0, the Visual Basic True and False values, set from the TABLETYPE
            ' that TubeSide holds after FluidProps.
            If COILS_AriDataTyp_2012.ARI.TubeSide.TABLETYPE = 4 Then
                COILS_AriDataTyp_2012.ARI.IsRF = -1
            Else
                COILS_AriDataTyp_2012.ARI.IsRF = 0
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns True only when ClientCode equals the fixed code exactly; no Trim is applied, and
    ''' although ClientCode is ByRef, it is not modified.
    ''' </summary>
    Public Function CLIEN(ByRef ClientCode As String) As Boolean
        If "GARLAVIA" = ClientCode Then
            CLIEN = True
        Else
            CLIEN = False
        End If
    End Function

End Module
