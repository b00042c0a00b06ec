''' <summary>
''' Loads text lines from numbered sections, in a fixed order, into the module-level s_2_4 and s36
''' records, then turns those texts into the global option lists and index variables that the rest
''' of the program reads. ReadFrameSection_2_4 must run before Give_All_FanTypes_Codes,
''' GiveDescrOfVersions and GiveDescrOfVersions_SK_MELREMEX, because they all copy from s_2_4. The
''' version builders fill numbered description lists from position 1. For each SK variant they
''' record the position it landed on, or -1 when the variant is not offered for the current user or
''' coil count. SAVE_SK_VERSION then maps the chosen position inp(ActualPos).Esecuz back through
''' those same indexes, so it depends on the builder having run for the current position.
''' </summary>
Module ASKMOBIL_UTIL
    ''' <summary>
    ''' Holds the texts of sections 2 and 4. The arrays are used from index 1, except
    ''' DescrOfVERSIONS_CFF, which is filled from 0, and none of them is sized until Initialize
    ''' runs.
    ''' </summary>
    Structure FrameSection_2_4
        Dim ExitNam As String
        Dim lblPosizNam As String
        Dim idxPosizsList As String
        Dim lblNumUnit As String
        Dim idxEsecuz As String
        Dim NumOfMobilInput As String
        Dim DescrOfVERSIONS() As String
        Dim SKVERSION_BASE As String
        Dim SKVERSION_ElecRes As String
        Dim SKVERSION_MB As String
        Dim SKVERSION_MB_ElecRes As String

        Dim SK_ECMVERSION_BASE As String
        Dim SK_ECMVERSION_MB As String

        Dim idxFanType As String 'RoofTop
        ''' <summary>
        ''' Holds one name per series position, 1 to 25, in the same order as the code table in
        ''' Give_All_FanTypes_Codes; a name of "N.A." hides that series.
        ''' </summary>
        Dim All_Names_of_Series() As String
        ''' <summary>
        ''' These are the names of the two extra FAIR entries that are added right after series code
        ''' 13, with codes 105 and 113.
        ''' </summary>
        Dim FAIR_ISEA As String
        Dim FAIR_ISEA_ECM As String


        Dim lbl_idxMotorType As String
        Dim lst_idxMotorType_1 As String
        Dim lst_idxMotorType_2 As String
        Dim lbl_idxNumOfCoils As String
        Dim lst_idxNumOfCoils_1 As String
        Dim lst_idxNumOfCoils_2 As String
        Dim lst_idxNumOfCoils_3 As String
        Dim lbl_idxQualiFun As String
        Dim QualifunNams() As String

        Dim FiltroG3 As String
        Dim FiltroF6 As String
        Dim Plenum As String
        Dim FilterMesg1 As String
        Dim FilterMesg2 As String

        Dim ElectricHeater As String
        Dim remoteControl As String
        Dim MBelectronicBoard As String
        Dim TwoWayValve As String
        Dim ThreeWayValve As String

        Dim DescrOfVERSIONS_CFR_CFRECM() As String
        Dim DescrOfVERSIONS_CFF() As String
        Dim lbl_idxFilter As String
        Dim lbl_idxHeight As String
        Dim lbl_idxSpeedRange As String
        Dim lst_idxFilter_1 As String
        Dim lst_idxHeight_1 As String
        Dim lst_idxSpeedRange_1 As String
        Dim lst_idxFilter_2 As String
        Dim lst_idxHeight_2 As String
        Dim lst_idxSpeedRange_2 As String
        Dim lst_CONNECTION As String
        Dim lst_CONNECTION_1 As String
        Dim lst_CONNECTION_2 As String
        Dim DescrOfVERSION_CRS As String

        Dim lbl_CRC_MELREMEX_RETURN_AIR_SIDE As String
        Dim lst_CRC_MELREMEX_Return_Front As String
        Dim lst_CRC_MELREMEX_Return_Bottom As String
        Dim lst_CRC_MELREMEX_Uncased As String
        Dim lbl_CRC_MELREMEX_SPEED As String
        Dim lst_CRC_MELREMEX_Standard_Speed As String
        Dim lst_CRC_MELREMEX_Special_Speed As String
        Dim lbl_CRC_MELREMEX_FILTER As String
        Dim lst_CRC_MELREMEX_Without_Filter As String
        Dim lst_CRC_MELREMEX_Standard_filter As String
        Dim lst_CRC_MELREMEX_G3_filter As String
        Dim lbl_CRC_MELREMEX_CONNECTIONS As String
        Dim lst_CRC_MELREMEX_LeftSide As String
        Dim lst_CRC_MELREMEX_RightSide As String

        Dim lst_CCN_FAIR_standard As String
        Dim lst_CCN_FAIR_Electric_Heater As String
        Dim lst_CRS_MELREMEX_LeftSide_StandardFilter As String
        Dim lst_CRS_MELREMEX_RightSide_StandardFilter As String
        Dim lst_CRS_MELREMEX_LeftSide_G3Filter As String
        Dim lst_CRS_MELREMEX_RightSide_G3Filter As String


        ''' <summary>
        ''' Sizes the arrays with ReDim, which drops any earlier contents, so each call starts from
        ''' empty slots. The upper bounds match the read loops: for example, DescrOfVERSIONS(6)
        ''' gives slots 0 to 6, of which the reader fills 1 to 6.
        ''' </summary>
        Sub Initialize()
            ReDim DescrOfVERSIONS(6)
            ReDim DescrOfVERSIONS_CFR_CFRECM(3)

            ' MELREMEX gets two extra fixed CFF entries, 6 and 7, that are not read from the text
            ' section. The reader fills only 0 to 5.
            If IsUser("MELREMEX") Then
                ReDim DescrOfVERSIONS_CFF(7)
                DescrOfVERSIONS_CFF(6) = "Left side"
                DescrOfVERSIONS_CFF(7) = "Right side"
            Else
                ' Bound 5 holds exactly the six entries, 0 to 5, that the reader fills; users
                ' other than MELREMEX get no fixed extras.
                ReDim DescrOfVERSIONS_CFF(5)
            End If

            ReDim All_Names_of_Series(25)
            ReDim QualifunNams(6)
        End Sub

    End Structure
    ''' <summary>
    ''' This single shared instance is filled by ReadFrameSection_2_4 and read by the builders
    ''' below. Because it is a field of structure type, calling Initialize on it changes this stored
    ''' value itself.
    ''' </summary>
    Public s_2_4 As FrameSection_2_4

    ''' <summary>
    ''' Reads section 2 and then section 4 strictly line by line. Each FramLin call consumes the
    ''' next line whether or not its value is kept, so inserting, removing or reordering a call
    ''' shifts every later field.
    ''' </summary>
    Public Sub ReadFrameSection_2_4()
        Dim descrizione As Short
        Dim idx As Integer

        ' Must come first so that the arrays exist before the loops below index into them.
        s_2_4.Initialize()

        ' The FramLin calls that follow read from the section chosen by this number.
        descrizione = 2
        FrameParm(descrizione)

        s_2_4.ExitNam = FramLin()
        ' These three reads only skip lines; the first is marked as a title.
        FramLin() 'titolo
        FramLin()
        FramLin()
        s_2_4.lblPosizNam = FramLin()
        s_2_4.idxPosizsList = FramLin()
        s_2_4.lblNumUnit = FramLin()
        s_2_4.idxEsecuz = FramLin()
        s_2_4.NumOfMobilInput = FramLin()

        ' Trim is applied only in the version description loops; every other field keeps the line
        ' exactly as read.
        For idx = 1 To 6
            s_2_4.DescrOfVERSIONS(idx) = Trim(FramLin())
        Next

        FramLin() 'descrizione SK
        s_2_4.SKVERSION_BASE = FramLin()
        s_2_4.SKVERSION_ElecRes = FramLin()
        s_2_4.SKVERSION_MB = FramLin()
        s_2_4.SKVERSION_MB_ElecRes = FramLin()

        FramLin() 'descrizione SK ECM
        s_2_4.SK_ECMVERSION_BASE = FramLin()
        s_2_4.SK_ECMVERSION_MB = FramLin()

        s_2_4.idxFanType = FramLin()
        ' Series names fill positions 1 to 25, and these positions line up with All_FanTypes_Codes
        ' in Give_All_FanTypes_Codes. A new series therefore needs a line here and a code there at
        ' the same position.
        For idx = 1 To 25
            s_2_4.All_Names_of_Series(idx) = FramLin()
        Next
        s_2_4.FAIR_ISEA = FramLin()
        s_2_4.FAIR_ISEA_ECM = FramLin()


        s_2_4.lbl_idxMotorType = FramLin()
        s_2_4.lst_idxMotorType_1 = FramLin()
        s_2_4.lst_idxMotorType_2 = FramLin()
        s_2_4.lbl_idxNumOfCoils = FramLin()
        s_2_4.lst_idxNumOfCoils_1 = FramLin()
        s_2_4.lst_idxNumOfCoils_2 = FramLin()
        s_2_4.lst_idxNumOfCoils_3 = FramLin()
        s_2_4.lbl_idxQualiFun = FramLin()

        ' Four lines are skipped before the six QualifunNams entries.
        FramLin() 'titolo
        FramLin()
        FramLin()
        FramLin()

        For idx = 1 To 6
            s_2_4.QualifunNams(idx) = FramLin()
        Next

        s_2_4.FiltroG3 = FramLin()
        s_2_4.FiltroF6 = FramLin()
        s_2_4.Plenum = FramLin()
        s_2_4.FilterMesg1 = FramLin()
        s_2_4.FilterMesg2 = FramLin()
        s_2_4.ElectricHeater = FramLin()
        s_2_4.remoteControl = FramLin()
        s_2_4.MBelectronicBoard = FramLin()
        s_2_4.TwoWayValve = FramLin()
        s_2_4.ThreeWayValve = FramLin()

        For idx = 1 To 3
            s_2_4.DescrOfVERSIONS_CFR_CFRECM(idx) = Trim(FramLin())
        Next

        FramLin()

        ' Unlike the other lists, this one is filled from 0. For MELREMEX, entries 6 and 7 set in
        ' Initialize are left untouched.
        For idx = 0 To 5
            s_2_4.DescrOfVERSIONS_CFF(idx) = Trim(FramLin())
        Next

        ' Switches to section 4; all remaining fields come from there, in this order.
        descrizione = 4
        FrameParm(descrizione)
        ' The reads follow the line order height, filter, speed range, which differs from the
        ' declaration order; only the read order matters.
        s_2_4.lbl_idxHeight = FramLin()
        s_2_4.lbl_idxFilter = FramLin()
        s_2_4.lbl_idxSpeedRange = FramLin()

        s_2_4.lst_idxHeight_1 = FramLin()
        s_2_4.lst_idxHeight_2 = FramLin()

        s_2_4.lst_idxFilter_1 = FramLin()
        s_2_4.lst_idxFilter_2 = FramLin()

        s_2_4.lst_idxSpeedRange_1 = FramLin()
        s_2_4.lst_idxSpeedRange_2 = FramLin()

        s_2_4.lst_CONNECTION = FramLin()
        s_2_4.lst_CONNECTION_1 = FramLin()
        s_2_4.lst_CONNECTION_2 = FramLin()

        ' One line before DescrOfVERSION_CRS and one line after it are skipped.
        FramLin()
        s_2_4.DescrOfVERSION_CRS = FramLin()
        FramLin()

        s_2_4.lbl_CRC_MELREMEX_RETURN_AIR_SIDE = FramLin()
        s_2_4.lst_CRC_MELREMEX_Return_Front = FramLin()
        s_2_4.lst_CRC_MELREMEX_Return_Bottom = FramLin()
        s_2_4.lst_CRC_MELREMEX_Uncased = FramLin()

        s_2_4.lbl_CRC_MELREMEX_SPEED = FramLin()
        s_2_4.lst_CRC_MELREMEX_Standard_Speed = FramLin()
        s_2_4.lst_CRC_MELREMEX_Special_Speed = FramLin()

        s_2_4.lbl_CRC_MELREMEX_FILTER = FramLin()
        s_2_4.lst_CRC_MELREMEX_Without_Filter = FramLin()
        s_2_4.lst_CRC_MELREMEX_Standard_filter = FramLin()
        s_2_4.lst_CRC_MELREMEX_G3_filter = FramLin()

        s_2_4.lbl_CRC_MELREMEX_CONNECTIONS = FramLin()
        s_2_4.lst_CRC_MELREMEX_LeftSide = FramLin()
        s_2_4.lst_CRC_MELREMEX_RightSide = FramLin()

        s_2_4.lst_CCN_FAIR_standard = FramLin()
        s_2_4.lst_CCN_FAIR_Electric_Heater = FramLin()

        ' This field takes the text just read for lst_CCN_FAIR_Electric_Heater and consumes no
        ' line, so the next FramLin call feeds RightSide_StandardFilter.
        s_2_4.lst_CRS_MELREMEX_LeftSide_StandardFilter = s_2_4.lst_CCN_FAIR_Electric_Heater
        s_2_4.lst_CRS_MELREMEX_RightSide_StandardFilter = FramLin()
        s_2_4.lst_CRS_MELREMEX_LeftSide_G3Filter = FramLin()
        s_2_4.lst_CRS_MELREMEX_RightSide_G3Filter = FramLin()


    End Sub


    ''' <summary>
    ''' Holds the labels and choices of section 36, kept as read with no trimming.
    ''' </summary>
    Structure Section36
        Dim TIPO_CALCOLO As String
        Dim Scelta As String
        Dim Verifica As String
        Dim Verifica_PANORAMICA As String

        Dim VELOCITA As String
        Dim GRANDEZZA As String

        Dim CoilOption As String
        Dim AllCoilsOption As String

        Dim DATI_DI_INPUT As String
        Dim POTENZA As String
        Dim totale As String
        Dim sensibile As String
        Dim ACQUA As String
        Dim Portata As String
        Dim Temperat As String
        Dim DeltaP As String
        Dim Glycol As String
        Dim ExtPress As String
        Dim ARIA As String
        Dim Umidit As String
        Dim Bulbo_umido As String
        Dim INPUT As String
        Dim Azzerare As String
        Dim Conservare As String

        Dim massima As String
        Dim media As String
        Dim minima As String
        Dim ALL As String
        Dim Shortmassima As String
        Dim Shortmedia As String
        Dim Shortminima As String
        Dim dBA As String
        Dim dBA_yes As String
        Dim dBA_no As String

    End Structure
    Public s36 As Section36

    ''' <summary>
    ''' Reads section 36 in a fixed order, in the same way as ReadFrameSection_2_4. It also
    ''' publishes the speed names to VelocNam 1 to 4 and ShortVelocNam 1 to 3.
    ''' </summary>
    Sub ReadSection36()

        Dim descrizione As Short

        descrizione = 36
        FrameParm(descrizione)

        s36.TIPO_CALCOLO = FramLin()
        s36.Scelta = FramLin()
        s36.Verifica = FramLin()
        s36.Verifica_PANORAMICA = FramLin()

        s36.VELOCITA = FramLin()
        ' Three lines are skipped here, the first marked as a title.
        FramLin() 'TITOLO
        FramLin()
        FramLin()
        s36.GRANDEZZA = FramLin()
        s36.CoilOption = FramLin()
        s36.AllCoilsOption = FramLin()
        s36.DATI_DI_INPUT = FramLin()
        s36.POTENZA = FramLin()
        s36.totale = FramLin()
        s36.sensibile = FramLin()
        s36.ACQUA = FramLin()

        s36.Portata = FramLin()
        s36.Temperat = FramLin()
        s36.DeltaP = FramLin()
        s36.Glycol = FramLin()
        s36.ExtPress = FramLin()

        s36.ARIA = FramLin()
        s36.Umidit = FramLin()
        s36.Bulbo_umido = FramLin()

        s36.INPUT = FramLin()

        s36.Azzerare = FramLin()
        s36.Conservare = FramLin()

        s36.massima = FramLin()
        s36.media = FramLin()
        s36.minima = FramLin()
        s36.ALL = FramLin()
        s36.Shortmassima = FramLin()
        s36.Shortmedia = FramLin()
        s36.Shortminima = FramLin()

        ' These copies consume no line, so reading the dBA fields after them does not change which
        ' lines those fields get.
        VelocNam(1) = s36.massima
        VelocNam(2) = s36.media
        VelocNam(3) = s36.minima
        VelocNam(4) = s36.ALL
        s36.dBA = FramLin()
        s36.dBA_yes = FramLin()
        s36.dBA_no = FramLin()

        ShortVelocNam(1) = s36.Shortmassima
        ShortVelocNam(2) = s36.Shortmedia
        ShortVelocNam(3) = s36.Shortminima
    End Sub
    Public Glycol_Names() As String
    Public Glycols_Count As Integer
    Public Glycol_Index_For_Factors As Integer

    ''' <summary>
    ''' Maps each series position to its fan type code. It then builds the compact shown list,
    ''' NamesOfSeries and Shown_FanTypes_Codes, at positions 1 to Nun_Of_Shown_FanTypes. It depends
    ''' on s_2_4 having been read first.
    ''' </summary>
    Sub Give_All_FanTypes_Codes()
        Dim All_FanTypes_Codes(25) As Integer
        Dim idx As Integer

        ' The codes are not in numeric order. Position N here pairs with All_Names_of_Series(N):
        ' for example, position 2 is code 10 and position 14 is code 13.
        idx = 1
        All_FanTypes_Codes(idx) = 1
        idx = idx + 1
        All_FanTypes_Codes(idx) = 10
        idx = idx + 1
        All_FanTypes_Codes(idx) = 2
        idx = idx + 1
        All_FanTypes_Codes(idx) = 8
        idx = idx + 1
        All_FanTypes_Codes(idx) = 3
        idx = idx + 1
        All_FanTypes_Codes(idx) = 21
        idx = idx + 1
        All_FanTypes_Codes(idx) = 19
        idx = idx + 1
        All_FanTypes_Codes(idx) = 20
        idx = idx + 1
        All_FanTypes_Codes(idx) = 4
        idx = idx + 1
        All_FanTypes_Codes(idx) = 9
        idx = idx + 1
        All_FanTypes_Codes(idx) = 23
        idx = idx + 1
        All_FanTypes_Codes(idx) = 24
        idx = idx + 1
        All_FanTypes_Codes(idx) = 5
        idx = idx + 1
        All_FanTypes_Codes(idx) = 13
        idx = idx + 1
        All_FanTypes_Codes(idx) = 22
        idx = idx + 1
        All_FanTypes_Codes(idx) = 6
        idx = idx + 1
        All_FanTypes_Codes(idx) = 11
        idx = idx + 1
        All_FanTypes_Codes(idx) = 12
        idx = idx + 1
        All_FanTypes_Codes(idx) = 25
        idx = idx + 1
        All_FanTypes_Codes(idx) = 7
        idx = idx + 1
        All_FanTypes_Codes(idx) = 14
        idx = idx + 1
        All_FanTypes_Codes(idx) = 15
        idx = idx + 1
        All_FanTypes_Codes(idx) = 16
        idx = idx + 1
        All_FanTypes_Codes(idx) = 17
        idx = idx + 1
        All_FanTypes_Codes(idx) = 18

        ' Resetting the count makes repeated calls rebuild the list from position 1 instead of
        ' appending to it.
        Nun_Of_Shown_FanTypes = 0

        For idx = 1 To 25
            ' A series is shown only when its code is permitted and its trimmed name is not
            ' "N.A.". Skipped series leave no gap, so a shown position can differ from the series
            ' position.
            If PermittedFantypes(All_FanTypes_Codes(idx)) Then
                If Trim(s_2_4.All_Names_of_Series(idx)) <> "N.A." Then
                    Nun_Of_Shown_FanTypes += 1
                    NamesOfSeries(Nun_Of_Shown_FanTypes) = Trim(s_2_4.All_Names_of_Series(idx))
                    Shown_FanTypes_Codes(Nun_Of_Shown_FanTypes) = All_FanTypes_Codes(idx)
                    If IsUser("FAIR") Then
                        ' For FAIR, code 13 is followed directly by codes 105 and 113. For
                        ' example, if only codes 1 and 13 pass, the list becomes 1, 13, 105, 113
                        ' with a count of 4; in total the count can reach 27.
                        If Shown_FanTypes_Codes(Nun_Of_Shown_FanTypes) = 13 Then
                            Nun_Of_Shown_FanTypes += 1
                            NamesOfSeries(Nun_Of_Shown_FanTypes) = Trim(s_2_4.FAIR_ISEA)
                            Shown_FanTypes_Codes(Nun_Of_Shown_FanTypes) = 105

                            Nun_Of_Shown_FanTypes += 1
                            NamesOfSeries(Nun_Of_Shown_FanTypes) = Trim(s_2_4.FAIR_ISEA_ECM)
                            Shown_FanTypes_Codes(Nun_Of_Shown_FanTypes) = 113
                        End If
                    End If
                End If
            End If
        Next

    End Sub
    ''' <summary>
    ''' Builds 19 glycol names at indexes 0 to 18, with water at index 0, and assigns the array to
    ''' Glycol_Names.
    ''' </summary>
    Sub Get_Glycol_Names()
        Dim GlyNam(18) As String

        GlyNam(0) = "Water"
        GlyNam(1) = "10% Etylene glycol by vol."
        GlyNam(2) = "15% Etylene glycol by vol."
        GlyNam(3) = "20% Etylene glycol by vol."
        GlyNam(4) = "25% Etylene glycol by vol."
        GlyNam(5) = "30% Etylene glycol by vol."
        GlyNam(6) = "35% Etylene glycol by vol."
        GlyNam(7) = "40% Etylene glycol by vol."
        GlyNam(8) = "45% Etylene glycol by vol."
        GlyNam(9) = "50% Etylene glycol by vol."
        GlyNam(10) = "10% Propylene glycol by vol."
        GlyNam(11) = "15% Propylene glycol by vol."
        GlyNam(12) = "20% Propylene glycol by vol."
        GlyNam(13) = "25% Propylene glycol by vol."
        GlyNam(14) = "30% Propylene glycol by vol."
        GlyNam(15) = "35% Propylene glycol by vol."
        GlyNam(16) = "40% Propylene glycol by vol."
        GlyNam(17) = "45% Propylene glycol by vol."
        GlyNam(18) = "50% Propylene glycol by vol."

        ' Outside DLL test mode, index 0 shows "0%" instead of "Water"; the other names stay the
        ' same.
        If Not IsDLL_TEST Then
            GlyNam(0) = "0%"
        End If
        Glycol_Names = GlyNam
    End Sub

    ''' <summary>
    ''' Builds the SK and SK ECM version lists for MELREMEX from the current position's coil count,
    ''' recording where each variant lands. Electric resistance entries appear only when NumOfCoils
    ''' is 1.
    ''' </summary>
    Sub GiveDescrOfVersions_SK_MELREMEX()

        ' A value of -1 marks a variant that is not offered; list positions start at 1, so -1
        ' cannot equal any position in the list.
        SKVERSION_BASE = -1
        SKVERSION_ElecRes = -1
        SKVERSION_MB = -1
        SKVERSION_MB_ElecRes = -1

        Dim idx As Integer
        idx = 1
        SkDescrOfVERSIONS(idx) = s_2_4.SKVERSION_BASE

        SKVERSION_BASE = idx

        ' With one coil the result is BASE 1, ElecRes 2, MB 3, MB_ElecRes 4, with a count of 4.
        ' With any other coil count it is BASE 1, MB 2, with a count of 2, and both ElecRes
        ' indexes stay -1.
        If inp(ActualPos).NumOfCoils = 1 Then
            idx += 1
            SkDescrOfVERSIONS(idx) = s_2_4.SKVERSION_ElecRes
            SKVERSION_ElecRes = idx
        End If

        idx += 1
        SkDescrOfVERSIONS(idx) = s_2_4.SKVERSION_MB

        SKVERSION_MB = idx

        If inp(ActualPos).NumOfCoils = 1 Then
            idx += 1
            SkDescrOfVERSIONS(idx) = s_2_4.SKVERSION_MB_ElecRes
            SKVERSION_MB_ElecRes = idx
        End If

        ' The list length is the last position used.
        NumOfMobilInputSK = idx

        SK_ECM_VERSION_BASE = -1
        SK_ECM_VERSION_ElecRes = -1
        SK_ECM_VERSION_MB = -1
        SK_ECM_VERSION_MB_ElecRes = -1

        idx = 1
        Sk_ECM_DescrOfVERSIONS(idx) = s_2_4.SK_ECMVERSION_BASE

        SK_ECM_VERSION_BASE = idx

        ' For its electric resistance entries the ECM list uses the non-ECM SK texts, since the
        ' section holds only base and MB texts for ECM.
        If inp(ActualPos).NumOfCoils = 1 Then
            idx += 1
            Sk_ECM_DescrOfVERSIONS(idx) = s_2_4.SKVERSION_ElecRes
            SK_ECM_VERSION_ElecRes = idx
        End If

        idx += 1
        Sk_ECM_DescrOfVERSIONS(idx) = s_2_4.SK_ECMVERSION_MB

        SK_ECM_VERSION_MB = idx

        If inp(ActualPos).NumOfCoils = 1 Then
            idx += 1
            Sk_ECM_DescrOfVERSIONS(idx) = s_2_4.SKVERSION_MB_ElecRes
            SK_ECM_VERSION_MB_ElecRes = idx
        End If

        NumOfMobilInputSK_ECM = idx


    End Sub
    ''' <summary>
    ''' Copies the version texts from s_2_4 into the global lists and builds per-user SK, SK ECM and
    ''' SKJ ECM lists together with their position indexes. For FAIR, the SK and SK ECM results are
    ''' overridden at the end.
    ''' </summary>
    Sub GiveDescrOfVersions()
        Dim idx As Integer

        For idx = 1 To 6
            DescrOfVERSIONS(idx) = s_2_4.DescrOfVERSIONS(idx)
        Next

        ' The CRRECM list takes versions 1 and 3 of the general list, so it depends on the copy
        ' loop above.
        DescrOfVERSIONS_CRRECM(1) = DescrOfVERSIONS(1)
        DescrOfVERSIONS_CRRECM(2) = DescrOfVERSIONS(3)

        For idx = 1 To 3
            DescrOfVERSIONS_CFR_CFRECM(idx) = s_2_4.DescrOfVERSIONS_CFR_CFRECM(idx)
        Next
        'SK

        SKVERSION_BASE = -1
        ' All four SK indexes start at -1, so any variant that a branch leaves out stays
        ' unmatched.
        SKVERSION_ElecRes = -1
        SKVERSION_MB = -1
        SKVERSION_MB_ElecRes = -1

        ' Each user gets a different subset, so the same position means a different version per
        ' user. For example, 2 is MB for CYRODOR DRAVIRIA, ElecRes for ZENROBEX and ElecRes for
        ' the others.
        If IsUser("CYRODOR DRAVIRIA") Then
            idx = 1
            SkDescrOfVERSIONS(idx) = s_2_4.SKVERSION_BASE
            SKVERSION_BASE = idx
            idx += 1
            SkDescrOfVERSIONS(idx) = s_2_4.SKVERSION_MB

            SKVERSION_MB = idx
        ElseIf IsUser("ZENROBEX") Then
            idx = 1
            SkDescrOfVERSIONS(idx) = s_2_4.SKVERSION_BASE
            SKVERSION_BASE = idx
            idx += 1
            SkDescrOfVERSIONS(idx) = s_2_4.SKVERSION_ElecRes
            SKVERSION_ElecRes = idx
        Else
            ' Other users get all four variants in a fixed order, BASE 1, ElecRes 2, MB 3,
            ' MB_ElecRes 4, regardless of coil count.
            idx = 1
            SkDescrOfVERSIONS(idx) = s_2_4.SKVERSION_BASE

            SKVERSION_BASE = idx
            idx += 1
            SkDescrOfVERSIONS(idx) = s_2_4.SKVERSION_ElecRes

            SKVERSION_ElecRes = idx

            idx += 1
            SkDescrOfVERSIONS(idx) = s_2_4.SKVERSION_MB

            SKVERSION_MB = idx

            idx += 1
            SkDescrOfVERSIONS(idx) = s_2_4.SKVERSION_MB_ElecRes

            SKVERSION_MB_ElecRes = idx
        End If

        ' The count is 2 for CYRODOR DRAVIRIA and ZENROBEX, and 4 otherwise.
        NumOfMobilInputSK = idx


        'SK ECM

        SK_ECM_VERSION_BASE = -1
        ' Only BASE and MB are reset here. ElecRes and MB_ElecRes are reset only in the Else
        ' branch, so the first two branches leave them as they were.
        SK_ECM_VERSION_MB = -1


        If IsUser("CYRODOR") Then
            idx = 1
            Sk_ECM_DescrOfVERSIONS(idx) = s_2_4.SK_ECMVERSION_BASE
            SK_ECM_VERSION_BASE = idx
            idx += 1
            Sk_ECM_DescrOfVERSIONS(idx) = s_2_4.SK_ECMVERSION_MB
            SK_ECM_VERSION_MB = idx
        ElseIf IsUser("ZENROBEX") Then
            ' ZENROBEX gets the base entry only, giving a count of 1.
            idx = 1
            Sk_ECM_DescrOfVERSIONS(idx) = s_2_4.SK_ECMVERSION_BASE
            SK_ECM_VERSION_BASE = idx
        Else
            SK_ECM_VERSION_BASE = -1
            SK_ECM_VERSION_ElecRes = -1
            SK_ECM_VERSION_MB = -1
            SK_ECM_VERSION_MB_ElecRes = -1

            idx = 1
            Sk_ECM_DescrOfVERSIONS(idx) = s_2_4.SK_ECMVERSION_BASE

            SK_ECM_VERSION_BASE = idx

            ' This follows the same coil rule as GiveDescrOfVersions_SK_MELREMEX: one coil gives
            ' four entries, any other count gives two.
            If inp(ActualPos).NumOfCoils = 1 Then
                idx += 1
                Sk_ECM_DescrOfVERSIONS(idx) = s_2_4.SKVERSION_ElecRes
                SK_ECM_VERSION_ElecRes = idx
            End If

            idx += 1
            Sk_ECM_DescrOfVERSIONS(idx) = s_2_4.SK_ECMVERSION_MB

            SK_ECM_VERSION_MB = idx

            If inp(ActualPos).NumOfCoils = 1 Then
                idx += 1
                Sk_ECM_DescrOfVERSIONS(idx) = s_2_4.SKVERSION_MB_ElecRes
                SK_ECM_VERSION_MB_ElecRes = idx
            End If

            NumOfMobilInputSK_ECM = idx
        End If

        ' Set after the branch so that every branch records its count, for example 2 for CYRODOR
        ' and 1 for ZENROBEX.
        NumOfMobilInputSK_ECM = idx

        'SKJ_ECM

        SKJ_ECM_VERSION_BASE = -1
        SKJ_ECM_VERSION_ElecRes = -1
        SKJ_ECM_VERSION_MB = -1
        SKJ_ECM_VERSION_MB_ElecRes = -1

        ' The SKJ ECM list follows the coil rule for every user and is not changed by the FAIR
        ' block below.
        idx = 1
        SKJ_ECM_DescrOfVERSIONS(idx) = s_2_4.SK_ECMVERSION_BASE

        SKJ_ECM_VERSION_BASE = idx

        If inp(ActualPos).NumOfCoils = 1 Then
            idx += 1
            SKJ_ECM_DescrOfVERSIONS(idx) = s_2_4.SKVERSION_ElecRes
            SKJ_ECM_VERSION_ElecRes = idx
        End If

        idx += 1
        SKJ_ECM_DescrOfVERSIONS(idx) = s_2_4.SK_ECMVERSION_MB

        SKJ_ECM_VERSION_MB = idx

        If inp(ActualPos).NumOfCoils = 1 Then
            idx += 1
            SKJ_ECM_DescrOfVERSIONS(idx) = s_2_4.SKVERSION_MB_ElecRes
            SKJ_ECM_VERSION_MB_ElecRes = idx
        End If

        NumOfMobilInputSKJ_ECM = idx

        'FAIR
        If IsUser("FAIR") Then

            ' This block runs last, so for FAIR it replaces the SK results and the SK ECM list,
            ' whichever branch ran. All SK indexes and the ECM base and MB indexes become -1,
            ' which matches the early exit in SAVE_SK_VERSION for FAIR.
            SKVERSION_BASE = -1
            SKVERSION_ElecRes = -1
            SKVERSION_MB = -1
            SKVERSION_MB_ElecRes = -1
            NumOfMobilInputSK = 3

            NumOfMobilInputSK_ECM = 3

            idx = 1
            SkDescrOfVERSIONS(idx) = s_2_4.SKVERSION_BASE
            idx = 2
            SkDescrOfVERSIONS(idx) = s_2_4.SKVERSION_ElecRes
            idx = 3
            SkDescrOfVERSIONS(idx) = s_2_4.SKVERSION_MB

            SK_ECM_VERSION_BASE = -1
            SK_ECM_VERSION_MB = -1

            ' The ECM list becomes a copy of the three SK texts: base, electric resistance and MB.
            For idx = 1 To 3
                Sk_ECM_DescrOfVERSIONS(idx) = SkDescrOfVERSIONS(idx)
            Next

        End If

    End Sub

    ''' <summary>
    ''' Turns the chosen version position, inp(ActualPos).Esecuz, into two 0/1 flags, MB and
    ''' electric resistance. It uses the indexes from the last list build for the matching family.
    ''' </summary>
    Public Sub SAVE_SK_VERSION()
        Dim SK_V, SK_E As Integer

        ' For FAIR SK and SK ECM, only the MB flag is cleared; the electric resistance flag is
        ' left as it was.
        If (IS_SK() Or IS_SKECM()) And IsUser("FAIR") Then
            inp(ActualPos).SK_Version_MB = 0
            Exit Sub
        End If

        Dim sk As Integer = inp(ActualPos).Esecuz
        ' SK uses the SK indexes, SKJ ECM uses its own, and any other family uses the SK ECM
        ' indexes.
        If IS_SK() Then

            ' Offered positions are distinct, so at most one test matches; if none matches, both
            ' flags stay 0. For example, for users outside the named branches, Esecuz 3 equals
            ' SKVERSION_MB, giving MB 1 and electric resistance 0.
            If sk = SKVERSION_BASE Then
                SK_V = 0
                SK_E = 0
            End If
            If sk = SKVERSION_ElecRes Then
                SK_V = 0
                SK_E = 1
            End If
            If sk = SKVERSION_MB Then
                SK_V = 1
                SK_E = 0
            End If
            If sk = SKVERSION_MB_ElecRes Then
                SK_V = 1
                SK_E = 1
            End If
        ElseIf IS_SKJECM() Then
            If sk = SKJ_ECM_VERSION_BASE Then
                SK_V = 0
                SK_E = 0
            End If
            If sk = SKJ_ECM_VERSION_ElecRes Then
                SK_V = 0
                SK_E = 1
            End If
            If sk = SKJ_ECM_VERSION_MB Then
                SK_V = 1
                SK_E = 0
            End If
            If sk = SKJ_ECM_VERSION_MB_ElecRes Then
                SK_V = 1
                SK_E = 1
            End If
        Else
            If sk = SK_ECM_VERSION_BASE Then
                SK_V = 0
                SK_E = 0
            End If
            If sk = SK_ECM_VERSION_ElecRes Then
                SK_V = 0
                SK_E = 1
            End If
            If sk = SK_ECM_VERSION_MB Then
                SK_V = 1
                SK_E = 0
            End If
            If sk = SK_ECM_VERSION_MB_ElecRes Then
                SK_V = 1
                SK_E = 1
            End If
        End If

        ' Both flags are written together, overwriting any earlier values for this position.
        inp(ActualPos).SK_Version_MB = SK_V
        inp(ActualPos).SK_Version_Eectric_Res = SK_E

    End Sub
End Module
