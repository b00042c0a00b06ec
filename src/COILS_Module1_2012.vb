' Runs one coil calculation from a CoilInputData record and fills a CoilOutputData record, mostly
' through shared state held in ARI. Faco is the guarded entry point: it calls WfacoFaco, which
' resets ARI, loads the input, decodes the calculation method, checks the data, then calculates
' and converts the output. A step reports failure by writing a message whose first character is
' not a space into ARI.ErMesg, so that message must be reset to blanks before each run. Faco2
' copies the module-level ExtraOut fields to the caller.
Option Strict Off
Option Explicit On

Module COILS_Module1_2012


    ''' <summary>
    ''' VBFixedString(8) gives each field a fixed length of 8 characters when the structure is
    ''' written or read with FilePut/FileGet, so the record layout does not depend on the string
    ''' contents.
    ''' </summary>
    Public Structure ProtData
        <VBFixedString(8)> Dim User As String
        <VBFixedString(8)> Dim Cliente As String
    End Structure
    '---------------------------------------------------------------------------------------------
    'Calcolo con FACO
    Public Structure CoilInputData

        Dim CROSS As Integer
        Dim LungEquiv As Single
        Dim MissingTubes As Integer
        Dim FixedCOILGEOM As Integer
        Dim TubeMaterial As Integer
        Dim TUBETHICK As Single
        Dim FinMaterial As Integer
        Dim FINTHICK As Single
        Dim FixedFINSPACING As Single
        Dim IA As Integer
        Dim IBI As Integer
        Dim PRI As Single
        Dim QAI As Single
        Dim AirDens As Single
        Dim VAI As Single
        Dim t1 As Single
        Dim t2i As Single
        Dim QWI As Single
        Dim TE As Single
        Dim TU As Single
        Dim NCI As Integer
        Dim ConnDiam As Integer
        Dim NRI As Integer
        Dim FC As Single
        Dim DWI As Single
        Dim CHANGE As Single
        Dim DiscountFactor As Single
        Dim PriceFactorP40 As Single
        Dim FunctionType As Integer
        Dim FluidNum As Integer
        Dim GLYCOLTEMP As Single
        Dim GLYCOLCONC As Single
        Dim KI As Single
        Dim CPI As Single
        Dim VLI As Single
        Dim gl As Single
        Dim UR As Single
        Dim WB As Single
        Dim U2I As Single
        Dim Overall As Integer
        Dim HeaderSizeIdx As Integer
        Dim PosizVap As Integer
        Dim CollMat As Integer
        Dim Flang As Integer
        Dim CFlang As Integer
        Dim ARI410 As Integer
        Dim FrameMat As Integer
        Dim Quality As Integer
        Dim TOLER As Single
        Dim OWNER As String
        Dim NcGas As Integer
        Dim Val1 As Single
        Dim Val2 As Single
        Dim Val3 As Single
        Dim Val4 As Single
        Dim Val5 As Single
        Dim Val6 As Single
        Dim Val7 As Single
        Dim Val8 As Single
        Dim Val9 As Single
        Dim Val10 As Single

        Dim Info1 As String
        Dim Info2 As String
        Dim Info3 As String
        Dim Info4 As String
        Dim Info5 As String
    End Structure
    '---------------------------------------------------------------------------------------------
    Public Structure CoilOutputData

        Dim er As String
        Dim IA As Integer
        Dim IB As Integer
        Dim AF As Single
        Dim t2 As Single
        Dim QW As Single
        Dim VA As Single
        Dim VW As Single
        Dim w As Single
        Dim DA As Single
        Dim NRT As Single
        Dim NR As Integer
        Dim NC As Integer
        Dim P As Single
        Dim COILMODEL As String
        Dim Price As Single
        Dim currency As String
        Dim ConnDiam As String
        Dim ConnDiamOut As String
        Dim extraprice As Single
        Dim FTA As Single
        Dim FTB As Single
        Dim s As Single
        Dim PESO As Single
        Dim v As Single
        Dim U2 As Single
        Dim RC As Single
        Dim DW As Single
        Dim DT As Single
        Dim Refrig As String
        Dim Superf As Single
        Dim ProgramVersion As String
        Dim FinSpacing As Single
        Dim Val1 As Single
        Dim Val2 As Single
        Dim Val3 As Single
        Dim Val4 As Single
        Dim Val5 As Single
        Dim Val6 As Single
        Dim Val7 As Single
        Dim Val8 As Single
        Dim Val9 As Single
        Dim Val10 As Single

        Dim Info1 As String
        Dim Info2 As String
        Dim Info3 As String
        Dim Info4 As String
        Dim Info5 As String
    End Structure


    Public Structure ExtraOutDat
        Dim FreonFlowLs As Single
        Dim FreonFlowKgs As Single
        Dim DistibutorDpBar As Single
        Dim CapilDiamIn As Single
        Dim CapilDiamOut As Single
        Dim MinSurfT As Single
    End Structure

    ''' <summary>
    ''' WfacoFaco and InputDataConver take parameters with these same names, which shadow these
    ''' module fields inside those procedures.
    ''' </summary>
    Public InData As CoilInputData
    Public OutData As CoilOutputData
    Dim ExtraOut As ExtraOutDat

    ''' <summary>
    ''' Copies each ExtraOut field one by one, so the caller gets a separate value and never the
    ''' module's own structure.
    ''' </summary>
    Public Sub WFacoFaco2(ByRef OutD As ExtraOutDat)

        OutD.FreonFlowLs = ExtraOut.FreonFlowLs
        OutD.FreonFlowKgs = ExtraOut.FreonFlowKgs
        OutD.DistibutorDpBar = ExtraOut.DistibutorDpBar
        OutD.CapilDiamIn = ExtraOut.CapilDiamIn
        OutD.CapilDiamOut = ExtraOut.CapilDiamOut
        OutD.MinSurfT = ExtraOut.MinSurfT
    End Sub


    Public Sub WfacoFaco(ByRef InData As CoilInputData, ByRef OutData As CoilOutputData)

        ' A blank message means no error. Every check below only tests whether the first character
        ' is a space.
        ARI.ErMesg = "                   "
        ARI.Faco = "FACO"
        ARI.ISDLLTWINCOIL = False
        ARI.IsCHC410Program = 0
        ARI.CommandArgs = ""

        ' INIT_SETTINGS blanks ErMesg again, so no message from a previous run can stop this one.
        INIT_SETTINGS()


        PrelimDefs()

        ' Errors found while setting up or loading input stop the run early. Only in these cases
        ' is the trimmed message copied into OutData.er here.
        If Left(ARI.ErMesg, 1) <> " " Then
            OutData.er = Trim(ARI.ErMesg)
            Return
        End If


        InputDataConver(InData, OutData)

        If Left(ARI.ErMesg, 1) <> " " Then
            OutData.er = Trim(ARI.ErMesg)
            Return
        End If

        ARI.OrifDpkPa = 0
        ARI.OrifDiamMm = 0
        ARI.PressedKey = 0


        ' The orifice and key values are cleared after the input is loaded and before the method
        ' is decoded, so they never carry over from a previous run.
        DecodeCalcMethod()

        CheckDataCycle()
        ' If the data check fails, no calculation takes place, but OutputConver still runs in both
        ' cases.
        If Left(ARI.ErMesg, 1) <> " " Then
            LOCALSMsg()
        Else
            CalcoloBatterie()
        End If

        OutputConver(InData, OutData)
    End Sub
    ''' <summary>
    ''' A negative FixedCOILGEOM selects a saved calculation by number, for example -3 reads record
    ''' 3. Zero or a positive value builds the data from InData.
    ''' </summary>
    Public Sub InputDataConver(ByRef InData As CoilInputData, ByRef OutData As CoilOutputData)

        Dim Let1, NumCalcoli As Integer

        If InData.FixedCOILGEOM < 0 Then
            Let1 = (-InData.FixedCOILGEOM)

            ' File number 4 is closed first so that it is free to be opened again.
            FileClose(4)
            FileOpen(4, OutData.COILMODEL & "\dati.dat", OpenMode.Random, OpenAccess.Read, OpenShare.Shared, 255)
            ' Records are 255 bytes long. For a 2550-byte file, 2550/255 = 10 records, so
            ' NumCalcoli is 11 and valid numbers run from 1 to 10.
            NumCalcoli = (LOF(4) / 255) + 1

            ' An out-of-range number sets the error and closes the file before returning. The
            ' caller then sees the non-blank ErMesg.
            If Let1 < 1 Or Let1 >= NumCalcoli Then
                ARI.ErMesg = "Wrong calculation number"
                FileClose(4)
                Return
            End If

            FileGet(4, ARI.Dati, Let1)
            FileClose(4)
        Else
            IndataToDati(InData)
        End If
    End Sub

    ''' <summary>
    ''' Puts ARI back to a known starting state before each calculation. CoilsXLSOpenFile returns at
    ''' once and changes nothing.
    ''' </summary>
    Private Sub INIT_SETTINGS()

        ARI.ErMesg = "                              "
        ARI.Faco = "FACO"
        ARI.CicloSelezione = -1
        ARI.CicloStampa = 0
        ARI.ConPrezzi = 0
        ARI.RDT = 0

        CoilsXLSOpenFile()

        ARI.UNITS = 1
        ARI.SIUnits = -1

        ARI.ExtFrame = 0

    End Sub
    ''' <summary>
    ''' With On Error Resume Next, a runtime error raised inside WfacoFaco abandons the rest of that
    ''' call and returns here with Err set. The generic message is used only when no specific error
    ''' text was already written.
    ''' </summary>
    Public Sub Faco(ByRef InData As CoilInputData, ByRef OutData As CoilOutputData)

        Err.Clear()
        On Error Resume Next
        WfacoFaco(InData, OutData)

        If Err.Number <> 0 Then
            Err.Clear()
            If Trim(OutData.er) = "" Then OutData.er = "Unable to calculate coil with these input data"
        End If

    End Sub
    ''' <summary>
    ''' Any error from the copy is ignored, so the caller gets no signal if it fails.
    ''' </summary>
    Public Sub Faco2(ByRef ExtraOut As ExtraOutDat)

        On Error Resume Next
        WFacoFaco2(ExtraOut)

    End Sub


    Public Sub PrintInfoLine()

    End Sub
    Public Sub ReSetGauge()

    End Sub
    Public Sub SetGauge()

    End Sub

    Public Sub DrawingData()
    End Sub

    Public Sub CATALOGO4106()

    End Sub

    Public Sub PrintErMsg()

    End Sub

    Public Sub InpPrezStamp()

    End Sub

    Public Sub LOCALSMsg()

        If ARI.TwinCoil = 0 Then

            If ARI.ISDLL <> 0 Then
            End If

            Exit Sub
        End If

    End Sub

    Public Sub OpenInputArchDat()

    End Sub

    Public Sub ReadDatiCalc()

    End Sub

    Public Sub STAMPC()

    End Sub
    Public Sub CoilsXLSOpenFile()
        Return
    End Sub

End Module
