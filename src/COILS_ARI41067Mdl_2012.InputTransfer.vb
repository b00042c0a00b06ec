Module COILS_ARI41067Mdl_2012


    Public Sub IndataToDati(ByRef InData As CoilInputData)
        ' Any failing statement is skipped and the next one runs, so a field whose assignment
        ' fails keeps whatever value it held before this call.
        On Error Resume Next
        Dim condOpt As Short



        ARI.MissingTubes = InData.MissingTubes
        ARI.LungEquiv = InData.LungEquiv

        GetTubFinCodes()

        ' OPTIONS is cleared here so the bit settings further down start from zero on every call.
        ARI.Dati.OPTIONS = 0


        ARI.InputDiam = InData.ConnDiam
        ARI.Dati.Cliente = ""
        ARI.Dati.riferim = ""
        ARI.Dati.UNITS = "1"c

        If InData.CROSS = 0 Then
            ARI.Dati.CROSS = "0"
        Else
            ARI.Dati.CROSS = "1"
        End If



        ARI.HHLowTempExecution = False

        'low temperature execution for the "HH" clients:
        'the coil constraints relating to temp and coil material are checked
        If CLIEN("HH") Or CLIEN("PRIDEVIK") Then
            ' Low temperature execution applies only to a heating coil with entering air no warmer
            ' than the entering water, air at or below -30 C, and ISDLL nonzero.
            If (InData.FunctionType <> 1) Then GoTo L080 'heating coil
            If (InData.t1 > InData.TE) Then
                'exit if not for heating in these terms
                GoTo L080
            End If
            If (InData.t1 > -30) Then
                GoTo L080
            End If
            If ARI.ISDLL = 0 Then
                GoTo L080
            End If
            ARI.HHLowTempExecution = True
        End If

L080:

        ' This must run before the header materials block, which reads CollMat to set the copper
        ' header bit.
        If ARI.HHLowTempExecution Then
            ARI.Dati.CROSS = CStr(2)
            InData.CollMat = 2
        End If

        'high temperature hot water boiler - tube material and thickness
        'chosen from the water temperatures for the "HH" clients
        If CLIEN("HH") Or CLIEN("PRIDEVIK") Then
            If (InData.FunctionType <> 1) Then GoTo L081 'heating coil
            If (InData.t1 > InData.TE) Then
                GoTo L081
            End If
            If InData.TE <= 100 Then
                GoTo L081
            End If
            If ARI.ISDLL = 0 Then
                GoTo L081
            End If
            If InData.TUBETHICK <> 0 Then 'tube thick assigned in input file
                GoTo L081
            End If
            If InData.TubeMaterial <> 0 Then 'tube material assigned in input file
                GoTo L081
            End If
            ' Tube material and thickness are chosen only when the input left both at zero. TE >=
            ' 140 selects material 5 and leaves the thickness at 0. Otherwise material 1 gets 1
            ' when TU > 100 and 0.7 when it is not.
            InData.TubeMaterial = 1
            If InData.TE >= 140 Then
                InData.TubeMaterial = 5
            Else
                If InData.TU > 100 Then
                    InData.TUBETHICK = 1
                Else
                    InData.TUBETHICK = 0.7
                End If
            End If
        End If
L081:

        Dim ConstrOpt As Short 'construction parameters
        ConstrOpt = 0
        'header materials
        ARI.HeaderSizeIdx = InData.HeaderSizeIdx
        If InData.CollMat = 2 Then
            ConstrOpt = ConstrOpt Or Asc(ARI.COpt.CollMatCu) 'copper
        End If
        If InData.Flang = 2 Then
            ConstrOpt = ConstrOpt Or Asc(ARI.COpt.WithFlanges)
        End If
        If InData.CFlang = 2 Then
            ConstrOpt = ConstrOpt Or Asc(ARI.COpt.WithCFlanges) 'copper flanges
        End If
        'frame material
        If InData.FrameMat = 1 Then
            ConstrOpt = ConstrOpt Or Asc(ARI.COpt.Frame304) '304 Stainless
        End If
        If InData.FrameMat = 2 Then
            ConstrOpt = ConstrOpt Or Asc(ARI.COpt.Frame316) '316 Stainless
        End If
        If InData.FrameMat = 3 Then
            ConstrOpt = ConstrOpt Or Asc(ARI.COpt.FrameAlu) 'Aluminium
        End If
        If InData.FrameMat = 4 Then
            ConstrOpt = ConstrOpt Or Asc(ARI.COpt.FrameCopper) 'copper
        End If

        ' The construction options are OR-ed bit flags and are stored as one character.
        ARI.Dati.ConstrOpt = Chr(ConstrOpt)


        ' For "HH" this overrides any ARI410 input, so ConstrOpt1 always gets ARIWithoutFactors.
        If CLIEN("HH") Then
            InData.ARI410 = 2
        End If


        'other construction options ConstrOpt1
        ConstrOpt = 0

        If InData.ARI410 = 1 Then
            ConstrOpt = ConstrOpt Or Asc(ARI.COpt.ARIWithFactors)
        End If
        If InData.ARI410 = 2 Then
            ConstrOpt = ConstrOpt Or Asc(ARI.COpt.ARIWithoutFactors)
        End If
        If InData.Quality = 1 Then
            ConstrOpt = ConstrOpt Or Asc(ARI.COpt.QualityStep1)
        End If
        If InData.Quality = 2 Then
            ConstrOpt = ConstrOpt Or Asc(ARI.COpt.QualityStep2)
        End If


        'HH model code in InData.Val1, last digit is the model
        ' 1 series hydronic heating
        ' 2 parallel  water heating
        ' 3 parallel  water heating or cooling
        ' 4 parallel  steam heating

        ARI.HHModel = InData.Val1 Mod 10
        If Not CLIEN("HH") Then
            ARI.HHModel = 0
        Else
            If ARI.HHModel < 1 Then
                ARI.HHModel = 0
            ElseIf ARI.HHModel > 4 Then
                ARI.HHModel = 0
            Else
                If ARI.HHModel = 1 Then
                    ConstrOpt = ConstrOpt Or Asc(ARI.COpt.HHModel1)
                ElseIf ARI.HHModel = 2 Then
                    ConstrOpt = ConstrOpt Or Asc(ARI.COpt.HHModel2)
                ElseIf ARI.HHModel = 3 Then
                    ConstrOpt = ConstrOpt Or Asc(ARI.COpt.HHModel3)
                ElseIf ARI.HHModel = 4 Then
                    ConstrOpt = ConstrOpt Or Asc(ARI.COpt.HHModel4)

                End If

                'overall
                InData.Overall = 1
            End If
        End If
        If InData.Flang = 3 Then 'victaulic
            ConstrOpt = ConstrOpt Or Asc(ARI.COpt.Victaulic) 'victaulic
        End If
        ARI.Dati.ConstrOpt1 = Chr(ConstrOpt)


        If CLIEN("HH") Then
            If ARI.HHModel = 0 Then
            Else
                ARI.HHbacinella316 = InData.Val1 \ 100 'hundreds of the model code
                ARI.HHEliminatorFrameFor = (InData.Val1 Mod 100) \ 10 'tens of the model code


                If (ARI.HHbacinella316 = 0) Then
                    ' 255 Xor bit clears only that bit within the low byte of OPTIONS.
                    ARI.Dati.OPTIONS = ARI.Dati.OPTIONS And (255 Xor ARI.COpt.HHbacinella316)
                Else
                    If (ARI.HHModel < 2) Then
                        ' The Exit Sub leaves every field below unset by this call, so callers
                        ' must check ErMesg. A 316 pan needs model 2 or higher.
                        ARI.ErMesg = "Model code" & Str$(InData.Val1) & ": Aisi 316 pan not possible for air heating coil"
                        Exit Sub
                    End If
                    ARI.Dati.OPTIONS = ARI.Dati.OPTIONS Or ARI.COpt.HHbacinella316
                End If
                If (ARI.HHEliminatorFrameFor = 0) Then
                    ARI.Dati.OPTIONS = ARI.Dati.OPTIONS And (255 Xor ARI.COpt.HHEliminatorFrameFor)
                Else
                    ' An eliminator frame needs model 3 or higher.
                    If (ARI.HHModel < 3) Then
                        ARI.ErMesg = "Model code" & Str$(InData.Val1) & ": Frame for eliminator not possible for tis coil model"
                        Exit Sub
                    End If
                    ARI.Dati.OPTIONS = ARI.Dati.OPTIONS Or ARI.COpt.HHEliminatorFrameFor
                End If
            End If
        End If
        ARI.Dati.rifDisk = ""
        ARI.Dati.DATA2 = ""
        ARI.Dati.m3h = Format(InData.QAI, "0.00000") 'm3/h air flow
        ARI.Dati.KGM3 = Format(InData.AirDens, "0.00000")  'kg/m3 air density 
        ' Zero density sends an empty field instead of "0.00000".
        If InData.AirDens = 0 Then
            ARI.Dati.KGM3 = ""
        End If
        ARI.Dati.kgh = ""

        ARI.Dati.t1 = Format(InData.t1, "0.0000") 'entering air temp C dry bulb
        ARI.Dati.UR1 = Format(InData.UR, "0.000") 'entering UR humid.fract.
        ARI.Dati.TBU1 = Format(InData.WB, "0.000") 'entering wet bulb temp c
        ARI.Dati.J1 = "" 'entering air enthalpy
        ARI.Dati.t2 = Format(InData.t2i, "0.000")
        ARI.Dati.UR2 = Format(InData.U2I, "0.000")
        ARI.Dati.TBU2 = "" 'leaving temp. wet bulb C
        ARI.Dati.J2 = ""
        ARI.Dati.KCALH = Format(InData.PRI, "0.00000")
        If ARI.TwinCoil Then
            ' On a twin coil, a negative PRI is the required capacity. It goes into J1 as "=" plus
            ' the positive value, and KCALH is blanked.
            If InData.PRI < 0 Then 'negative value is input for water
                'required capacity goes into the J1 field
                ARI.Dati.J1 = "=" & Format(-InData.PRI, "0.000") 'required kcal/h
                ARI.Dati.KCALH = ""
            End If
        End If
        ARI.Dati.TE = Format(InData.TE, "0.00") 'entering temp. water C
        ARI.Dati.TU = Format(InData.TU, "0.00") 'leaving temp water
        ARI.Dati.NCI = Format(InData.NCI, "0") 'N circuiti
        ARI.Dati.litrih = Format(InData.QWI, "0.00000") 'l/h water flow
        ARI.Dati.DpwMax = Format(InData.DWI, "0.000") 'max kPa water side pres drop

        ARI.Dati.ProgVersion = "4" 'principal version number

        ARI.Dati.PesoSpec = Format(InData.gl, ".000000") 'specific weight

        'WARNING ARI.Dati.calSpec is not kj/kgk here but kcal/kgc
        ARI.Dati.calSpec = Format(InData.CPI, ".000000") 'specific heat kcal/kgc
        ARI.Dati.conducib = Format(InData.KI, ".000000") 'heat conductivity
        ARI.Dati.viscos = Format(InData.VLI, ".000000") 'viscosity kg/mh
        ARI.Dati.PressVapore = "" 'vapour pressure (sat)
        ARI.Dati.TMED = Format(InData.GLYCOLTEMP, "0.00") 'design temperature
        ARI.Dati.numRefrig = ""
        ARI.Dati.trtv = ""
        ARI.Dati.Perc = Format(InData.GLYCOLCONC, "0.000") 'glycol percentage kg/kg
        ARI.Dati.a = Format(InData.IA, "0") 'air coil row structure-outside row shift
        ARI.Dati.b = Format(InData.IBI, "0") 'air coil row structure-other rows shift
        ARI.Dati.VA = Format(InData.VAI, "0.000")  'face air velocity m/s
        ARI.Dati.FF = ""
        ARI.Dati.TECorSI = ""
        ARI.Dati.FluidoInt = Chr(0)
        ARI.Dati.NcGas = Format(InData.NcGas, "0") 'tube rows in direction of airflow

        ' A row count of zero or less is sent as one row.
        If InData.NcGas <= 0 Then
            ARI.Dati.NcGas = "1"
        End If
        ARI.Dati.PosizVap = Format(InData.PosizVap, "0") 'steam inlet side
        ARI.Dati.PRESSARIA = ""
        ARI.Dati.SpessTub = Format(InData.TUBETHICK, ".0000") 'tube thickness
        ARI.Dati.MatTubi = Format(InData.TubeMaterial, "0") 'tube material
        ARI.Dati.MatAlet = Format(InData.FinMaterial, "0") 'fin material
        ' Adding 48 turns a single digit 0-9 into its ASCII character.
        ARI.Dati.Geometria = Chr(InData.FixedCOILGEOM + 48)
        ARI.Dati.SpessAle = Format(InData.FINTHICK, ".000") 'Fin thickness
        If InData.FINTHICK = 0 Then
            ARI.Dati.SpessAle = ""
        End If

        ARI.Dati.PA = Format(InData.FixedFINSPACING, "0.000") 'fin spacing
        ' Special spacing codes: 0 sends "F", -2 sends "-1", and -1 sends ".001" for a coil
        ' without fins.
        If InData.FixedFINSPACING = 0 Then
            ARI.Dati.PA = "F" 'find the best fin spacing
        End If
        If InData.FixedFINSPACING = -2 Then
            ARI.Dati.PA = "-1"
        End If

        If InData.FixedFINSPACING = -1 Then
            ARI.Dati.PA = ".001" 'coil without fins
            If InData.ARI410 < 1 Then
                ' Only the message is set here. The routine carries on and does not exit.
                ARI.ErMesg = "For bare tube coils, set InData.ARI410 to 1 or 2"
            End If
        End If

        ARI.Dati.FC = Format(InData.FC, ".000")     '(meters of FRONT AIR COIL) '
        ' The test reads the new price factor. Above 99, the new factor is
        ' written with no decimals.
        If InData.PriceFactorP40 > 99 Then
            ARI.Dati.CoeffPrezzo = Format(InData.PriceFactorP40, "0")   'price factor for P-40
        Else
            ARI.Dati.CoeffPrezzo = Format(InData.PriceFactorP40, "0.000")   'price factor for P-40
        End If
        ARI.Dati.FA = "" 'frontal coil width
        ARI.Dati.RC = ""
        ARI.Dati.Ricircolo = "" 'recirculation % of deliverable/Total
        ARI.Dati.TliqTsurr = "" ' COIL SUPPLY OR LIQUID TEMPERATURE (°C)
        ARI.Dati.NR = Format(InData.NRI, ".000") 'number of tube rows
        If InData.Overall = 1 Then
            ARI.Dati.OverallFinned = "O" ' overall dimension
        Else
            ARI.Dati.OverallFinned = "F" 'finned dimension given (tube center,row center,length of coil)
        End If

        ' For "HH", any nonzero Val1 forces overall dimensions, even when the model digit was
        ' rejected.
        If CLIEN("HH") Then
            If InData.Val1 <> 0 Then
                ARI.Dati.OverallFinned = "O"
            End If
        End If

        ARI.Dati.TOLER = Format(InData.TOLER, "0") 'percentage tolerance on capacity


        'connect coil liquid media based on InData.FunctionType
        '1= heating
        '2= cooling
        '3= condensing
        '4= evaporator
        '5= water mixtures
        If InData.FunctionType = 1 Then
            ' Fluid digits: heating 1, water mixtures 2, condensing 3, evaporating 4, cooling 5.
            ' Any other FunctionType keeps Chr(0) from above.
            ARI.Dati.FluidoInt = Chr(1 + 48)


        ElseIf InData.FunctionType = 2 Then
            condOpt = 5
            ARI.Dati.FluidoInt = Chr(condOpt + 48) 'convert condOpt to ascii digit
        ElseIf InData.FunctionType = 5 Then
            ARI.Dati.FluidoInt = Chr(2 + 48)
        ElseIf InData.FunctionType = 3 Then
            'condensing 
            ARI.Dati.FluidoInt = Chr(3 + 48)
            ' For condensing, the water temperatures move to trtv and TliqTsurr, and TE and TU are
            ' blanked.
            ARI.Dati.trtv = Format(InData.TE, "0.000") 'entering tmed
            ARI.Dati.TliqTsurr = Format(InData.TU, "0.000") ' COIL SUPPLY OR LIQUID TEMPERATURE (°C)
            ARI.Dati.TE = ""
            ARI.Dati.TU = ""
        ElseIf InData.FunctionType = 4 Then
            'evaporating
            ARI.Dati.FluidoInt = Chr(4 + 48)
            ARI.Dati.trtv = Format(InData.TE, "0.000") 'entering tmed
            ARI.Dati.TliqTsurr = Format(InData.TU, "0.000") 'suction temperature in evaporator
            ' Old refrigerant numbers are mapped to the new codes. A number with no match passes
            ' through unchanged.
            condOpt = CShort(InData.FluidNum) 'get refrigerant number
            If condOpt = ARI.FreoCodOld.R12 Then
                condOpt = ARI.FreoCod.R12
            ElseIf condOpt = ARI.FreoCodOld.R22 Then
                condOpt = ARI.FreoCod.R22
            ElseIf condOpt = ARI.FreoCodOld.R502 Then
                condOpt = ARI.FreoCod.R502
            ElseIf condOpt = ARI.FreoCodOld.R134a Then
                condOpt = ARI.FreoCod.R134a
            ElseIf condOpt = ARI.FreoCodOld.NH3 Then
                condOpt = ARI.FreoCod.Ammonia
            ElseIf condOpt = ARI.FreoCodOld.R407C Then
                condOpt = ARI.FreoCod.R407C
            ElseIf condOpt = ARI.FreoCodOld.R404A Then
                condOpt = ARI.FreoCod.R404A
            ElseIf condOpt = ARI.FreoCodOld.R124 Then
                condOpt = ARI.FreoCod.R124
            ElseIf condOpt = ARI.FreoCodOld.R507 Then
                condOpt = ARI.FreoCod.R507
            ElseIf condOpt = ARI.FreoCodOld.R410A Then
                condOpt = ARI.FreoCod.R410A
            ElseIf condOpt = ARI.FreoCodOld.R718 Then
                condOpt = ARI.FreoCod.Steam
            ElseIf condOpt = ARI.FreoCodOld.R402A Then
                condOpt = ARI.FreoCod.R402A
            ElseIf condOpt = ARI.FreoCodOld.R227 Then
                condOpt = ARI.FreoCod.R227
            ElseIf condOpt = ARI.FreoCodOld.R23 Then
                condOpt = ARI.FreoCod.R23
            End If


            ARI.NewRefNum = condOpt


            ARI.Dati.numRefrig = "15"
            ' The refrigerant code is stored as the character with that code.
            ARI.Dati.NewRefr = Chr(ARI.NewRefNum)
            ARI.Dati.Ricircolo = "1" 'stop water dual flows and glycol dual flow
            If InData.Val2 = 1 Then
                ' Bit 0 of OPTIONS marks coil supply, and 254 clears only that bit.
                ARI.Dati.OPTIONS = ARI.Dati.OPTIONS Or 1 'COIL SUPPLY
            Else
                ARI.Dati.OPTIONS = ARI.Dati.OPTIONS And 254
            End If
        End If
    End Sub







    Public Sub AcquaCalda()
        'heating, water inlet, leaving temp to enter
        If ARI.TE = ARI.TU Then
            ARI.QW = 0
            Exit Sub
        End If
        ' In max capacity mode with no required capacity, the inlet temperature is mandatory.
        If (ARI.ResaMax And (ARI.ReqPowerKcalh = 0) And (ARI.TE = 0)) Then
            ARI.ErMesg = "For MaxVal Cap. Give water inlet temp"
            Exit Sub
        End If

        ' Both temperatures take priority over an input flow. 10000 kcal/h, TE 80, TU 60,
        ' PesoSpecif 1 and CalSpecif 1 give 500.
        If ARI.TE <> 0 And ARI.TU <> 0 Then
            ARI.QW = ARI.ReqPowerKcalh / (ARI.TE - ARI.TU) / ARI.PesoSpecif / ARI.CalSpecif
            Exit Sub
        End If
        If (ARI.TE <> 0) And ARI.IsQwFromInput Then
            ARI.QW = CSng(Utils.DecP(ARI.Dati.litrih))
            ' Multiplying by 3600 converts a per-second flow into the per-hour flow used here.
            If ARI.SIUnits Then ARI.QW = ARI.QW * 3600
            ' With 10000 kcal/h, TE 80 and a flow of 500, TU comes out at 60.
            ARI.TU = ARI.TE - ARI.ReqPowerKcalh / ARI.QW / ARI.PesoSpecif / ARI.CalSpecif
            Exit Sub
        End If
        ' This branch is reached only when TE is zero, so the inlet temperature is derived from
        ' TU.
        If (ARI.TU <> 0) And ARI.IsQwFromInput Then
            ARI.QW = CSng(Utils.DecP(ARI.Dati.litrih))
            If ARI.SIUnits Then ARI.QW = ARI.QW * 3600
            ARI.TE = ARI.TU + ARI.ReqPowerKcalh / ARI.QW / ARI.PesoSpecif / ARI.CalSpecif
            Exit Sub
        End If
        ' Reached when neither both temperatures nor one temperature plus an input flow are
        ' available.
        ARI.ErMesg = "Missing input of water data"
    End Sub


    Public Sub AcquaFredda()
        'cooling , water inlet, leaving temp to enter
        If ARI.TE = ARI.TU Then
            ARI.QW = 0
            Exit Sub
        End If
        If (ARI.ResaMax And (ARI.ReqPowerKcalh = 0) And (ARI.TE = 0)) Then
            ARI.ErMesg = "Give water inlet temp"
            Exit Sub
        End If

        If ARI.TE <> 0 And ARI.TU <> 0 Then
            ' Chilled water warms up, so the difference is TU - TE. 5000 kcal/h, TE 7 and TU 12
            ' give 1000 with unit density and specific heat.
            ARI.QW = ARI.ReqPowerKcalh / (ARI.TU - ARI.TE) / ARI.PesoSpecif / ARI.CalSpecif
            Exit Sub
        End If
        If (ARI.TE <> 0) And ARI.IsQwFromInput Then
            ARI.QW = CSng(Utils.DecP(ARI.Dati.litrih))
            If ARI.SIUnits Then ARI.QW = ARI.QW * 3600
            ' With 5000 kcal/h, TE 7 and a flow of 1000, TU comes out at 12.
            ARI.TU = ARI.TE + ARI.ReqPowerKcalh / ARI.QW / ARI.PesoSpecif / ARI.CalSpecif
            Exit Sub
        End If
        If (ARI.TU <> 0) And ARI.IsQwFromInput Then
            ARI.QW = CSng(Utils.DecP(ARI.Dati.litrih))
            If ARI.SIUnits Then ARI.QW = ARI.QW * 3600
            ARI.TE = ARI.TU - ARI.ReqPowerKcalh / ARI.QW / ARI.PesoSpecif / ARI.CalSpecif
            Exit Sub
        End If
        ARI.ErMesg = "Missing input of water data"
    End Sub

End Module
