Module PUBLIC_DEFS
    ' Customer of this build.
    Public Const PROG_USER As String = "GARREREL"
    Public Const PROGRAM_SUBTYPE As String = ""
    ' Internal users' code: a new value each start that nobody knows.
    Public Pass_Word As String = Guid.NewGuid().ToString("N")

    ' Page loop state: PressedKey holds the key of the closing page (31111 exits).
    Public Structure ParmData
        Dim PressedKey As Short
        Dim Fase As Short
        Dim PrecPag As Short
        Dim NumOfFrames As Short
    End Structure
    Public Parm As ParmData
    Public ActualPos As Short

    Public Enum CURRENCY_IDX
        EUR = 0
        CHF = 1
    End Enum
    Public Enum NOISE_EVALUATION
        DB_A = 1
    End Enum
    Public Enum POWER_INPUT
        FAN_INPUT_POWER = 2
    End Enum
    Public Enum ELECTRICAL_BASE
        ELECTRICAL_MOTOR_220 = 0
    End Enum
    Public Enum ELECTRICAL_HEATER
        WITHOUT_HEATER = 0
        WITH_ELECTRICAL_HEATER = 1
    End Enum
    Public Enum ELECTRICAL_VERSION_OF_BOARD
        ELECTRONICS = 0
        MICROCIRCUIT = 1
    End Enum

    ' Languages: Texts_Field is the TEXTS column of each language, Texts_Field_ALT its fallback.
    Public Lang As Short
    Public NumOfLangNames As Short
    Public Texts_Field(20) As Short
    Public Texts_Field_ALT(20) As Short
    Public LangNamesShown(20) As String
    Public LangNamesCode(20) As String
    Public ALT_Texts_Field As Short
    Public PermittedLingua As Boolean
    Public XCEL_LANGS() As String
    Public XCEL_LANG_NUM As Short

    Public ISDLL As Boolean
    Public Break_On_All_Errors As Boolean
    Public At_prog_start As Boolean
    Public RevisioCalc As Boolean
    Public ForSave As Boolean
    Public File_Is_for_Save_PDF As Boolean
    Public User_Internal As Boolean
    Public User_Internal_MELREMEX As Boolean
    Public isCDROM As Short
    Public WORKINGDISK As String
    Public ModulePath As String
    Public ShownProgramVersion As String
    Public ERROR_MESSAGE As String
    Public ExcelUnavailableMsg As String
    Public WordUnavailableMsg As String
    Public AnnullaNam As String, OkNam As String, FontScreenNam As String, StampaNam As String
    Public ArchivRecordLength As Integer
    Public LRec As Integer
    Public BKCOL As Short
    Public TopMarg1 As Short, TopMarg2 As Short, LeftMarg As Short, RightMarg As Short, BottomMarg As Short
    Public CURRENCY_CODE As Integer
    Public RATIO_EUR_CHF As Single
    Public SicPerc As Single
    Public DefaultRiscTE2T As Single, DefaultRiscTU2T As Single, DefaultRiscTS As Single
    ' Last size index of each series (FanType).
    Public NumModel(27) As Short
    Public EachSizeAllModelsName(30) As String
    Public ExecNamSK_4_options(4) As String

    ' ---- Unit input of one position: record 2*i of the project file (.vco), 8000-byte random
    ' records written with FilePut/FileGet, so strings and arrays have fixed lengths. ----

    ' Operating data of one function: Raff = cooling, Risc = heating. The *I fields hold the value
    ' as typed, the others the converted value (PR = PRI * 0.86, IQW = IQWI * 3600,
    ' IDPW = IDPWI / 9.81).
    Public Structure InpDatOper
        Dim TS As Single
        Dim TE As Single
        Dim ITU As Single
        Dim PR As Single
        Dim PRI As Single
        Dim PS As Single
        Dim PSI As Single
        Dim IQW As Single
        Dim IQWI As Single
        Dim IDPW As Single
        Dim IDPWI As Single
    End Structure

    ' Air quality requirement (mg/m3).
    Public Structure InpDatIAQ
        Dim CssReq As Single
    End Structure

    Public Structure InpDatEachUnit
        <VBFixedString(3)> Dim ProgramName As String    ' "FCS"
        <VBFixedString(40)> Dim Posiz As String         ' position name (padded with spaces)
        Dim x_NumUnit As Short
        ' A property, so that the calls NumUnit() of AccGrid_NEW.vb:470/964 compile; x_NumUnit is the stored field.
        Property NumUnit As Short
            Get
                Return x_NumUnit
            End Get
            Set(value As Short)
                x_NumUnit = value
            End Set
        End Property
        Dim FanType As Short                             ' series code
        Dim MotorType As Short
        Dim Esecuz As Short                              ' version, or option bitmask (CVP/CFF/CCN/CRC)
        Dim NumOfCoils As Short
        Dim QualiFun As Short                            ' function 1..6
        Dim ResaMax As Short                             ' 0 choice, -1 verify, -2 overview, -3 CRC
        Dim ResaMaxModel As Short                        ' size for verify
        Dim speed As Short                               ' speed range
        Dim CoilOption As Short
        Dim PowerDat As Short
        Dim WaterDat As Short
        Dim dBa_Dat As Short
        Dim GlycolConcIdx As Short
        Dim AirDat As Short
        Dim ExtPressIdx As Short                         ' list index, or the pressure in Pa
        Dim Filter As Short
        Dim Plenum As Short
        Dim Connection_Side As Short
        Dim Height As Short
        Dim SpeedRange As Short
        Dim SK_Version_ELVIRA As Short
        Dim SK_Version_Eectric_Res As Short
        Dim SK_Version_MB As Short
        Dim IsSensPower As Boolean
        Dim m3h As Single
        Dim dBA As Single
        Dim UR1 As Single
        Dim TH As Single
        Dim Raff As InpDatOper
        Dim Risc As InpDatOper
        Dim IAQ As InpDatIAQ
        ' Chosen unit (result grid and SaveSele).
        Dim Scelto As Short
        Dim SelectedUnit As Short
        Dim mdIdx As Short
        Dim CoilType As Short
        Dim SelectSpeedValue As Short
        Dim FirstSpeed As Short
        Dim LastSpeed As Short
        Dim FirstSpeed_FILLED As Short
        Dim LastSpeed_FILLED As Short
        Dim SELECTED_SPEED_COLUMN As Short
        ' Pieces of each accessory, indexed by accessory code 1..1000 (0 unused); set up by
        ' SET_LENGTH_AccSelected / Initialize_AccSelected*.
        <VBFixedArray(1000)> Dim AccSelected() As Short
    End Structure

    ' Positions 1..99; one slot past the last position is the swap buffer of AskMoreGrid.
    Public inp(100) As InpDatEachUnit

    ' ---- Build variant and flags ----
    Public Const ATLAS_PROGRAM_VERSION As Boolean = False
    Public IsDLL_TEST As Boolean
    Public DPW_CHART As Boolean
    Public Qw_lh As Boolean                              ' water flow shown in l/h
    Public No_Certif_Data As Boolean
    Public IsNewPosRequested As Boolean
    Public FirstTime2T As Boolean, FirstTime4T As Boolean
    Public WAS_ATLAS As Boolean
    Public IsTotPower As Boolean
    Public IsWaterFlow As Boolean, IsWaterTemp As Boolean, IsWaterDrop As Boolean
    Public IsAirRh As Boolean, IsAirTh As Boolean
    Public Melremex_Special_Speed As Boolean, Melremex_G3_Filter As Boolean
    Public Melremex_Without_Filter As Boolean, Melremex_Special_Height As Boolean
    Public Melremex_RETURN_AIR_SIDE As Integer           ' 1 front, 2 bottom, 3 uncased
    Public DatAzzer As Short                             ' 1 reset data, 2 keep
    Public AccesoriesSelection_Size As Short
    Public DefaultRiscTE4T As Single, DefaultRiscTU4T As Single
    Public DefaultRiscTE_ATLAS As Single, DefaultRiscTU_ATLAS As Single, DefaultRiscTS_ATLAS As Single
    Public F3600 As Double

    ' ---- Option tables of the options checklist (element types as AskMobil.OptionsChecklist.vb assigns them) ----
    Public CVP_NumOf As Short
    Public CVP_indexof_ElectricHeater As Short, CVP_indexof_RemoteControl As Short
    Public CVP_indexof_MBelectronicBoard As Short
    Public CVP_indexof_TwoWayValve As Short, CVP_indexof_ThreeWayValve As Short
    Public CVP_CodeOf(4) As Short
    Public GROUP_VERSION_CVP(4) As Integer
    Public DescrOfVERSIONS_CVP() As String

    Public CFF_NumOf As Short
    Public CFF_indexof_MV As Short, CFF_indexof_IV As Short
    Public CFF_indexof_TwoWayValve As Short, CFF_indexof_ThreeWayValve As Short
    Public CFF_indexof_Command_ECO As Short, CFF_indexof_Command_TOUCH As Short
    Public CFF_indexof_Leftside As Short, CFF_indexof_Rightside As Short
    Public CFF_CodeOf(7) As Short
    Public GROUP_VERSION_CFF(7) As Integer
    Public DescrOfVERSIONS_CFF() As String

    ' CCN (MELREMEX): list positions, each heading followed by its options.
    Public Const CCN_Melremex_NumOf As Short = 11
    Public Const CCN_Melremex_idxFilter As Short = 0
    Public Const CCN_Melremex_idxFilter_1 As Short = 1
    Public Const CCN_Melremex_idxFilter_2 As Short = 2
    Public Const CCN_Melremex_idxHeight As Short = 3
    Public Const CCN_Melremex_idxHeight_1 As Short = 4
    Public Const CCN_Melremex_idxHeight_2 As Short = 5
    Public Const CCN_Melremex_idxSpeedRange As Short = 6
    Public Const CCN_Melremex_idxSpeedRange_1 As Short = 7
    Public Const CCN_Melremex_idxSpeedRange_2 As Short = 8
    Public Const CCN_Melremex_idxCONNECTION As Short = 9
    Public Const CCN_Melremex_idxLeftSide As Short = 10
    Public Const CCN_Melremex_idxRightSide As Short = 11
    Public DescrOfVERSIONS_CCN_Melremex() As String

    ' CRC (MELREMEX): list positions, each heading followed by its options.
    Public Const CRC_Melremex_NumOf As Short = 12
    Public Const idx_CRC_MELREMEX_RETURN_AIR_SIDE As Short = 0
    Public Const idx_CRC_MELREMEX_Return_Front As Short = 1
    Public Const idx_CRC_MELREMEX_Return_Bottom As Short = 2
    Public Const idx_CRC_MELREMEX_Uncased As Short = 3
    Public Const idx_CRC_MELREMEX_SPEED As Short = 4
    Public Const idx_CRC_MELREMEX_Standard_Speed As Short = 5
    Public Const idx_CRC_MELREMEX_Special_Speed As Short = 6
    Public Const idx_CRC_MELREMEX_FILTER As Short = 7
    Public Const idx_CRC_MELREMEX_Standard_filter As Short = 8
    Public Const idx_CRC_MELREMEX_G3_filter As Short = 9
    Public Const idx_CRC_MELREMEX_CONNECTION As Short = 10
    Public Const idx_CRC_MELREMEX_LeftSide As Short = 11
    Public Const idx_CRC_MELREMEX_RightSide As Short = 12
    Public DescrOfVERSIONS_CRC_Melremex(CRC_Melremex_NumOf) As String

    ' ---- Version texts and list positions (SK: -1 = absent) ----
    Public DescrOfVERSIONS(6) As String
    Public DescrOfVERSIONS_CRRECM(2) As String
    Public DescrOfVERSIONS_CFR_CFRECM(3) As String
    Public DescrOfVERSIONS_CCN_FAIR(2) As String
    Public DescrOfVERSIONS_CRS_MELREMEX(3) As String     ' exactly 4 entries (AddRange)
    Public DescrOfVERSION_CRS As String
    Public DescrOfVERSION_MT(4) As String
    Public SkDescrOfVERSIONS(4) As String
    Public Sk_ECM_DescrOfVERSIONS(4) As String
    Public SKJ_ECM_DescrOfVERSIONS(4) As String
    Public NumOfMobilInputSK As Short, NumOfMobilInputSK_ECM As Short, NumOfMobilInputSKJ_ECM As Short
    Public SKVERSION_BASE As Short, SKVERSION_ElecRes As Short, SKVERSION_MB As Short, SKVERSION_MB_ElecRes As Short
    Public SK_ECM_VERSION_BASE As Short, SK_ECM_VERSION_ElecRes As Short
    Public SK_ECM_VERSION_MB As Short, SK_ECM_VERSION_MB_ElecRes As Short
    Public SKJ_ECM_VERSION_BASE As Short, SKJ_ECM_VERSION_ElecRes As Short
    Public SKJ_ECM_VERSION_MB As Short, SKJ_ECM_VERSION_MB_ElecRes As Short

    ' ---- Unit input page lists ----
    Public ExitNam As String
    Public VelocNam(20) As String                        ' speed names 1..4 (4 = all speeds)
    Public NamesOfSeries(27) As String                   ' shown series 1..Nun_Of_Shown_FanTypes
    Public Shown_FanTypes_Codes(27) As Integer
    Public Nun_Of_Shown_FanTypes As Short
    Public ModelNamesPlus(30) As String                  ' by size index
    Public ModelSizes(30) As Short                       ' size of each list item (1-based), -100 = none
    Public ThisSizeModels(6) As String
    Public ThisSizeMainCoilClasses(6) As Short
    Public ThisSizeAdditionalCoilClasses(6) As Short
    Public ThisSizeNumberOfModels As Short
    Public CoilOption_Items(20) As String
    Public CoilOption_Items_Count As Short
    Public NumberOfExternalPressures As Short
    Public SelectedEsecuzName As String, SelectedFanTypeName As String
    Public SelectedMotorTypeName As String, Selected_NumOfCoils_Name As String

    ' ---- Operating data page (AskOperData2): row numbers of each value, 0 = absent ----
    Public idxRaffText As Short, idxRAFFREDD As Short, idxRISCALD As Short
    Public idxRaffPR As Short, idxRaffPS As Short, idxRaffM3h As Short, idxRaffDbA As Short
    Public idxRaffTS As Short, idxUR1 As Short, idxTH As Short, idxRaffTE As Short, idxRaffITU As Short
    Public idxRaffIQW As Short, idxRaffIDPW As Short
    Public idxRiscPS As Short, idxRiscM3h As Short, idxRiscDbA As Short, idxRiscTS As Short
    Public idxRiscTE As Short, idxRiscITU As Short, idxRiscIQW As Short, idxRiscIDPW As Short
    Public RaffText As String
    Public l1Txt(22) As String                           ' row labels
    Public l2Txt(19) As String                           ' values
    Public l3Txt(19) As String                           ' units
    Public L1Msg(17) As String
    Public ErrProvdMessage(17) As String
    Public ErrProvd2Message(17) As String

    ' ---- Types of the selection calculation ----

    ''' <summary>Coil geometry of one series, size and XLS coil index (batter(), CALC_0.vb:219-352).</summary>
    Public Structure CoilData
        Dim Rows As Single
        Dim Geometria As Short
        Dim Circuits As Short
        Dim Tubes As Short
        Dim TubiSaltati As Short
        Dim FinLen As Single
        Dim PassoAlette As Single
        Dim PassoAlette2 As Single
        Dim CoeffCaldo As Single
        Dim CoeffFreddo As Single
        Dim LungEquivCaldo As Single
        Dim LungEquivFreddo As Single
    End Structure

    ''' <summary>One speed of one size: FC(series).SZ(size).SP(speed). Arrays by XLS coil index 1..6, dBa by 1..3.</summary>
    Public Structure SpeedData
        Dim AirFlow() As Single
        Dim AirFlowReal() As Single
        Dim AirFlowRealHeating() As Single
        Dim dBa() As Single
        Dim MotorW As Single
        Dim NoiseRating As Single
        Dim NoiseCriteria As Single
        Dim ThrowDistanceCooling As Single
        Dim ThrowDistanceHeating As Single
        Public Sub Initialize()
            ReDim AirFlow(6)
            ReDim AirFlowReal(6)
            ReDim AirFlowRealHeating(6)
            ReDim dBa(3)
        End Sub
    End Structure

    ''' <summary>One size of a series: coil names by coil type 1..6, airflow factor by external-pressure column, speeds 0..10.</summary>
    Public Structure SizeData
        Dim Nam() As String
        Dim FattPressEstM3() As Single
        Dim DIMENSION As String
        Dim SP() As SpeedData
        Public Sub Initialize()
            ReDim Nam(6)
            ReDim FattPressEstM3(25)
            ReDim SP(10)
        End Sub
    End Structure

    ''' <summary>One series (FanType 1..25): name, external pressures (Pa) by column 0..25, sizes 0..10.</summary>
    Public Structure FanData
        Dim Model As String
        Dim ExtPress() As Single
        Dim SZ() As SizeData
        Public Sub Initialize()
            ReDim ExtPress(25)
            ReDim SZ(10)
        End Sub
    End Structure

    ''' <summary>One construction (Exec(0..6)): codes and the LISTINO prices and names by (coil 1..6, size 0..10, series 1..25).</summary>
    Public Structure ExecData
        Dim Code As String
        Dim Code2 As String
        Dim STDCode As String
        Dim CFR_Code As String
        Dim CRR_Code As String
        Dim SKCode As String
        Dim SKCode0 As String
        Dim SK_ECMCode As String
        Dim SK_ECMCode0 As String
        Dim SKCode0JALRAREL As String
        Dim SK_ECMCode0JALRAREL As String
        Dim SKCode0VTERRA As String
        Dim SK_ECMCode0VTERRA As String
        Dim SKCode0FAIR As String
        Dim SK_ECMCode0FAIR As String
        Dim SKCode0SYVIVIA As String
        Dim SK_ECMCode0SYVIVIA As String
        Dim Price(,,,) As Single ' (coil, size, series, PriceIndex 0..6)
        Dim CodiceMagaz(,,) As String
        Dim MODEL(,,) As String
        Dim MODEL_GARREREL(,,) As String
        Dim DIMENSION_OEM(,,) As String
        Dim MODEL_DESCR_BY_EXECUTION_RUSS(,) As String ' (coil, series)
        Dim MODEL_DESCR_BY_EXECUTION_ENGL(,) As String
        Public Sub Initialize()
            ReDim Price(6, 10, 25, 6)
            ReDim CodiceMagaz(6, 10, 25)
            ReDim MODEL(6, 10, 25)
            ReDim MODEL_GARREREL(6, 10, 25)
            ReDim DIMENSION_OEM(6, 10, 25)
            ReDim MODEL_DESCR_BY_EXECUTION_RUSS(6, 25)
            ReDim MODEL_DESCR_BY_EXECUTION_ENGL(6, 25)
        End Sub
    End Structure

    ''' <summary>One result row of the selection (Calc2.OUT_SAVE_DATA_OF_ONE_MODEL), indexed like the Txts rows.</summary>
    Public Structure CalcRow
        Dim ActualModelName As String
        Dim ActualModelName_GARREREL As String
        Dim SPEED_NAME As String
        Dim CodiceMagaz As String
        Dim MODEL_DESCR_BY_EXECUTION As String
        Dim DIMENSION As String
        Dim PREZ As Single
        Dim AirFlowM3h As Single
        Dim AirFlowReal As Single
        Dim DBAp As Single
        Dim DBAW As Single
        Dim DBAp_in As Single
        Dim DBAp_out As Single
        Dim DBAW_in As Single
        Dim DBAW_out As Single
        Dim NoiseR As Single
        Dim NoiseCriteria As Single
        Dim ThrowDistance As Single
        Dim VOLT As Single
        Dim qw As Single
        Dim Nr As Single
        Dim TU As Single
        Dim dpw As Single
        Dim LAT As Single
        Dim Power As Single
        Dim PSE As Single
        Dim MotorW As Single
        Dim Condensed_water As Single
        Dim md As Short
        Dim ForTo_Speed_Value As Short
        Dim FirstSpeed As Short
        Dim LastSpeed As Short
        Dim Progressive_of_Speed As Short
        Dim ActualSpeedIdx_of_Calc2 As Short
    End Structure

    ''' <summary>Certified values of one rating point (Calc2.vb:1005-1060).</summary>
    Public Structure CERTIF_Data
        Dim kWTot As Single
        Dim kWSens As Single
        Dim kPa As Single
    End Structure


    ''' <summary>One ACCESSORYES row (WTABELLE2.GetFileAcsrySAB).</summary>
    Public Structure AccLinData
        Dim INTERNAL_CODE As Short
        Dim RowPos As Short
        Dim SERIE As String
        Dim SIGLA As String
        Dim SIGLA_USER As String
        Dim PARTE As String
        Dim DESCR As String
        Dim VERS As String
        Dim ORDINAM As String
        Dim IsForMelremex As String
        Dim GARREREL As String
        Dim sytanix As String
        Dim rensanex As String
        Dim Prezzo As String
        Dim prezzo2 As String
        Dim prezzo3 As String
        Dim PriceJalrarel As String
        Dim PriceCMLSpanish As String
        Dim Price_SYROTOR_D As String
        Dim Sizes2T_CRT As String
        Dim Sizes2T_CRR As String
        Dim Sizes2T_SLIM As String
        Dim Sizes2T_CRC As String
        Dim Sizes4T_CRT As String
        Dim Sizes4T_SLIM As String
        Dim Sizes4T_CRC As String
        Dim SIZE1 As String
        Dim SIZE2 As String
        Dim SIZE1CRR As String
        Dim SIZE2CRR As String
        Dim SIZE1FSL As String
        Dim SIZE2FSL As String
        Dim SIZE1SK As String
        Dim SIZE2SK As String
        Dim SIZE1MT As String
        Dim SIZE2MT As String
        Dim SIZE1CCN As String
        Dim SIZE2CCN As String
    End Structure

    ' Price column of Exec().Price (WTAB_LISTINO2.OneLin: field 1 -> 0, 2 -> 1, 3 -> 2, 4 -> 3).
    Public Enum PriceIndex
        PREZZO_SAB = 0
        PREZZO_FAIR = 1
        PREZZO_rensanex = 2
        PREZZO_Jalrarel = 3
    End Enum

    ' Names for FANCOIL_SELECTION_ERROR_CODE in DoMsgBox; other codes show as UNKNOWN.
    Public Enum ERROR_CODES As Short
        UNKNOWN = 0
        OUT_OF_AIRFLOW_RANGE = 5
        READ_TABLE = 51
        ACCESSORIES = 53
        EXCEPTION = 54
        PRICE_LIST = 64
    End Enum

    Public Enum USER_ERROR As Short
        OUT_OF_AIRFLOW_RANGE = 5
    End Enum

    ' Coil class of an XLS coil index (CoilClassInXLS; Utils.vb:768-784).
    Public Enum XLS_SINGLE_CoilClass As Short
        StandardPower = 1
        HighPower = 2
        AdditionalStandardPower = 3
        AdditionalHighPower = 4
    End Enum

    ' Rating speeds of the reratings in CALC_0.Total_Cooling_RERATED (1 = highest SP).
    Public Enum AirFlowSpeeds_IDX As Short
        hi_spd = 1
        lo_spd = 5
    End Enum

    Public Const FUN_HEATING As Short = 1
    Public Const FUN_COOLING As Short = 2
    Public Const MODEL_BY_COIL_NOT_AVAILABLE As String = "Model not available with this coil"
    Public Const OUT_OF_AIRFLOW_RANGE_ERROR_MESSAGE As String = "Out of airflow range"

    ' ---- Tables (series 0..25, size 0..10, XLS coil index 0..6, speed 0..19) ----
    Public FC(25) As FanData
    Public Exec(6) As ExecData
    Public batter(25, 10, 6) As CoilData
    Public CoilClassInXLS(25, 6) As XLS_SINGLE_CoilClass
    ' (NumCoils-1, FanType-1, Fun-1, size, CoilType-1, speed-1)
    Public CERTIF_VALS(1, 24, 1, 10, 5, 18) As CERTIF_Data
    ' Airflow factors: (external-pressure column, speed, size) and (column, speed)
    Public FattPressEst_CRC_OnMaxM3h(5, 10, 10) As Single
    Public FattPressEst_CRC_ECM_OnMaxM3h(10, 10, 10) As Single
    Public FattPressEst_CRT_OnMaxM3h(3, 10) As Single
    Public FattPressEst_CRT_ECM_OnMaxM3h(3, 10) As Single
    ' CRS_ECM fan-curve coefficients (speed, size, k 1..3)
    Public CRS_ECM_n(19, 3, 3) As Single
    Public CRS_ECM_n2(19, 3, 3) As Single
    Public CRS_ECM_n3(19, 3, 3) As Single
    Public CRS_ECM_C(19, 3, 3) As Single
    Public CRS_ECM_Pa(19, 3, 3) As Single
    Public CRS_ECM_FullNumOfSpeeds As Integer
    Public CRS_ECM_MaxNumOfSpeeds As Integer
    Public CRSL_ECM_FullNumOfSpeeds As Integer
    Public CRSL_ECM_MaxNumOfSpeeds As Integer
    ' Per-speed results of the ECM curve routines (Speed_Functions)
    Public CRS_ECM_AirFlow(19) As Single
    Public CRS_ECM_Motor_W(19) As Single
    Public CRSL_ECM_AirFlow(19) As Single
    Public CRSL_ECM_Motor_W(19) As Single
    Public MTL_ECM_AirFlow(19) As Single
    Public MTL_ECM_Motor_W(19) As Single
    Public MotorW_SKECM14(10) As Single
    ' FAIR SK tables (FAIR only; allocated by their loader)
    Public FAIR_SK_PRICES(,,,,,) As String
    Public FAIR_SK_MODELS(,,,,,) As String
    Public FAIR_SK_PART_CODES(,,,,,) As String
    ' LISTINO CVP blocks (series 0..1, size 1..4, construction bits 0..31[, coil 0..1]) and CFF (size 1..5, construction bits 0..255)
    Public CVP_Price(1, 4, 31, 1) As Single
    Public CVP_CodiceMagaz(1, 4, 31) As String
    Public CVP_DIMENSION(1, 4, 31) As String
    Public CVP_MODEL(1, 4, 31) As String
    Public CVP_MODEL_GARREREL(1, 4, 31) As String
    Public CVP_MODEL_DESCR_BY_EXECUTION(1, 31) As String
    Public CFF_Price(5, 255) As Single
    Public CFF_CodiceMagaz(5, 255) As String
    Public CFF_MODEL_GARREREL(5, 255) As String
    Public MELREMEX_G3_Filter_Price_CRS As Single
    ' Generale sheet
    Public PriceFactorVals(7) As Single
    Public CurrencyNames(7) As String
    Public DataBaseVersion As String
    Public PermittedFantypes(25) As Boolean
    Public PermittedFantypesDLL(25) As Boolean
    ' ACCESSORYES sheet
    Public AccLin As AccLinData
    Public AccLins() As AccLinData
    Public AcsryNumOfRec As Integer
    Public NumAcc As Integer
    Public ACC_DESCR_Field_ALT As Short
    ' Texts and languages
    Public Actual_Texts_Field As Short
    Public Lang_Name_Code As String
    Public IsLangItalian As Boolean
    Public ActualFramNum As Short
    Public TextsActualPos As Short
    Public StartOfNextTextGrup As Short
    Public ExecNamSK_2_options(2) As String
    Public XCEL_LocalRound() As String
    Public XCEL_LocalSum() As String
    ' Speed names
    Public ShortVelocNam(3) As String
    Public Shown_Speeds(20) As String
    Public VelocNam_By_VOLTS As String
    Public VelocNam_CRC_CCN(5) As String
    Public VelocNam_CRS(5) As String
    Public VelocNam_CRC_ECM(20) As String
    Public VelocNam_CVP_ECM(20) As String
    Public VelocNam_CRS_ECM(20) As String
    Public VelocNam_CRS_ECM_ResaMax(17) As String
    Public VelocNam_CRS_ECM_Scelta(4) As String
    Public VelocNam_MTO(5) As String
    Public VelocNam_ATLAS(2) As String
    Public VelocNam_ATLAS_ECM(7) As String
    Public VelocNam_EXPORT(2) As String
    Public VelocNam_EXPORT_ECM(7) As String
    Public VelocNam_CRS_ECM_19(19) As String
    Public VelocNam_CRSL_ECM_15(19) As String
    Public VelocNam_MTL_ECM_17(19) As String

    ' ---- State of the current calculation ----
    Public mdIdx As Short
    Public CoilType As Short
    Public Fun As Short ' 1 heating, 2 cooling
    Public SE As Short ' 1 heating, -1 cooling
    Public FirstMd As Short
    Public LastMd As Short
    Public CoilIdxEcoH2o As Short
    Public CalcH2OOttim As Short
    Public CalcH2OApplicazione As Short
    Public CalcH2O_Batt_ec As Short
    Public EcoCoilsTypeoutput As Short
    Public MainCoilClass As Short
    Public AdditionalCoilClass As Short
    Public Is_SERIES_UNDER_DEVELOPEMENT As Boolean
    Public AutoWaterFlow As Boolean
    ' Coil model inputs and outputs (kcal/h, l/h, degC, m H2O, mm)
    Public P As Single
    Public PSE As Single
    Public PR As Single
    Public QW As Single
    Public TE As Single
    Public TU As Single
    Public TS As Single
    Public t1 As Single
    Public dpw As Single
    Public IDPW As Single
    Public GCP As Single
    Public F10 As Single
    Public NR As Single
    Public NC As Short
    Public NT As Short
    Public TubiSaltati As Short
    Public Lpacco As Single
    Public LungEquiv As Single
    Public PassoAlette As Single
    Public FattSicu As Single
    Public LeavingAirTemp As Single
    Public Condensed_water As Single
    Public ColdWaterFlow_ls As Single
    Public HotWaterFlow_ls As Single
    ' Air side and speeds
    Public AirFlow As Single
    Public AirFlow_Nominal As Single
    Public AirFlowAtSelectionPoint As Single
    Public Adapt_Ext_Press_With_Air_Flow As Boolean
    Public Ext_Press_Input_Modified As Single
    Public MotorWatt As Single
    Public ActualVolt As Single
    Public VOLT_INTERPOLATION_FACTOR As Single
    Public VOLT_INTERPOLATION_INDEX As Short
    Public min_avail_speed As Short
    ' Tolerances
    Public DownToler As Short
    Public UpToler As Short
    Public TOL As Single
    Public TO1 As Single
    Public TOLERANCE_INDEX As Integer
    ' Errors
    Public FANCOIL_SELECTION_ERROR_CODE As Short
    Public FANCOIL_SELECTION_ERROR_MESSAGE As String
    ' Result rows: columns 0..24 (CCols), rows grown by Calc2.LoadOneLineOfTXTS
    Public Txts(24, 0) As String
    Public Values_From_Calc(400) As CalcRow
    Public CoilTypeTab1(400) As Short
    Public NumOfRows As Short
    Public ymin As Short
    Public ymax As Short
    Public y2min As Short
    Public y2max As Short
    Public yPrimFun As Short
    Public ySecFun As Short
    Public yRaff As Short
    Public yRisc As Short

    ' Workbook texts of the JALRAREL tables name that brand; the DRAVIRIA build shows its own
    ' name instead (WTABELLE2.vb:393).
    Public Function SUBST(ByVal s As String) As String
        Return Replace(s, "JALRAREL", PROG_USER2, Compare:=CompareMethod.Text)
    End Function

    ' Project file (.vco) records are 8000 bytes (OfferShow.WriteCalcData, NotDLL.ReadCalcData):
    ' record 1 = InOff, record 2*pos = inp(pos), record 2*pos+1 = the 21 SavDatEachSpeed of the
    ' position (speeds 0..20). Fixed lengths keep each record whole: InOff 279 bytes, one
    ' SavDatEachSpeed 380 bytes (21 x 380 = 7980). Fixed strings read back padded with spaces.

    ' Offer header.
    Public Structure InpDatOffer
        <VBFixedString(3)> Dim ProgramName As String       ' "FCS"
        <VBFixedString(10)> Dim ProgramVersion As String
        Dim NumOfPositions As Short
        <VBFixedString(10)> Dim Dat As String
        <VBFixedString(60)> Dim Customer As String
        <VBFixedString(60)> Dim Agente As String
        <VBFixedString(60)> Dim Job As String
        <VBFixedString(20)> Dim NumOff As String
        <VBFixedString(20)> Dim OrderNum As String
        <VBFixedString(20)> Dim ScontoInp As String         ' discounts, e.g. "10+5+2"
        ' Print options: -1 = yes, 0 = no.
        Dim StampoIntestaz As Short
        Dim StampoDescr As Short
        Dim PrintDatiTec As Short
        Dim StampoPrezGross As Short
        Dim StampoPrezNet As Short
        Dim StampoCondiz As Short
        Dim StampoDISE As Short
    End Structure

    ' Saved values of one speed of a position, layout of program versions before 289.
    Public Structure SavDatEachSpeed_288
        Dim RiscSpeed As Short
        Dim RiscRows As Single
        Dim Riscqw As Single
        Dim RiscTU As Single
        Dim Riscdpw As Single
        Dim RiscPower As Single
        Dim RiscPSE As Single
        Dim RaffSpeed As Short
        Dim RaffRows As Single
        Dim Raffqw As Single
        Dim RaffTU As Single
        Dim Raffdpw As Single
        Dim RaffPower As Single
        Dim RaffPSE As Single
        Dim RiscLAT As Single
        Dim RaffLAT As Single
        Dim MotorW As Single
        Dim md As Short
        Dim VOLT As Single
        <VBFixedString(30)> Dim ActualModelName As String
        <VBFixedString(10)> Dim SPEED_NAME As String
        Dim PREZ As Single
        Dim AirFlowM3h As Single
        <VBFixedString(20)> Dim CodiceMagaz As String
        <VBFixedString(20)> Dim DIMENSION As String
        Dim RaffDBAp As Single
        Dim RaffDBAp_in As Single
        Dim RaffDBAp_out As Single
        Dim RaffDBAW As Single
        Dim RaffDBAW_in As Single
        Dim RaffDBAW_out As Single
        Dim RaffNoiseR As Single
        Dim RaffNoiseCriteria As Single
        Dim RaffThrowDistance As Single
        Dim RiscDBAp As Single
        Dim RiscDBAp_in As Single
        Dim RiscDBAp_out As Single
        Dim RiscDBAW As Single
        Dim RiscDBAW_in As Single
        Dim RiscDBAW_out As Single
        Dim RiscNoiseR As Single
        Dim RiscNoiseCriteria As Single
        Dim RiscThrowDistance As Single
        <VBFixedString(30)> Dim ActualModelName_GARREREL As String
        Dim Condensed_water As Single
    End Structure

    ' Saved values of one speed of a position (current layout: the fields above plus the
    ' execution description and spare fields).
    Public Structure SavDatEachSpeed
        Dim RiscSpeed As Short
        Dim RiscRows As Single
        Dim Riscqw As Single
        Dim RiscTU As Single
        Dim Riscdpw As Single
        Dim RiscPower As Single
        Dim RiscPSE As Single
        Dim RaffSpeed As Short
        Dim RaffRows As Single
        Dim Raffqw As Single
        Dim RaffTU As Single
        Dim Raffdpw As Single
        Dim RaffPower As Single
        Dim RaffPSE As Single
        Dim RiscLAT As Single
        Dim RaffLAT As Single
        Dim MotorW As Single
        Dim md As Short
        Dim VOLT As Single
        <VBFixedString(30)> Dim ActualModelName As String
        <VBFixedString(10)> Dim SPEED_NAME As String
        Dim PREZ As Single
        Dim AirFlowM3h As Single
        <VBFixedString(20)> Dim CodiceMagaz As String
        <VBFixedString(20)> Dim DIMENSION As String
        Dim RaffDBAp As Single
        Dim RaffDBAp_in As Single
        Dim RaffDBAp_out As Single
        Dim RaffDBAW As Single
        Dim RaffDBAW_in As Single
        Dim RaffDBAW_out As Single
        Dim RaffNoiseR As Single
        Dim RaffNoiseCriteria As Single
        Dim RaffThrowDistance As Single
        Dim RiscDBAp As Single
        Dim RiscDBAp_in As Single
        Dim RiscDBAp_out As Single
        Dim RiscDBAW As Single
        Dim RiscDBAW_in As Single
        Dim RiscDBAW_out As Single
        Dim RiscNoiseR As Single
        Dim RiscNoiseCriteria As Single
        Dim RiscThrowDistance As Single
        <VBFixedString(30)> Dim ActualModelName_GARREREL As String
        Dim Condensed_water As Single
        <VBFixedString(46)> Dim MODEL_DESCR_BY_EXECUTION As String
        Dim VAL0 As Single
        Dim VAL1 As Single
        Dim VAL2 As Single
        Dim VAL3 As Single
        Dim VAL4 As Single
        Dim VAL5 As Single
        Dim VAL6 As Single
        Dim VAL7 As Single
        Dim VAL8 As Single
        Dim VAL9 As Single
        <VBFixedString(1)> Dim STR0 As String
        <VBFixedString(1)> Dim STR1 As String
        <VBFixedString(1)> Dim STR2 As String
        <VBFixedString(1)> Dim STR3 As String
        <VBFixedString(1)> Dim STR4 As String
        <VBFixedString(1)> Dim STR5 As String
        <VBFixedString(1)> Dim STR6 As String
        <VBFixedString(1)> Dim STR7 As String
        <VBFixedString(1)> Dim STR8 As String
        <VBFixedString(1)> Dim STR9 As String
        Dim INT0 As Short
        Dim INT1 As Short
        Dim INT2 As Short
        Dim INT3 As Short
        Dim INT4 As Short
        Dim INT5 As Short
        Dim INT6 As Short
        Dim INT7 As Short
        Dim INT8 As Short
        Dim INT9 As Short
    End Structure

    Public InOff As InpDatOffer
    ' (position, speed): positions as inp() (row 0 is AskMoreGrid's swap buffer), speeds 1..20.
    Public Values_For_Proj_Saving(100, 20) As SavDatEachSpeed

    ' Build constant (no second customer in this build).
    Public Const PROG_USER2 As String = ""

    ' Project and export files.
    Public ProjArchiv As String
    Public File_Is_for_Save_TEXTS As Boolean
    Public File_Is_for_Save_PDF2 As Boolean

    ' Offer and prices.
    Public AccesoriesSelection As Boolean                  ' accessories-only selection mode
    Public WITHOUT_PRICES As Boolean
    Public Sconto As Single                                ' net/list factor from InOff.ScontoInp
    Public FattPrezzo As Single                            ' price factor of the language
    Public Valuta As String                                ' currency name
    Public TYPE2_EXCEL_EXPORT As Boolean
    Public UniMis As Boolean                               ' True = W, False = kcal/h
    Public F860 As Single = 1                              ' divisor of outputs: 0.86 for W (UniMis), 1 for kcal/h
    Public SelectedModelName As String
    Public CalcGrid_LandScape As Boolean
    Public LastTxts As Short                               ' last column of Txts(,)
    Public ThisSizeCoilTypes(6) As Short                   ' coil type of each model of the size
    Public ModelSizes_CRSL_ECM(30) As Short                ' size of each CRSL ECM model (by mdIdx)
    Public ExecNam(6) As String                            ' execution (version) names

    ' Certification texts.
    Public EUROVENT_CERTIFIED As String
    Public ProgramVersionEUROVENT As String
    Public Certif_Message_EUROVENT As String = "The certified performances, conditions and the certification of the software must be verified at:"
    Public Certif_Link_EUROVENT As String = "www.eurovent-certification.com"
    Public Const out_of_scope_of_Certif As String = "Out of scope of certification"

    ' Accessories.
    Public AcsryRecNum As Integer                          ' current accessory record
    Public AccLin_MELREMEX() As String                     ' current sheet row (MELREMEX/JALRAREL)
    Public AccLin_NEW() As String                          ' current sheet row (new accessories)
    Public FAIR_SK_ACCESSORY_CODES() As Integer
    ' (pipe E, size, coil, section, version, pipe, accessory): >= 1 when the accessory applies.
    Public FAIR_SK_ACCESSORIES_USE_TABLE(,,,,,,) As Short

    ' Offer text layout (vbvar).
    Public NLM As Short                                    ' last line of a page
    Public PG As Short                                     ' page number
    Public Indent As Short
    Public Paragraf As Short
    Public LinLen As Short
    Public pLIN As String
    Public StrDum As String
    Public Str_TTL As String
    Public Str_Dim As String
    Public L_A_T As Single                                 ' leaving air temperature
    ' Function sequence of a position (inp().QualiFun): Risc = heating, Raff = cooling.
    Public Enum QualiFun As Short
        Risc = 1
        Raff = 2
        RaffRisc = 3
        RaffRisc_dm3h = 5
    End Enum
    Public Enum Number_Format
        NumberFormat = 2                                   ' decimals of the Excel totals
    End Enum
End Module
