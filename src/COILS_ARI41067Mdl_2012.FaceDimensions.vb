' Sizes an air coil face, builds its geometry and heat-transfer figures, and prepares the circuit
' count, all through fields of the shared ARI record. FaceDimens turns the input width, height and
' air velocity into a width IA and a height QuotB that is a whole number of tube pitches, then
' sets FaceM2, NT and face velocity. CalcHf copies those dimensions into LT and H before calling
' ConvGeoData, which reads them, and then works out the external coefficient. ConvGeoData sets the
' tube counts and spacings and checks geometry and materials. BareTubeParm, HalfRow and
' PrelimCoolingCircNum depend on those values.
Partial Module COILS_ARI41067Mdl_2012
    Public Sub FaceDimens()
        Dim passoVert As Single, a1 As Single, QuotC As Single
        Dim larghezza As Single, altezza As Single, velAria As Single
        Dim A2 As Short
        Dim ad As Single, k As Short, codModello As Short
        ARI.HalfTubeHeight = One_Off(ARI.Geometria, "00000000.5.5.5.5.0.0.0.0.0", 2)
        passoVert = One_Off(ARI.Geometria, "60603060384550603040252554", 2)
        a1 = Val(Mid(Trim(ARI.PASSO), 2, 2))
        If ARI.IsGeomSpec Then
            GeomSpec()
            a1 = ARI.TubePitch
            passoVert = ARI.TubePitch
        End If
        larghezza = DecP(ARI.Dati.a) : If larghezza < 0 Then larghezza = -larghezza * 100 ' 1 cifra dopo la virgola se non c'è il punto
        altezza = DecP(ARI.Dati.b)
        QuotC = DecP(ARI.Dati.VA)
        ARI.NumOfVerticCoils = 1
        ' Masking with &H70 keeps only bits 4 to 6 of the option character, so the model
        ' characters compare equal only in those bits.
        codModello = Asc(ARI.Dati.ConstrOpt1) And &H70          'codice modello ha head & header
        If codModello = Asc(ARI.COpt.HHModel1) Then
            ARI.HHModel = 1
        ElseIf codModello = Asc(ARI.COpt.HHModel2) Then
            ARI.HHModel = 2
        ElseIf codModello = Asc(ARI.COpt.HHModel3) Then
            ARI.HHModel = 3
        ElseIf codModello = Asc(ARI.COpt.HHModel4) Then
            ARI.HHModel = 4
        Else
            ARI.HHModel = 0
        End If
        ' HHSubModel packs the options into the model number: +10 adds the eliminator frame
        ' (models 3 and 4), +100 adds the 316 pan (models 2 to 4). For example, model 3 with both
        ' options gives 113. The flags use -1 for true.
        If ARI.HHModel > 0 Then
            ARI.HHSubModel = ARI.HHModel
            ARI.HHbacinella316 = 0
            ARI.HHEliminatorFrameFor = 0
            If ARI.HHModel >= 3 Then
                If (ARI.Dati.OPTIONS And ARI.COpt.HHEliminatorFrameFor) Then
                    ARI.HHSubModel = ARI.HHSubModel + 10
                    ARI.HHEliminatorFrameFor = -1
                End If
            End If
            If ARI.HHModel >= 2 Then
                If (ARI.Dati.OPTIONS And ARI.COpt.HHbacinella316) Then
                    ARI.HHSubModel = ARI.HHSubModel + 100
                    ARI.HHbacinella316 = -1
                End If
            End If

        End If
        ' With a model set, no sizing runs and IA keeps its earlier value; it is still rounded
        ' below.
        If ARI.HHModel <= 0 Then
            If (larghezza <> 0) And (altezza <> 0) Then
                ARI.IA = larghezza
                ARI.QuotB = altezza
                If ARI.Overall Then
                    ARI.OverallA = ARI.IA
                    ARI.OverallB = CInt(ARI.QuotB)
                    ' Overall sizes are outside dimensions, so the usable height is the given
                    ' height less 80, or less 40 under the client check.
                    ad = 80
                    If (Not ARI.ISDLL) = 0 Then
                        Dim cliennBlank As String
                        cliennBlank = "PRIDEVIK"
                        If CLIEN(cliennBlank) Then
                            If ARI.QuotB <= 1200 Then ad = 40
                        End If
                    End If
                    ARI.QuotB = ARI.QuotB - ad
                End If
                ' A2 is a Short, so the pitch count is rounded to the nearest whole number and
                ' QuotB snaps to it. For example, QuotB 1010 with pitch 60 and zero half-tube
                ' height gives 16.83, which rounds to 17, so QuotB becomes 1020.
                A2 = (ARI.QuotB / passoVert) - ARI.HalfTubeHeight
                ARI.QuotB = (A2 + ARI.HalfTubeHeight) * passoVert
                ' The width was given, so the jump skips the width rounding.
                GoTo FineDimens
            ElseIf ARI.Overall Then
                ARI.ErMesg = "Overall dimension must be given in input"
                Exit Sub
            ElseIf (larghezza <> 0) And (QuotC <> 0) Then
                ARI.IA = larghezza
                velAria = QuotC
                ARI.QuotB = ARI.ActualAirMCH / 3600 / velAria / ARI.IA * 1000000
                A2 = (ARI.QuotB / passoVert) - ARI.HalfTubeHeight
                ARI.QuotB = (A2 + ARI.HalfTubeHeight) * passoVert
                GoTo FineDimens
            ElseIf (altezza <> 0) And (QuotC <> 0) Then
                ARI.QuotB = altezza
                velAria = QuotC
                A2 = (ARI.QuotB / passoVert) - ARI.HalfTubeHeight
                ARI.QuotB = (A2 + ARI.HalfTubeHeight) * passoVert
                ARI.IA = ARI.ActualAirMCH / 3600 / velAria / ARI.QuotB * 1000000
            ElseIf (QuotC <> 0) And (larghezza = 0) And (altezza = 0) Then
                velAria = QuotC
                ARI.FaceM2 = ARI.ActualAirMCH / 3600 / velAria
                ' The height is taken as the square root of area/1.6, so the width comes out about
                ' 1.6 times the height. FaceM2 1.6 gives a 1 m height, that is, 1000/passoVert
                ' pitches.
                A2 = Math.Sqrt(ARI.FaceM2 / 1.6) / passoVert * 1000 - ARI.HalfTubeHeight
                ARI.QuotB = (A2 + ARI.HalfTubeHeight) * passoVert
                ARI.IA = ARI.FaceM2 / ARI.QuotB * 1000000
            End If
        End If
        ' Assigning to Short rounds half to even. 487 gives 48.7, then 49, so the width is 490.
        ' 1250 gives 12.5, then 12, so the width is 1200.
        If ARI.IA < 500 Then
            k = ARI.IA / 10
            ARI.IA = k * 10
        ElseIf ARI.IA > 1000 Then
            k = ARI.IA / 100
            ARI.IA = k * 100
        Else
            ' Rounding the quotient up lifts widths between 500 and 1000 to the next
            ' multiple of 50: 620 and 601 both give 650, and 600 stays 600.
            k = -Int(-ARI.IA / 50)
            ARI.IA = k * 50
        End If
FineDimens:
        ARI.FaceM2 = ARI.IA * ARI.QuotB / 1000000.0
        ' The tube count per row comes from the height over the pitch a1 less the half-tube
        ' offset, truncated.
        ARI.NT = Int(ARI.QuotB / a1 - ARI.HalfTubeHeight)
        ' In Overall mode the face velocity is zeroed rather than derived.
        If ARI.Overall Then ARI.VaEffect = 0 Else ARI.VaEffect = ARI.ActualAirMCH / 3600 / ARI.FaceM2
    End Sub

    Public Sub CalcHf()
        Dim esitoGeo As Short
        ' ConvGeoData reads LT, H and DI, so these assignments must come first.
        ARI.LT = ARI.IA
        ARI.H = ARI.QuotB
        ARI.DI = ARI.CoilTubeDiamIn
        ARI.F4 = 4.1868
        ARI.PI = 3.1416  ' era 3.14159 che pero' viene troncato automaticamente a 3.1416
        ARI.SPIR = 0
        ' Return code 1 rejects the geometry and 2 rejects the material; PressedKey 10 comes with
        ' either error.
        esitoGeo = ConvGeoData()
        If esitoGeo = &H1 Then
            ARI.ErMesg = "NOT ALLOWED: COIL GEOMETRY"
            ARI.PressedKey = 10
            Exit Sub
        ElseIf esitoGeo = &H2 Then
            ARI.ErMesg = "NOT ALLOWED: COIL MATERIAL"
            ARI.PressedKey = 10
            Exit Sub
        End If
        ' A fin spacing below 0.1 marks a bare tube, whose air properties need the DI and DiamE
        ' that ConvGeoData has just set.
        If ARI.FinSpac < 0.1 Then BareTubeParm()
        AriGeomCalc()       ' gets FaceM2, LMTD, ConducTub, ecc.
        ARI.VA = ARI.VaStd * 1.225 / 1.2 ' correzione per WORKING DENSITY
        Call AriCoeffs() 'get FA, RaD, RF & RT, TT, etc.
        ' AriCoeffs must run first, because it provides RaD, which is inverted here.
        ARI.FA = 1 / ARI.RaD
        ARI.f = ARI.FA
        FinEffic()          ' gets Eff, Y, YN, YE, Yl 
        ARI.RMD = ARI.RF + ARI.RT
        ARI.HfExternal = ARI.b / (ARI.RaD + ARI.RMD) * 0.86
    End Sub

    Public Sub BareTubeParm()
        If ARI.IsGeomSpec Then
            ARI.BTUB.GEO = ARI.GeomSpec.InLinea1Alternati2
        ElseIf ARI.Geometria = ARI.GeoCod.P3016 Then
            ARI.BTUB.GEO = 1
        Else
            ARI.BTUB.GEO = 2
        End If
        ARI.BTUB.ranghi = CInt(ARI.NR)
        ARI.BTUB.TubeSpac = ARI.TubeSpac
        ARI.BTUB.RowSpac = ARI.RowSpac
        ARI.BTUB.DI = ARI.DI
        ARI.BTUB.DiamE = ARI.DiamE
        If ARI.IsSpecialGas Then
            ' The special gas density is scaled by the ratio of the absolute entering temperature
            ' to the mean absolute temperature. Entering at 30 and leaving at 10 gives 303/293.
            ARI.BTUB.GAM = ARI.SpecGasGam * (273 + ARI.T1_Entering_DryBulb) / (273 + (ARI.T1_Entering_DryBulb + ARI.T2_Leaving_dry_bulb) / 2)
            ARI.BTUB.CP = ARI.SpecGasCP
            ARI.BTUB.conducib = ARI.SpecGasConduc
            ARI.BTUB.MU = ARI.SpecGasVisc
        Else
            ' For plain air the property routine runs on "AIR" with percent 1, and its results are
            ' then scaled into the units used here.
            ARI.glycEr = "AIR"
            ARI.glycTE = ARI.T1_Entering_DryBulb
            ARI.glycTU = ARI.T2_Leaving_dry_bulb
            ARI.glycPERC = 1
            glycolARI()
            ARI.BTUB.GAM = ARI.glycPS
            ARI.BTUB.CP = ARI.glycCS
            ARI.BTUB.conducib = ARI.glycCON
            ARI.BTUB.MU = ARI.glycVIS
            ARI.BTUB.GAM = ARI.BTUB.GAM * 1000  ' conversione al giusto Kpa
            ARI.BTUB.conducib = ARI.BTUB.conducib * 0.86
            ARI.BTUB.CP = ARI.BTUB.CP / 4.186
        End If
    End Sub


    Public Function ConvGeoData() As Integer
        Dim ERROR_ As Integer
        ERROR_ = 0
        ARI.FinSpac = DecP(ARI.Dati.PA)
        'ATTENZIONE
        ' ARI.FinSpac = -1 UNIQUAMENTE COME CODICE PER CALCOLO TUBO NUDO
        'quando il dato in input =0 o non è parametro desumibile
        If ARI.FinSpac <= 0 Then ARI.FinSpac = ARI.PA
        ' A row spacing of 30 stays the default for any geometry branch that sets only the tube
        ' spacing.
        ARI.RowSpac = 30
        If ARI.IsGeomSpec Then
            ARI.DI = ARI.GeomSpec.CoilTubeOutDiam - ARI.TubThick * 2
            ARI.TubeSpac = ARI.GeomSpec.TubePitch
            ARI.RowSpac = ARI.GeomSpec.RowSpac
            GivePasso()
        ElseIf ARI.Geometria = ARI.GeoCod.P6016 Then
            ARI.TubeSpac = 60         'triagola strette
        ElseIf ARI.Geometria = ARI.GeoCod.P3016 Then
            ARI.TubeSpac = 30
        ElseIf ARI.Geometria = ARI.GeoCod.P4016 Then
            ARI.TubeSpac = 40
            ARI.RowSpac = 34.64
        ElseIf ARI.Geometria = ARI.GeoCod.P2522 Then
            ARI.TubeSpac = 25
            ARI.RowSpac = 21.65
        ElseIf ARI.Geometria = ARI.GeoCod.P2525 Then
            ARI.TubeSpac = 25
            ARI.RowSpac = 25
        ElseIf ARI.Geometria = ARI.GeoCod.P5440 Then
            ARI.TubeSpac = 54
            ARI.RowSpac = 40
        ElseIf ARI.Geometria = ARI.GeoCod.P3012 Then
            ARI.TubeSpac = 30
        ElseIf ARI.Geometria = ARI.GeoCod.P6021 Then
            ARI.TubeSpac = 60
            ARI.RowSpac = 52
        ElseIf ARI.Geometria = ARI.GeoCod.P3838 Then
            ' P3838 is accepted only as bare tube; finned input returns 1.
            If ARI.FinSpac < 0.1 Then
                ARI.TubeSpac = 38
                ARI.RowSpac = 33
            Else
                ERROR_ = 1
                Return ERROR_
            End If
        Else
            ERROR_ = 1
            Return ERROR_
        End If
        ARI.LD = (ARI.NR * ARI.RowSpac)
        ARI.LF = ARI.H
        ARI.l = ARI.LT
        ' The tubes per row are truncated. For example, H 1025 with spacing 60 gives 17.
        ARI.NtPerRow = Int(CSng(ARI.H) / CSng(ARI.TubeSpac))
        ARI.TotNT = ARI.NtPerRow * ARI.NR
        ARI.RealTotNT = ARI.TotNT - ARI.MissingTubes
        HalfRow()
        ARI.KT = ARI.TubCod.ConducTub(ARI.TubMat)
        ARI.FinMat = Val(ARI.Dati.MatAlet)
        ARI.KF = ARI.FinCod.ConducFin(ARI.FinMat)
        ARI.DiamE = ARI.TubThick * 2 + ARI.DI
        ' The material rules apply only to finned coils. Stainless fins need one of P6016, P4016
        ' or P6021 and stainless tubes. Otherwise P5440 allows any tube material, P3016 needs a
        ' copper-family tube, and any other geometry outside those three needs Cu or CuSn tubes.
        If Not ARI.FinSpac < 0.1 Then
            If ARI.FinMat = ARI.FinCod.Aisi304 Or ARI.FinMat = ARI.FinCod.Aisi316 Then
                If Not (ARI.Geometria = ARI.GeoCod.P6016 Or ARI.Geometria = ARI.GeoCod.P4016 Or ARI.Geometria = ARI.GeoCod.P6021) Then
                    ERROR_ = 2
                    Return ERROR_
                ElseIf Not (ARI.TubMat = ARI.TubCod.Aisi304 Or ARI.TubMat = ARI.TubCod.Aisi316) Then
                    ERROR_ = 2
                    Return ERROR_
                End If
            End If
            If Not ARI.Geometria = ARI.GeoCod.P5440 Then       'coils con passo BK54.40 lasciano in ogni caso fare alette ad Al o Cu
                If ARI.Geometria = ARI.GeoCod.P3016 Then
                    If Not (ARI.TubMat = ARI.TubCod.Cu Or ARI.TubMat = ARI.TubCod.CuSn Or ARI.TubMat = ARI.TubCod.CuNi10 Or ARI.TubMat = ARI.TubCod.CuNi30) Then
                        ERROR_ = 2
                        Return ERROR_
                    End If
                Else
                    If Not (ARI.Geometria = ARI.GeoCod.P6016 Or ARI.Geometria = ARI.GeoCod.P4016 Or ARI.Geometria = ARI.GeoCod.P6021) Then
                        If Not (ARI.TubMat = ARI.TubCod.Cu Or ARI.TubMat = ARI.TubCod.CuSn) Then
                            ERROR_ = 2
                            Return ERROR_
                        End If
                    End If
                End If
            End If
        End If
        If ARI.FinSpac < 0.1 Then
            ARI.NF = 0
            ARI.FinSpac = 0
            ARI.YF = 0
        Else
            ' CShort rounds the number of fins to the nearest whole number.
            ARI.NF = CShort(ARI.LT / ARI.FinSpac)
        End If
        ARI.YN = ARI.YF
        ARI.YE = ARI.YF
        ARI.LF = ARI.TubeSpac * ARI.NtPerRow
        ARI.NH = ARI.TotNT
        ARI.LS = ARI.LT + 100
        ARI.LC = ARI.FinSpac - ARI.YF
        ARI.FattDpw = 1
        ARI.FattSicu = 1
        ARI.SPIR = 0    'non puo' esistere con questa ARI in ogni caso
        Return ERROR_
    End Function

    Public Sub HalfRow()
        If ARI.HalfRow Then
            Dim numTempo As Short
            numTempo = ARI.RealTotNT
            ' This keeps about half the tubes and makes the count even. For 17: 8.5 + 1 = 9.5,
            ' which rounds to 10. For 18: 9, which is odd, so it becomes 10.
            numTempo = (numTempo / 2) + (numTempo Mod 2)
            If numTempo Mod 2 <> 0 Then numTempo = numTempo + 1
            ARI.RealTotNT = numTempo
        End If
    End Sub

    Public Sub DecodeCalcMethod()
        Dim CNAZ As Short
        CNAZ = 0
        ' For ProgVersion below 3, bits 2 and 3 are cleared before the tests.
        If Val(ARI.Dati.ProgVersion) < 3 Then CNAZ = -1
        If CNAZ Then
            CNAZ = Asc(ARI.Dati.ConstrOpt1) And &HF3
            ARI.Dati.ConstrOpt1 = Chr(CNAZ)
        End If
        ' The with-factors bit is tested first, so it wins when both bits are set. Special
        ' geometry forces the calculation on with factors.
        If Asc(ARI.Dati.ConstrOpt1) And Asc(ARI.COpt.ARIWithFactors) Then
            ARI.ExecAriCalc = -1
            ARI.WithFactors = -1
        ElseIf Asc(ARI.Dati.ConstrOpt1) And Asc(ARI.COpt.ARIWithoutFactors) Then
            ARI.ExecAriCalc = -1
            ARI.WithFactors = 0
        Else
            ARI.ExecAriCalc = 0
            ARI.WithFactors = 0
            If ARI.IsGeomSpec Then
                ARI.ExecAriCalc = -1
                ARI.WithFactors = -1
            End If
        End If
    End Sub

    ''' <summary>
    ''' Adds up the character codes, so order makes no difference: "AB" and "BA" both give 131, and
    ''' an empty string gives 0.
    ''' </summary>
    Public Function crcCalc(ByRef a As String) As Integer
        Dim b As Integer, k As Short, Limit_ As Short
        b = 0
        Limit_ = Len(a)
        For k = 1 To Limit_
            b = b + Asc(Mid(a, k, 1))
        Next k
        crcCalc = b
    End Function

    Public Sub PrelimCoolingCircNum()
        ARI.MaxTubInSer = ARI.RealTotNT
        If ARI.PrefixedCirc > 0 Then      'FORZA IL NUMERO CIRCUITI SE E' GIA' STATO IMPOSTO
            ' A value below 1 is a fraction of all tubes, rounded half up. NT 20, NR 4 and 0.25
            ' give 20 circuits.
            If ARI.PrefixedCirc < 1 Then
                ARI.NC = Int(ARI.NT * ARI.NR * ARI.PrefixedCirc + 0.5)
                ARI.BestCircuit = ARI.NC
            Else
                ARI.NC = ARI.PrefixedCirc
                ARI.BestCircuit = ARI.NC
            End If
        Else
            MinCircuitNum()
            ARI.BestCircuit = 1
            ARI.PrecPower = -1
            ARI.DtPrec = 0
            ' The +0.99 nearly rounds up: 80 tubes over 3 circuits gives 26.67 + 0.99 = 27.66, so
            ' 27.
            If ARI.MinCircNum > 1 Then ARI.MaxTubInSer = Int(ARI.RealTotNT / ARI.MinCircNum + 0.99)
            ARI.PrecCircNum = 0
        End If
    End Sub


End Module
