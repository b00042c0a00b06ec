Imports VB = Microsoft.VisualBasic

Partial Module COILS_ARI41067Mdl_2012

    Function FtoC(ByRef TempFaren As Single) As Single

        ' For example, 212 F gives (212 - 32) / 1.8 = 100 C. The argument is passed ByRef but is
        ' not changed.
        FtoC = (TempFaren - 32) / 1.8

    End Function

    Sub AriGeomCalc()

        '   Air Side
        '   ~~~~~~~~
        'ricalcola AI
        ARI.AI = ARI.DI * ARI.RealTotNT * ARI.LT / 318344.0!

        '   geometric areas [m^2]
        '   ~~~~~~~~~~~~~~~~~~~~~
        '   outer bare surface
        ARI.AF = ARI.l * ARI.H / 1000000.0!
        '   just for Spiral whith Fin (old tipology)
        If ARI.SPIR <> 0 Then '
            '   ARI.SPIR = 1, spiral whith circular fin
            ARI.YR = ARI.YN * ARI.DN / ARI.DiamE
            ' For spiral fins, YF takes the value just derived from YR, so every later formula
            ' that reads YF sees it.
            ARI.YF = ARI.YR
        End If
        '   primary (outer) surface on average
        ARI.AP = ARI.PI / 1000000.0! * (ARI.RealTotNT * ARI.DiamE * (ARI.LT) - _
            ARI.RealTotNT * ARI.NF * ARI.YF * (ARI.DiamE - 2 * ARI.LC))
        ' Spiral coils replace the average primary surface above and use TotNT rather than
        ' RealTotNT.
        If ARI.SPIR <> 0 Then
            ARI.AP = ARI.PI / 1000000.0! * ARI.DiamE * ARI.TotNT * (ARI.LT - ARI.NF * ARI.YR)
        End If
        '   secondary (fin) surface area allowing for base area
        If ARI.NF = 0 Then
            ' With no fins the fin area is zero. The spiral formula below multiplies by NF, so it
            ' also gives zero.
            ARI.ASUP = 0
        Else
            ARI.ASUP = ARI.NF * (2 * ARI.LF * ARI.LD - ARI.PI / 2 * ARI.NH * (ARI.DiamE + 2 * ARI.YF) ^ 2 + ARI.PI * (ARI.DiamE + 2 * ARI.YF) * _
                          (ARI.NH - ARI.RealTotNT) * ARI.LC) / 1000000.0#
        End If
        If ARI.SPIR <> 0 Then
            ARI.ASUP = ARI.PI / 1000000.0! * ARI.NF * ARI.TotNT * (ARI.DN * (ARI.DN - ARI.DiamE) + (ARI.DF ^ 2 - ARI.DN ^ 2) / 2 + ARI.DF * ARI.YE)
        End If
        '   exposed tube area AB
        ARI.AB = ARI.PI * ARI.DiamE * ARI.TotNT * ARI.NF * ARI.YF / 1000000.0!
        '   total air side area
        ARI.AO = ARI.AP + ARI.ASUP
        '   air side area ratio
        ARI.b = ARI.AO / ARI.AI

        '   notional fin length allowing for fin efficiency
        '   ~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
        ARI.XE = CType(Math.Sqrt(ARI.LF * ARI.LD / (ARI.PI * ARI.RealTotNT)), Single)

        ' Any nonzero HalfRow applies the 10 % increase.
        If ARI.HalfRow <> 0 Then

            '   for case of alternating full rows and half rows
            '   = 1.1 for staggered ; = 1.0 for inline
            ARI.XE = CType(ARI.XE * 1.1, Single)

        End If
        If ARI.SPIR <> 0 Then '
            '   ARI.SPIR = 1, spiral whith circular fin
            ARI.XE = ARI.DF / 2
        End If

        '   notional fin length correction for largely spaced extruded helical or spine fins
        ARI.XB = (ARI.DiamE + 2 * ARI.YF) / 2
        If ARI.SPIR <> 0 Then
            ARI.XB = ARI.DiamE / 2
        End If
        ' Must follow the spiral overrides of both XE and XB.
        ARI.w = ARI.XE - ARI.XB

        '   notional fin length ...
        ARI.RR = ARI.XE / ARI.XB
        '   notional diameters ratio along tube length

        '   Tube (SIDE)
        '   ~~~~~~~~~~~~~
        '   tube thermal resistance [m^2 C / W]
        ARI.RT = CType(ARI.b * ARI.DI / (2000 * ARI.KT) * Math.Log(ARI.DiamE / ARI.DI), Single)

        Dim TolerCoeff As Single
        ' The coefficient depends only on whether KF is below 30.
        If ARI.KF < 30 Then
            TolerCoeff = 0.003
        Else
            TolerCoeff = 0.006
        End If
        ' For example, PowerTolerPerc = 5, AO/AF = 20 and coefficient 0.003 give 1 + 0.05 * (1 +
        ' 0.06) = 1.053.
        ARI.TOLER = 1 + (ARI.PowerTolerPerc / 100) * (1 + TolerCoeff * ARI.AO / ARI.AF)

    End Sub

    Sub GetTubFinCodes()

        ' Called before the code tables are filled, on every call.
        Call SetStandardAirConsts()

        ARI.GeoCod.P6016 = 1            '6-16
        ARI.GeoCod.P3016 = 2            '3-16
        ARI.GeoCod.P3012 = 3            '3-12
        ARI.GeoCod.P6021 = 4            '6-21
        ARI.GeoCod.P3838 = 5            'GEO=5 3/8-31/32"-78.5%
        ARI.GeoCod.P4512 = 6            '4-12
        ARI.GeoCod.P5012 = 7            '5-12
        ARI.GeoCod.p6016T = 8           'GEo=8 3/4-14-75.5%
        ARI.GeoCod.p3012T = 9           '3-12 (+++)
        ARI.GeoCod.P4016 = 10           '4-16
        ARI.GeoCod.P2522 = 11           '2.5-22 
        ARI.GeoCod.P2525 = 12
        ARI.GeoCod.P5440 = 13
        ARI.GeoCod.GeomSpec = 99 'geo originali MODIFICATI per GC

        ARI.FluidCod.Acqua = 1          'fluid code (1 = water,)
        ARI.FluidCod.Speciale = 2
        ARI.FluidCod.Vapore = 3
        ARI.FluidCod.Freon = 4          '4 = FRE
        ARI.FluidCod.Glycol = 5
        ARI.FluidCod.Olio = 6
        'STEAM TYPE: No changes

        ARI.FreoCod.Steam = 33
        ARI.FreoCod.Ammonia = 22
        'fluid data
        ARI.FreoCod.R12 = 19            'New Code As of 2008
        ARI.FreoCod.R124 = 26           'New Code As of 2008
        ARI.FreoCod.R134a = 16          'New Code As of 2008
        ARI.FreoCod.R22 = 14            'New Code As of 2008
        ARI.FreoCod.R227 = 34           'New Code As of 2008
        ARI.FreoCod.R23 = 13            'New Code As of 2008
        '!!!!!!!!!!!!!!!!!!!!!!PELNEDOR CODES
        ARI.FreoCod.R402A = 1           '(ARI CODE 47)
        ARI.FreoCod.R404A = 4           '(ARI CODE 19)
        ARI.FreoCod.R407C = 7           '(ARI CODE 26)
        ARI.FreoCod.R410A = 32          '(ARI CODE 45)
        ARI.FreoCod.R502 = 21           '(ARI CODE 13)
        ARI.FreoCod.R507 = 17           '(ARI CODE 28)

        'FREON TYPE:  Probably not use anymore !
        'Before to 2008

        ARI.FreoCodOld.R12 = 1
        ARI.FreoCodOld.R22 = 2
        ARI.FreoCodOld.R502 = 3
        ARI.FreoCodOld.R134a = 4
        ARI.FreoCodOld.NH3 = 5
        ARI.FreoCodOld.R407C = 6
        ARI.FreoCodOld.R404A = 7
        ARI.FreoCodOld.R124 = 8
        ARI.FreoCodOld.R507 = 9
        ARI.FreoCodOld.R410A = 10
        ARI.FreoCodOld.R718 = 11        'http://www.lenntech.com/periodic/water/water.htm
        ARI.FreoCodOld.R402A = 12
        'New Code As of 2008
        ARI.FreoCodOld.R227 = 13
        ARI.FreoCodOld.R23 = 14

        ARI.FeedCod.Nullo = 0               '(NULLO)
        ARI.FeedCod.Pompa = 2               '(FEED PUMP)
        ARI.FeedCod.ValvolaEspansione = 1   '(FEED THERMOSTAT)

        ' The conductivity tables below are indexed by these code values, so the codes must be set
        ' before the tables are filled.
        ARI.FinCod.Alumin = 1
        ARI.FinCod.Cu = 2
        ARI.FinCod.CuSn = 3
        ARI.FinCod.Aluver = 4
        ARI.FinCod.AlMg = 5
        ARI.FinCod.Fe = 6
        ARI.FinCod.FeZn = 7
        ARI.FinCod.Aisi304 = 8
        ARI.FinCod.Aisi316 = 9

        ARI.TubCod.Cu = 1
        ARI.TubCod.CuSn = 2
        ARI.TubCod.CuNi10 = 3
        ARI.TubCod.CuNi30 = 4
        ARI.TubCod.Fe = 5
        ARI.TubCod.FeZn = 6
        ARI.TubCod.Aisi304 = 7
        ARI.TubCod.Aisi316 = 8
        ' ConducTub is indexed up to this code, 9.
        ARI.TubCod.Alum = 9

        ' conducibilita'
        'http://www.chimica-online.it/download/tabella-conducibilita-elettrica-dei-metalli.htm
        ARI.FinCod.ConducFin(ARI.FinCod.Alumin) = 222         'Alu
        ARI.FinCod.ConducFin(ARI.FinCod.Cu) = 338             'Cu
        ARI.FinCod.ConducFin(ARI.FinCod.CuSn) = 338           'Cu
        ARI.FinCod.ConducFin(ARI.FinCod.Aluver) = 222         'Alu
        ARI.FinCod.ConducFin(ARI.FinCod.AlMg) = 222           'Alu
        ARI.FinCod.ConducFin(ARI.FinCod.Fe) = 51.8            'Ferro puro
        ARI.FinCod.ConducFin(ARI.FinCod.FeZn) = 60            'Ferro puro zincato
        'http://www.chimica-online.it/download/tabella-conducibilita-elettrica-degli-acciai.htm
        ARI.FinCod.ConducFin(ARI.FinCod.Aisi304) = 16.2       'Acciaio
        ARI.FinCod.ConducFin(ARI.FinCod.Aisi316) = 16.2       'Acciaio
        ' conducibilita' 
        ARI.TubCod.ConducTub(ARI.TubCod.Cu) = 338             'Cu
        ARI.TubCod.ConducTub(ARI.TubCod.CuSn) = 338           'Cu
        ARI.TubCod.ConducTub(ARI.TubCod.CuNi10) = 44.9        'Rame bianco 90-10
        ARI.TubCod.ConducTub(ARI.TubCod.CuNi30) = 29.4        'Rame bianco 70-30
        ARI.TubCod.ConducTub(ARI.TubCod.Fe) = 51.8            'Ferro puro
        ARI.TubCod.ConducTub(ARI.TubCod.FeZn) = 51.8
        ARI.TubCod.ConducTub(ARI.TubCod.Aisi304) = 16.2       'Acciaio
        ARI.TubCod.ConducTub(ARI.TubCod.Aisi316) = 16.2
        ARI.TubCod.ConducTub(ARI.TubCod.alum) = 222           'Alu

        '^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^

        ARI.COpt.CollSizeByVel = Chr(1) '2^0   'Bit 1, 0=Input Connections Size in mm    , 1=Sized by Velocity (ONLY Test)
        ' The Chr values are single bits of one option character, and each option should use its
        ' own bit.
        ARI.COpt.CollMatCu = Chr(2) '2^1       'Bit 2, 0=Input Connections Mat. in Fe     , 1=Cu
        ARI.COpt.WithFlanges = Chr(4) '2^2     'Bit 3, 0=Input Connections type Pipe Start, 1=Flanges
        ARI.COpt.WithCFlanges = Chr(8)
        ARI.COpt.Frame304 = Chr(16)            'Bit 4, 0=Frame11 screen MISTO             , 1=OPTION304 (large)
        ARI.COpt.Frame316 = Chr(32)            'Bit 5, 0=Frame11 screen Frame in Aluminium
        ARI.COpt.FrameAlu = Chr(64)
        ARI.COpt.FrameCopper = Chr(128) 'Bit 6, 0=Frame11 screen MISTO             , 1=OPTION304 (large)

        ' This group reuses the same bit values as the group above, so it must be tested against a
        ' different option field.
        ARI.COpt.QualityStep1 = Chr(1) '   Bit 1, Output Units
        ARI.COpt.QualityStep2 = Chr(2) '   Bit 2, Output Units
        ARI.COpt.ARIWithFactors = Chr(4) '   Bit 3
        ARI.COpt.ARIWithoutFactors = Chr(8) '   Bit 4
        ARI.COpt.HHModel1 = Chr(16)      '2^4
        ARI.COpt.HHModel2 = Chr(32)      '= 2^5     '   Bit 5
        ARI.COpt.HHModel3 = Chr(64)      '= 2^6     '   Bit 6
        ' 112 is 16 + 32 + 64, so HHModel4 sets the three HHModel bits together.
        ARI.COpt.HHModel4 = Chr(112)     '= 2^4 + 2^5 + 2 ^6   '   Bit 4, 5 e 6
        ARI.COpt.Victaulic = Chr(128)

        ' These two are plain numbers, not Chr values like the bits above.
        ARI.COpt.HHbacinella316 = 2
        ARI.COpt.HHEliminatorFrameFor = 4
        '^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^
    End Sub


    Sub CalcBondResistance()

        ARI.BondResistance = 0
        ' Spacings below 0.1 leave the bond resistance at zero and set no error.
        If (ARI.FinSpac < 0.1) Then
            Exit Sub
        End If

        '   AC stands for AluCu
        If ARI.FinMat = ARI.FinCod.Aluver Then 'ALUCU

            If ARI.TubMat = ARI.TubCod.Aisi304 Or ARI.TubMat = ARI.TubCod.Aisi316 Then 'ALUCU-INOX
                ARI.BondResistance = 0.00033
            ElseIf ARI.TubMat = ARI.TubCod.CuNi10 Or ARI.TubMat = ARI.TubCod.CuNi30 Then 'ALUCU-CUNI
                ARI.BondResistance = 0.00026
            ElseIf ARI.TubMat = ARI.TubCod.Cu Or ARI.TubMat = ARI.TubCod.CuSn Or ARI.TubMat = ARI.TubCod.alum Then 'ALUCU-CU
                ARI.BondResistance = 0.00019
            ElseIf ARI.TubMat = ARI.TubCod.Fe Then 'ALUCU-Fe
                ARI.BondResistance = 0.00025
            Else
                ' Combinations not listed here keep a zero resistance and flag WRONGMAT.
                ARI.ErMesg = "WRONGMAT"
            End If

        ElseIf ARI.FinMat = ARI.FinCod.Aisi304 Or ARI.FinMat = ARI.FinCod.Aisi316 Then

            If ARI.TubMat = ARI.TubCod.Aisi304 Or ARI.TubMat = ARI.TubCod.Aisi316 Then 'INOX-INOX
                ARI.BondResistance = 0.00074
            ElseIf ARI.TubMat = ARI.TubCod.CuNi10 Or ARI.TubMat = ARI.TubCod.CuNi30 Then 'INOX-CUNI
                ARI.BondResistance = 0.00045
            ElseIf ARI.TubMat = ARI.TubCod.Cu Or ARI.TubMat = ARI.TubCod.CuSn Or ARI.TubMat = ARI.TubCod.alum Then 'INOX-CU
                ARI.BondResistance = 0.00016
            Else
                ARI.ErMesg = "WRONGMAT"
            End If
        ElseIf ARI.FinMat = ARI.FinCod.alumin Or ARI.FinMat = ARI.FinCod.Cu Or ARI.FinMat = ARI.FinCod.CuSn Or ARI.FinMat = ARI.FinCod.AlMg Then

            If ARI.TubMat = ARI.TubCod.Aisi304 Or ARI.TubMat = ARI.TubCod.Aisi316 Then
                ARI.BondResistance = 0.00016
            ElseIf ARI.TubMat = ARI.TubCod.CuNi10 Or ARI.TubMat = ARI.TubCod.CuNi30 Then
                ARI.BondResistance = 8 / 100000.0#
            ElseIf ARI.TubMat = ARI.TubCod.Cu Or ARI.TubMat = ARI.TubCod.CuSn Or ARI.TubMat = ARI.TubCod.alum Then 'ALU-CU
                ' Only aluminium or AlMg fins on these three geometries with YF below 0.131 get a
                ' value. Copper fins and other cases stay at zero.
                If ((ARI.FinMat = ARI.FinCod.alumin Or ARI.FinMat = ARI.FinCod.AlMg) AndAlso (ARI.Geometria = ARI.GeoCod.P6016 Or _
                    ARI.Geometria = ARI.GeoCod.P3016 Or ARI.Geometria = ARI.GeoCod.P4016) _
                    AndAlso ARI.YF < 0.131) Then
                    ARI.BondResistance = 2.5 / 100000.0#
                End If

            ElseIf ARI.TubMat = ARI.TubCod.Fe Then

                ' Geometry P6021 keeps a zero resistance here without any error.
                If ARI.Geometria <> ARI.GeoCod.P6021 Then
                    ARI.BondResistance = 6 / 100000.0#  'tentativo

                End If

            Else : ARI.ErMesg = "WRONGMAT"
            End If

        ElseIf ARI.FinMat = ARI.FinCod.Fe Then

            If ARI.TubMat = ARI.TubCod.Fe Then
                If ARI.Geometria <> ARI.GeoCod.P6021 Then
                    ARI.BondResistance = 0.00012 'tentativo
                End If
            Else : ARI.ErMesg = "WRONGMAT"
            End If

        ElseIf ARI.FinMat = ARI.FinCod.FeZn Then
            ' FeZn fins are accepted only with geometry P6021, and even then the resistance stays
            ' zero.
            If ARI.Geometria <> ARI.GeoCod.P6021 Then : ARI.ErMesg = "WRONGMAT"
            End If
        Else : ARI.ErMesg = "WRONGMAT"
        End If

    End Sub

    Sub CalcoloBatterie()

        ' A runtime error anywhere in the spacing setup or the loop ends up here. Resume L0 clears
        ' the error state before exiting.
        On Error GoTo L1
        Call FinSpacingValues()

        Call CicloFinSpac()
L0:
        Exit Sub

L1:
        ARI.ErMesg = "CHECK INPUT DATA"
        LOCALSMsg()
        Resume L0

    End Sub


    Sub MoreOneFinSpCalc()
        FinalData()
        ChechVelocity()
        Call ChechCircuits()
        If ARI.CircNotPossib Then
            ' Appends the PA value to the circuit message before it is printed.
            ARI.ErMesg = ARI.ErMesg & "(" & Str(ARI.PA) & " Pa)"
            PrintErMsg()
            ' Resets to blanks so the next spacing starts with the no-error state tested in
            ' CicloFinSpac.
            ARI.ErMesg = "                              "
        End If

        ' Stores this spacing's results in its slot so SelectcMostEconom can compare all spacings
        ' after the loop.
        Call SaveCalcValsOfFinSpac()

    End Sub


    Sub CicloFinSpac()
        Dim iFinSpac As Short
        For iFinSpac = ARI.FinSpcs.IDX1 To ARI.FinSpcs.IDX2
            ' Zero-based slot for this fin spacing. For example, IDX1 = 3 and IDX2 = 6 give slots
            ' 0 to 3.
            ARI.FinSpacIDX = iFinSpac - ARI.FinSpcs.IDX1 'indice array

            '   complete or, if already done before, update the standard
            '   data set from the Main menu and Heat and Pressure drop data

            Call IntroductiveSection()
            ' ErMesg starting with a blank means no error. Any other first character stops the
            ' loop, and SelectcMostEconom is then never reached.
            If VB.Left(ARI.ErMesg, 1) <> " " Then
                Call LOCALSMsg()
                ' The "*" prefix keeps the message from starting with a blank, so callers that
                ' test the first character still see the error.
                ARI.ErMesg = "*" & ARI.ErMesg
                Exit Sub
            End If

            Call CoilOperationCalc()
            If VB.Left(ARI.ErMesg, 1) <> " " Then
                Call LOCALSMsg()
                ARI.ErMesg = "*" & ARI.ErMesg
                Exit Sub
            End If

            Call ConclusiveSection()
            If VB.Left(ARI.ErMesg, 1) <> " " Then
                Call LOCALSMsg()
                ARI.ErMesg = "*" & ARI.ErMesg
                Exit Sub
            End If

            Call MoreOneFinSpCalc()

        Next iFinSpac

SelMinorCosto:
        Call SelectcMostEconom()
    End Sub

End Module
