Imports PELNEDOR.COILS_AriDataTyp_2012
Imports PELNEDOR.COILS_Module1_2012
Imports PELNEDOR.COILS_ARI41067Mdl_2012
Imports PELNEDOR.COILS_SpellTypes

''' <summary>
''' Copies the coil calculation held in ARI into the program's output record. It also writes fluid
''' and geometry values back into InData, so the caller's input changes after the call.
''' </summary>
Module COILS_OutConv_2012
   ' Matching of coil calculation data with program input/output
    Public Sub OutputConver(ByRef InData As CoilInputData, ByRef OutData As CoilOutputData)
        Dim temp As String
        ' A failing assignment leaves that field at its previous value, and the remaining lines
        ' still run.
        On Error Resume Next
        OutData.ProgramVersion = Format(My.Application.Info.Version.Revision, "")
        OutData.er = Trim(ARI.ErMesg)                  'Message
        OutData.IB = CInt((ARI.EffectiveFaceHi))              'Actual tube depth num
        OutData.IA = CInt((ARI.IA))                'Actual tube length num
        OutData.AF = ARI.AF                                   'Frontal Area
        OutData.t2 = ARI.T2Reqrd                              'effective temp in
        ' Converts per hour to per second. Example: 1.8 becomes 0.0005.
        OutData.QW = ARI.QW / 3600                                  'Water Flow rate
        OutData.VA = ARI.VaEffect                                   'effective air flow
        OutData.VW = ARI.VW                       'Water Speed
        ' 9.81 turns a water-column height into pressure. Example: 2 becomes 19.62.
        OutData.w = ARI.DPWmH2O * 9.81                                'pressione acqua
        OutData.DA = ARI.DPAmmH2O * 9.81                            'Air pressure loss + accessories
        OutData.NRT = ARI.NrReq                    'Number of row
        OutData.NR = CInt((ARI.NR))                          'Number of row
        OutData.NC = CInt((ARI.NC))                         'Number of column
        ' 860 kcal/h equals 1 kW. Example: 4300 becomes 5.
        OutData.P = ARI.ReqPowerKcalh / 860                  'Exchanged power
        OutData.Price = ARI.Prezzo              'Give the price according with the selection of buy currency
        ' The price is divided by the exchange rate only when the coefficient is above 100 and
        ' Cambio is positive. A zero or negative rate keeps the unconverted price. Example: 120 /
        ' 1.2 = 100.
        If Val(ARI.Dati.CoeffPrezzo) > 100 Then
            If ARI.Cambio > 0 Then
                OutData.Price = ARI.Prezzo / ARI.Cambio
            End If
        End If
        OutData.currency = ARI.VALUTA1
        OutData.FTA = ARI.CoilFTA
        OutData.FTB = ARI.CoilFTB
        OutData.s = ARI.FrameDepth                       'Frame depth
        OutData.PESO = ARI.CoilWeight               'total weight
        OutData.v = ARI.Volint
        OutData.U2 = ARI.UR2R
        OutData.RC = ARI.RC
        ' Same value as w above.
        OutData.DW = ARI.DPWmH2O * 9.81                                'pressione acqua
        OutData.DT = ARI.DeltaTDrop                                'water temp drop
        ' For function types 1 and 2 this replaces the temperature drop set just above.
        If InData.FunctionType <= 2 Then OutData.DT = ARI.TU

        OutData.Refrig = ARI.RefrigNam                                 'Fluid name
        OutData.ConnDiam = ARI.InletConnection                             'Connection size
        OutData.ConnDiamOut = ARI.OutConnection                        'Connection size
        ' This changes ARI itself, so later readers of ARI.Superf also see AO.
        If ARI.Geometria = 10 Then ARI.Superf = ARI.AO
        OutData.Superf = ARI.Superf                              'Actual Face Area
        ' Builds the model text as PASSO + FunctionString, then rows, tubes, length and fin pitch,
        ' then tube/fin material. Example shape: "<PASSO><Func> 3R-12T-1000A-2.1Pa <tube>/<fin>".
        ' Half rows print as "1/2R".
        temp = Trim(ARI.PASSO)
        temp = temp & Trim(ARI.FunctionString) & " "
        If ARI.HalfRow Then
            temp = temp & "1/2"
        Else
            temp = temp & Format(ARI.NR, "0")
        End If
        temp = temp & "R-"
        temp = temp & Format(ARI.NT, "0") & "T-"
        temp = temp & Format(ARI.IA, "0") & "A-"
        temp = temp & Format(ARI.PA, "0.0") & "Pa "
        temp = temp & Trim(TubMat(ARI.TubMat)) & "/" & Trim(ARI.FinMatNam)    'Actual Coil model

        OutData.COILMODEL = temp
        If InData.FunctionType = 2 Then
            ' 1 W = 0.86 kcal/h.
            InData.KI = ARI.LiqConductiv / 0.86
            ' Example: 1 becomes 3600 / 860 = 4.186.
            InData.CPI = ARI.CalSpecif * 3600 / 860                   'Liquid Specific heat
            InData.VLI = ARI.VIS
            InData.gl = ARI.PesoSpecif
        ElseIf InData.FunctionType = 3 Then
            ' Multiplying by density gives mass flow instead of volume flow for this function
            ' type.
            OutData.QW = ARI.QW / 3600 * ARI.LiqDensity
        End If
        OutData.FinSpacing = ARI.PA
        InData.FINTHICK = ARI.YF
        InData.TUBETHICK = ARI.TubThick
        If ARI.IsQwFromInput Then
            InData.TU = ARI.TU
        End If
    End Sub
    
End Module
