' Helpers for the selection program: startup initialization, default input values, per-user
' lookups, and the building of model name strings for each size and coil slot. Nearly every
' routine reads or writes the current position's record inp(ActualPos), so ActualPos must point at
' the right position before any call. InitializeProgramData resets the arrays, sets ActualPos to
' 1, loads tables through PRELIMDEF and then fills defaults with Set_Default_Input. FindModels2
' loops over sizes and coil types, and for each one calls GiveThisSizeModels (which uses
' GiveXLS_COIL_IDX and RefineSizeName), then ThereIsModelByCoil, and stores the joined names in
' ModelNamesPlus. Set_Base_Values_For_CVP_Version and Set_Base_Values_For_CFF_Version must run
' before any option-bit test on Esecuz.
Imports PELNEDOR.PUBLIC_DEFS
Imports PELNEDOR.Extns

Module Utils
    Public objMonitor As New Object
    '=======================================================================
    Function OnlyOneSize() As Boolean
        ' True when the current position's ResaMax holds one of the two negative markers, -1 or
        ' -3. Any other value, including other negative numbers, gives False.
        If inp(ActualPos).ResaMax = -1 Or inp(ActualPos).ResaMax = -3 Then
            OnlyOneSize = True
        Else
            OnlyOneSize = False
        End If
    End Function
    '===============================================================================
    '=======================================================================
    Function GiveXLS_COIL_IDX(ByVal FanTyp As Short, ByVal Fun As Short, ByVal CoilType As Short) As Short

        ' Maps a coil slot (CoilType, counted from 1) and a selector Fun to the index passed to
        ' CoilClassInXLS. With ATLAS_PROGRAM_VERSION the slot comes back unchanged. Otherwise the
        ' fan type of the current position picks one mapping group below, and 0 comes back when no
        ' group covers the pair. GiveThisSizeModels calls this with Fun 2 for the main coil and
        ' Fun 1 for the additional coil.
        If ATLAS_PROGRAM_VERSION Then
            GiveXLS_COIL_IDX = CoilType
        Else
            ' For the six fan types tested here, only slot 1 is mapped, to 1. Any other slot of
            ' these types matches none of the later groups and ends at 0.
            If (IS_CRR() Or IS_CFR() Or IS_CFF_ECM() Or IS_CVP() _
                Or IS_CVP_ECM() Or IS_CRR_ECM()) _
                AndAlso CoilType = 1 Then
                GiveXLS_COIL_IDX = 1
                Exit Function
            End If

            If IS_CRC() Or IS_CRC_ECM() Or IS_CRSO() _
                Or IS_CRS_ECM() Or IS_CRSL() Or IS_CRSL_ECM _
                Or IS_CCN() Or IS_CCN_ECM _
                Then

                ' Slots 1 and 2 map the same for either Fun, while slots 3, 4 and 5 depend on Fun.
                ' Example: slot 4 gives 5 with Fun 2 and 6 with Fun 1, and slot 5 with Fun 2 gives
                ' 4, the same index as slot 2. Slot 6 is not listed here and ends at 0.
                If CoilType = 1 Then
                    GiveXLS_COIL_IDX = 1
                    Exit Function
                End If
                If CoilType = 2 Then
                    GiveXLS_COIL_IDX = 4
                    Exit Function
                End If
                If CoilType = 3 And Fun = 2 Then
                    GiveXLS_COIL_IDX = 2
                    Exit Function
                End If
                If CoilType = 3 And Fun = 1 Then
                    GiveXLS_COIL_IDX = 3
                    Exit Function
                End If
                If CoilType = 4 And Fun = 2 Then
                    GiveXLS_COIL_IDX = 5
                    Exit Function
                End If
                If CoilType = 4 And Fun = 1 Then
                    GiveXLS_COIL_IDX = 6
                    Exit Function
                End If
                If CoilType = 5 And Fun = 2 Then
                    GiveXLS_COIL_IDX = 4
                    Exit Function
                End If
                If CoilType = 5 And Fun = 1 Then
                    GiveXLS_COIL_IDX = 3
                    Exit Function
                End If
            End If

            ' Same shape as the previous group but with different targets and slot 6 added. Here
            ' slot 4 with Fun 2 gives 2, and slot 6 gives 5 for Fun 2 or 6 for Fun 1.
            If IS_MTL_ECM() Or IS_MTL() Then
                If CoilType = 1 Then
                    GiveXLS_COIL_IDX = 1
                    Exit Function
                End If
                If CoilType = 2 Then
                    GiveXLS_COIL_IDX = 4
                    Exit Function
                End If
                If CoilType = 3 And Fun = 2 Then
                    GiveXLS_COIL_IDX = 2
                    Exit Function
                End If
                If CoilType = 3 And Fun = 1 Then
                    GiveXLS_COIL_IDX = 3
                    Exit Function
                End If
                If CoilType = 4 And Fun = 2 Then
                    GiveXLS_COIL_IDX = 2
                    Exit Function
                End If
                If CoilType = 4 And Fun = 1 Then
                    GiveXLS_COIL_IDX = 6
                    Exit Function
                End If
                If CoilType = 5 And Fun = 2 Then
                    GiveXLS_COIL_IDX = 5
                    Exit Function
                End If
                If CoilType = 5 And Fun = 1 Then
                    GiveXLS_COIL_IDX = 3
                    Exit Function
                End If
                If CoilType = 6 And Fun = 2 Then
                    GiveXLS_COIL_IDX = 5
                    Exit Function
                End If
                If CoilType = 6 And Fun = 1 Then
                    GiveXLS_COIL_IDX = 6
                    Exit Function
                End If
            End If

            ' Only slots 1 and 3 are mapped for these fan types, so slots 2, 4, 5 and 6 return 0.
            If IS_CRT() Or IS_CRTECM Then
                If CoilType = 1 Then
                    GiveXLS_COIL_IDX = 1
                    Exit Function
                End If
                If CoilType = 3 And Fun = 2 Then
                    GiveXLS_COIL_IDX = 2
                    Exit Function
                End If
                If CoilType = 3 And Fun = 1 Then
                    GiveXLS_COIL_IDX = 3
                    Exit Function
                End If
            End If
            ' For these three fan types, slot 4 maps to 4 with Fun 2 or to 5 with Fun 1. Slots 2,
            ' 5 and 6 fall through to 0.
            If IS_SK() Or IS_SKECM Or IS_SKJECM Then
                If CoilType = 1 Then
                    GiveXLS_COIL_IDX = 1
                    Exit Function
                End If
                If CoilType = 3 And Fun = 2 Then
                    GiveXLS_COIL_IDX = 2
                    Exit Function
                End If
                If CoilType = 3 And Fun = 1 Then
                    GiveXLS_COIL_IDX = 3
                    Exit Function
                End If
                If CoilType = 4 And Fun = 2 Then
                    GiveXLS_COIL_IDX = 4
                    Exit Function
                End If
                If CoilType = 4 And Fun = 1 Then
                    GiveXLS_COIL_IDX = 5
                    Exit Function
                End If
            End If
            ' Reached only when no group above returned. The caller then passes 0 to
            ' CoilClassInXLS for this slot.
            GiveXLS_COIL_IDX = 0
        End If

    End Function
    '=======================================================================
    Public Function PathOfLanvalor(ByRef FilNam As String) As String
        Dim M As String

        ' Returns the fixed folder prefix when FilNam exists there with at least 100 bytes.
        ' Otherwise it returns an empty prefix, so the caller opens FilNam relative to the current
        ' directory. A file under 100 bytes in the folder is treated like a missing one. Dir
        ' returns an empty string when nothing matches, which is what the next line tests.
        M = "c:\lanvalor\"
        If Dir(M & FilNam) = "" Then
            M = ""
        ElseIf FileLen(M & FilNam) < 100 Then
            M = ""
        End If
        PathOfLanvalor = M
    End Function
    '===============================================================================
    Public Sub OpenFromLanvalor(ByRef FilNam As String, ByRef FilNum As Short)
        ' The prefix is either the folder or empty, so the open uses either the folder copy or the
        ' file in the current directory.
        Dim M As String = PathOfLanvalor(FilNam)

        ' Closing the number first lets it be opened again even if an earlier call left it open.
        FileClose(FilNum)
        ' Opened read-only in binary mode with shared access, so other handles can read the same
        ' file at the same time.
        FileOpen(FilNum, M & FilNam, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared)
    End Sub
    Public Sub PRELIMDEF()
        ' Loads the table sets in a fixed order and opens the frames only after all tables are in
        ' memory. The two extra price reads run only for the matching user, after the general
        ' price table has been read.
        Wtabelle2.READ_WORKBOOK()
        WTAB_PERS2.ReadPersonalizes()
        WTAB_PERS2.ReadModels()
        WTAB_LISTINO2.ReadPriceTable()
        Wtabelle2.ReadExcelLanguages()
        WTAB_VARIE.ReadTable()
        WTAB_DATITEC2.Read_DATITEC()
        WTAB_ACSRY2.ReadAccessoryTable()

        Wtabelle2.OpenFrames()
        If IsUser("MELREMEX") Then
            READ_MELREMEX_PRICES()
        End If
        If IsUser("JALRAREL") Then
            READ_JALRAREL_PRICES()
        End If
    End Sub

    '---------------------------------------------------------------------------------------------------
    Function GiveFirstMod() As Short
        Dim FanTyp As Short
        Dim Esecuz As Short

        ' Returns the first size index that FindModels2 lists, which is the lower bound of its
        ' size loop.
        FanTyp = inp(ActualPos).FanType
        Esecuz = inp(ActualPos).Esecuz

        ' 1 is the default. The branches below lower it to 0 for particular users and fan types.
        ' Example: a user in the long list of the last branch with fan type 5 and Esecuz 1 or 3
        ' gets 0, while Esecuz 2 keeps 1.
        GiveFirstMod = 1
        ' Only the first matching user list applies. A user tested in the first branch never
        ' reaches the last branch, even though the last list also names that user.
        If IsUser("FAIR") Then
            If FanTyp = 5 Or FanTyp = 13 Then
                ' For this user and fan types 5 and 13, size 0 is included only when the
                ' electric-resistance field is 0.
                If inp(ActualPos).SK_Version_Eectric_Res = 0 Then
                    GiveFirstMod = 0
                    Exit Function
                End If
            End If
        ElseIf IsUser("MTA TALTAVIO") Then
            If FanTyp = 5 Or FanTyp = 13 Then
                GiveFirstMod = 0
                Exit Function
            End If
        ElseIf IsUser("MELREMEX") Then
            If FanTyp = 5 Then
                GiveFirstMod = 0
                Exit Function
            End If
        ElseIf IsUser("GARREREL RENSALIO OEM FAIR SYTANIX JALRAREL DRAVIRIA GARRINIX SYROTOR MILAZO ZENROBEX") Then
            If FanTyp = 5 Then
                If Esecuz = 1 Or Esecuz = 3 Then
                    GiveFirstMod = 0
                    Exit Function
                End If
            End If
        End If

    End Function
    '==============================================================================================
    Public Function DecP(ByRef a As String) As Double
        '=================================================================
        On Error Resume Next

        Dim m As String, p As Short

        ' Turns a decimal comma into a point before Val, which reads only the point. Only the
        ' first comma is replaced: "3,5" becomes "3.5" and yields 3.5, while "1,234,5" becomes
        ' "1.234,5" and Val stops at the second comma, yielding 1.234. The work is done on the
        ' copy m, so the caller's string is not changed.
        m = a
        p = InStr(m, ",")
        ' The Mid statement overwrites the single character at position p. When there is no comma,
        ' p is 0, which is False, so the string passes through unchanged.
        If p Then Mid(m, p) = "."
        DecP = Val(m)
    End Function
    '========================================================================
    Public Function DecPoint(ByRef a As String) As String
        Dim m As String, p As Short

        ' Same first-comma replacement as DecP, but the text is returned without parsing, so
        ' "12,50" comes back as "12.50".
        m = a
        p = InStr(m, ",")
        If p Then Mid(m, p) = "."
        DecPoint = m
    End Function
    '===============================================================================
    Sub DoMsgBox(ByRef f As String, Optional ByVal x As Short = 30000)
        ' Appends the name and value of the current selection error code to the message, then
        ' either stores the text for DLL callers or shows it. Because f is ByRef, the caller's
        ' string also gets the suffix, so calling twice with the same variable appends it twice.
        Dim E As ERROR_CODES

        E = FANCOIL_SELECTION_ERROR_CODE
        ' A code value with no matching enum member is reported as UNKNOWN, so GetName on the next
        ' step always finds a name.
        If Not [Enum].IsDefined(GetType(ERROR_CODES), E) Then
            E = ERROR_CODES.UNKNOWN
        End If

        f = f + " / " + [Enum].GetName(GetType(ERROR_CODES), E) + " = " & E

        ' In DLL mode nothing is shown. The text goes into ERROR_MESSAGE for the host to read and
        ' replaces any earlier message.
        If ISDLL Then
            ERROR_MESSAGE = f
        Else
            ' 30000 is the default that means no style was given. Any other x is passed to MsgBox
            ' as its style.
            If x <> 30000 Then
                MsgBox(f, x)
            Else
                MsgBox(f)
            End If
        End If
    End Sub

    Public Sub Set_Default_Input()

        ' Fills the current position with default input values. InitializeProgramData calls it
        ' after ActualPos is set to 1 and the tables are loaded. Of the defaults set first, only
        ' DefaultRiscTS and the 2T values are copied into Risc below; the 4T and ATLAS values are
        ' only stored in their globals here.
        DefaultRiscTE2T = 50
        DefaultRiscTE4T = 70
        DefaultRiscTU2T = 40
        DefaultRiscTU4T = 60

        DefaultRiscTS = 20
        DefaultRiscTS_ATLAS = 15
        DefaultRiscTE_ATLAS = 85
        DefaultRiscTU_ATLAS = 75

        ' DateString is in month-day-year form. Taking characters 4 and 5, then 1 and 2, then the
        ' last two gives day, month and two-digit year, joined by hyphens.
        InOff.Dat = Mid(DateString, 4, 2) + _
                  "-" + Left(DateString, 2) + _
                  "-" + Right(DateString, 2)

        inp(ActualPos).Raff.TS = 27
        ' One user gets a lower noise default, a value of 2000 for Raff.PSI and fan input power as
        ' the power input. Every other user gets 50 with the same noise evaluation and keeps the
        ' previous PSI and power settings.
        If IsUser("MELREMEX") Then
            inp(ActualPos).dBA = 35
            inp(ActualPos).dBa_Dat = NOISE_EVALUATION.DB_A
            inp(ActualPos).Raff.PSI = 2000
            inp(ActualPos).PowerDat = POWER_INPUT.FAN_INPUT_POWER
        Else
            inp(ActualPos).dBA = 50
            inp(ActualPos).dBa_Dat = NOISE_EVALUATION.DB_A
        End If
        inp(ActualPos).UR1 = 48
        inp(ActualPos).TH = 19


        inp(ActualPos).Raff.TE = 7
        inp(ActualPos).Raff.ITU = 12
        inp(ActualPos).Raff.IQW = 500
        inp(ActualPos).Raff.IQWI = 0.139
        inp(ActualPos).Raff.IDPW = 1

        inp(ActualPos).Raff.IDPWI = 10

        ' The heating fields start from the globals set at the top of this routine rather than
        ' from literals, so changing those defaults also changes the initial input.
        inp(ActualPos).Risc.TS = DefaultRiscTS
        inp(ActualPos).Risc.TE = DefaultRiscTE2T
        inp(ActualPos).Risc.ITU = DefaultRiscTU2T
        inp(ActualPos).Risc.IQW = 500
        inp(ActualPos).Risc.IQWI = 0.139
        inp(ActualPos).Risc.IDPW = 1
        inp(ActualPos).Risc.IDPWI = 10

        SicPerc = 0

        ' These fields are set to -1, the numeric value of True in VB. One user also gets three
        ' more fields set to -1.
        InOff.StampoDescr = -1
        InOff.PrintDatiTec = -1

        If IsUser("GARRINIX") Then
            InOff.StampoCondiz = -1
            InOff.StampoDISE = -1
            InOff.StampoIntestaz = -1
        End If

        LRec = 500
    End Sub
    '========================================================================================
    Sub ReadParm()
        '====================================================================================
        On Error Resume Next
        ' Sets fixed page margins and the unit flag. Nothing is read from a file, so each call
        ' gives these same values.
        TopMarg1 = 5
        TopMarg2 = 2
        LeftMarg = 5
        RightMarg = 2
        BottomMarg = 5
        UniMis = True
    End Sub
    '==============================================================================
    Sub SetRaffVar()
        ' Copies the current position's Raff inputs into the shared globals PR, TS, TE, TU, QW and
        ' IDPW, which other code reads. Call it before any work that needs those globals for the
        ' Raff side, and call SetRiscVar instead for the Risc side.
        PR = inp(ActualPos).Raff.PR
        ' When IsSensPower is set, Raff.PS replaces Raff.PR, so PR holds one of the two values and
        ' never both.
        If inp(ActualPos).IsSensPower Then PR = inp(ActualPos).Raff.PS
        TS = inp(ActualPos).Raff.TS
        TE = inp(ActualPos).Raff.TE
        TU = inp(ActualPos).Raff.ITU
        QW = inp(ActualPos).Raff.IQW
        IDPW = inp(ActualPos).Raff.IDPW
    End Sub
    '==============================================================================
    Sub SetRiscVar()
        ' Mirror of SetRaffVar for the Risc inputs. The difference is that PR always comes from
        ' Risc.PS, with no IsSensPower switch.
        PR = inp(ActualPos).Risc.PS
        TS = inp(ActualPos).Risc.TS
        TE = inp(ActualPos).Risc.TE
        TU = inp(ActualPos).Risc.ITU
        QW = inp(ActualPos).Risc.IQW
        IDPW = inp(ActualPos).Risc.IDPW
    End Sub

    '===============================================================================
    Sub WritedParm()
    End Sub

    '===============================================================================
    Sub ChekCDROM()
        ' Decides the working disk by trying to create a scratch file in the current directory.
        ' Both globals are reset first, so the DLL path, which returns at once, leaves them at 0
        ' and empty.
        isCDROM = 0
        WORKINGDISK = ""
        If ISDLL Then
            Exit Sub
        End If

        ' From here errors are tested through Err.Number instead of being thrown. File number 1 is
        ' closed first so that the open does not fail just because number 1 is still in use.
        On Error Resume Next
        FileClose(1)
        FileOpen(1, "aaa.bas", OpenMode.Binary, OpenAccess.Write)

        ' The open failed, so c:\ becomes the working disk. No file was created on this path, so
        ' there is nothing to delete.
        If Err.Number <> 0 Then
            isCDROM = -1
            WORKINGDISK = "c:\"
            Err.Clear()
        Else
            ' The open worked, but the current folder is not on drive C. The drive root c:\ is
            ' kept only if listing it succeeds and returns a name; otherwise both globals go back
            ' to 0 and empty.
            If UCase(Left(CurDir(), 2)) <> "C:" Then
                isCDROM = -1
                WORKINGDISK = "c:\"
                Dim M As String = Dir(WORKINGDISK)
                If Err.Number <> 0 Or M = "" Then
                    isCDROM = 0
                    WORKINGDISK = ""
                    Err.Clear()
                    FileClose(1)
                    System.IO.File.Delete("aaa.bas")
                    Exit Sub
                End If
            End If
            ' On both remaining paths the scratch file is closed and deleted, so nothing is left
            ' in the folder.
            FileClose(1)
            System.IO.File.Delete("aaa.bas")
        End If
    End Sub

    '=======================================================================

    Sub InitializeProgramData()
        Dim i As Integer, j As Integer, k As Integer

        ' Startup sequence in which order matters, because later steps read what earlier ones set.
        ' The Exec, inp and FC arrays are rebuilt first. ActualPos is then fixed at 1 before any
        ' helper indexes inp(ActualPos). Finally PRELIMDEF loads the tables before
        ' Set_Default_Input fills the first position.
        ReadParm()
        '====================================================================================

        For i = 0 To UBound(Exec)
            Exec(i).Initialize()
        Next i
        '--------------
        For i = 0 To UBound(inp)
            ' Each position gets a fresh InpDatEachUnit object, which drops any data from an
            ' earlier run.
            inp(i) = New InpDatEachUnit
        Next i
        '------------------
        For i = 0 To UBound(FC)
            ' Three nested levels are initialized up to their upper bounds: each FC entry, each of
            ' its SZ entries, and each SP entry of those.
            FC(i).Initialize()
            For j = 0 To UBound(FC(i).SZ)
                FC(i).SZ(j).Initialize()
                For k = 0 To UBound(FC(i).SZ(j).SP)
                    FC(i).SZ(j).SP(k).Initialize()
                Next k
            Next j
        Next i


        '==========================================================================
        At_prog_start = True

        ' Unless Break_On_All_Errors is set, an error while reading the current directory is
        ' ignored and ModulePath keeps its previous value. Normal error handling resumes right
        ' after.
        If Not Break_On_All_Errors Then On Error Resume Next

        ' In DLL mode ModulePath is left untouched. Otherwise it takes the current directory at
        ' startup.
        If ISDLL Then
        Else
            ModulePath = CurDir()
        End If

        On Error GoTo 0
        '===================================
        AnnullaNam = "Cancel"
        OkNam = "OK"
        FontScreenNam = "Screen Font"
        StampaNam = "PRINT"

        ' Work starts with a single position, and the working index ActualPos is 1.
        InOff.NumOfPositions = 1
        ActualPos = 1
        BKCOL = 7
        On Error GoTo 0

        Call Initialize_AccSelected()

        ' NumModel is indexed by fan type and gives the last size index. FindModels2 loops from
        ' GiveFirstMod() to NumModel(FanType). Example: fan type 5 lists sizes from 0 or 1 up to
        ' 6. The two entries on one line share a value.
        NumModel(1) = 9 : NumModel(10) = 9
        NumModel(2) = 7 : NumModel(8) = 7
        NumModel(3) = 4 : NumModel(4) = 4
        NumModel(9) = 3
        NumModel(23) = 7
        NumModel(24) = 4
        NumModel(5) = 6
        NumModel(6) = 3
        NumModel(11) = 3
        NumModel(7) = 4 : NumModel(14) = 4
        NumModel(12) = 7
        NumModel(25) = 5
        NumModel(13) = 5
        NumModel(22) = 2
        NumModel(15) = 10
        NumModel(16) = 6
        NumModel(17) = 4
        NumModel(18) = 3
        NumModel(19) = 5
        NumModel(20) = 5
        NumModel(21) = 4

        ' ChekCDROM and SetProgVersion run before PRELIMDEF loads the tables, and
        ' Set_Default_Input runs after it.
        ChekCDROM()
        SetProgVersion()
        '=========================
        ArchivRecordLength = 8000
        PRELIMDEF()
        Set_Default_Input()
        '======================================
        Parm.Fase = 0
        Parm.PrecPag = 0
        Parm.NumOfFrames = 0
        AddTo_LOG_MESSAGES("InitializeProgramData=END")
    End Sub

    '===========================================================================
    Sub SetProgVersion()
        InOff.ProgramName = "FCS"
        InOff.ProgramVersion = "009"
        InOff.ProgramVersion = "010"
        InOff.ProgramVersion = "011"
        InOff.ProgramVersion = "012"
        InOff.ProgramVersion = "276"
        ' Each assignment to ProgramVersion replaces the previous one, so the value kept is the
        ' form's VERSION, read on this last line.
        InOff.ProgramVersion = My.Forms.FCS_GARREREL.VERSION
    End Sub
    '-------------------------------------------------------------------------------
    Function UserIdx() As PriceIndex

        ' Picks the price column for the current user, with the first matching branch winning.
        ' Users that are not listed get the same column as the last named branch. For one user the
        ' column depends on CURRENCY_CODE: code 1 selects one column and any other code selects
        ' another.
        If IsUser("JALRAREL") Then
            UserIdx = PriceIndex.PREZZO_Jalrarel
        ElseIf IsUser("RENSANEX") Then
            UserIdx = PriceIndex.PREZZO_rensanex
        ElseIf IsUser("FAIR") Then
            UserIdx = PriceIndex.PREZZO_FAIR
        ElseIf IsUser("SYROTOR") Then
            If CURRENCY_CODE = 1 Then
                UserIdx = PriceIndex.PREZZO_rensanex
            Else
                UserIdx = PriceIndex.PREZZO_FAIR
            End If
        ElseIf IsUser("GARREREL") Then
            UserIdx = PriceIndex.PREZZO_SAB
        Else
            UserIdx = PriceIndex.PREZZO_SAB
        End If

    End Function
    '-------------------------------------------------------------------------------
    Sub GiveLangNames()
        Dim I As Integer

        ' Texts_Field_ALT is reset first because several branches below never set it. Those
        ' entries must read 0 rather than a value left over from an earlier call. Index 0 is not
        ' cleared.
        For I = 1 To UBound(Texts_Field_ALT)
            Texts_Field_ALT(I) = 0
        Next

        I = 0
        ' Branch order matters: the first IsUser that matches wins. The users on the first and
        ' third branches also match the later "RENSALIO OEM" list, so they keep their own language
        ' tables only because they are tested first.
        If IsUser("CYBETEC") Then
            I = I + 1 : Texts_Field(I) = 53 : LangNamesShown(I) = "English" : LangNamesCode(I) = "EN" : Texts_Field_ALT(I) = 1
        ElseIf IsUser("SYROTOR") Then
            I = I + 1 : Texts_Field(I) = 65 : LangNamesShown(I) = "German" : LangNamesCode(I) = "EN" : Texts_Field_ALT(I) = 3
        ElseIf IsUser("ZENVORO") Then
            I = I + 1 : Texts_Field(I) = 54 : LangNamesShown(I) = "English" : LangNamesCode(I) = "EN" : Texts_Field_ALT(I) = 1
            I = I + 1 : Texts_Field(I) = 55 : LangNamesShown(I) = "French" : LangNamesCode(I) = "FR" : Texts_Field_ALT(I) = 4
            I = I + 1 : Texts_Field(I) = 56 : LangNamesShown(I) = "German" : LangNamesCode(I) = "GE" : Texts_Field_ALT(I) = 3
        ElseIf IsUser("ZENROBEX") Then
            I = I + 1 : Texts_Field(I) = 58 : LangNamesShown(I) = "Italian" : LangNamesCode(I) = "IT" : Texts_Field_ALT(I) = 2
            I = I + 1 : Texts_Field(I) = 57 : LangNamesShown(I) = "English" : LangNamesCode(I) = "EN" : Texts_Field_ALT(I) = 1
            I = I + 1 : Texts_Field(I) = 59 : LangNamesShown(I) = "German" : LangNamesCode(I) = "GE" : Texts_Field_ALT(I) = 3
            I = I + 1 : Texts_Field(I) = 60 : LangNamesShown(I) = "French" : LangNamesCode(I) = "FR" : Texts_Field_ALT(I) = 4
        ElseIf IsUser("MILAZO") Then
            I = I + 1 : Texts_Field(I) = 63 : LangNamesShown(I) = "German" : LangNamesCode(I) = "GE" : Texts_Field_ALT(I) = 3
            I = I + 1 : Texts_Field(I) = 62 : LangNamesShown(I) = "Italian" : LangNamesCode(I) = "IT" : Texts_Field_ALT(I) = 2
            I = I + 1 : Texts_Field(I) = 61 : LangNamesShown(I) = "English" : LangNamesCode(I) = "EN" : Texts_Field_ALT(I) = 1
            I = I + 1 : Texts_Field(I) = 64 : LangNamesShown(I) = "French" : LangNamesCode(I) = "FR" : Texts_Field_ALT(I) = 4
        ElseIf IsUser("RENSALIO OEM") Then
            I = I + 1 : Texts_Field(I) = 21 : LangNamesShown(I) = "Italian" : LangNamesCode(I) = "IT" : Texts_Field_ALT(I) = 2
            I = I + 1 : Texts_Field(I) = 20 : LangNamesShown(I) = "English" : LangNamesCode(I) = "EN" : Texts_Field_ALT(I) = 1
            I = I + 1 : Texts_Field(I) = 22 : LangNamesShown(I) = "Spanish" : LangNamesCode(I) = "ES" : Texts_Field_ALT(I) = 5
            I = I + 1 : Texts_Field(I) = 23 : LangNamesShown(I) = "German" : LangNamesCode(I) = "GE" : Texts_Field_ALT(I) = 3
            I = I + 1 : Texts_Field(I) = 24 : LangNamesShown(I) = "French" : LangNamesCode(I) = "FR" : Texts_Field_ALT(I) = 4
            I = I + 1 : Texts_Field(I) = 25 : LangNamesShown(I) = "Portug" : LangNamesCode(I) = "PO" : Texts_Field_ALT(I) = 6
            I = I + 1 : Texts_Field(I) = 26 : LangNamesShown(I) = "Russian" : LangNamesCode(I) = "RU" : Texts_Field_ALT(I) = 1
        ElseIf IsUser("MTA") Then
            I = I + 1 : Texts_Field(I) = 48 : LangNamesShown(I) = "Italian" : LangNamesCode(I) = "IT" : Texts_Field_ALT(I) = 2
            I = I + 1 : Texts_Field(I) = 47 : LangNamesShown(I) = "English" : LangNamesCode(I) = "EN" : Texts_Field_ALT(I) = 1
            I = I + 1 : Texts_Field(I) = 49 : LangNamesShown(I) = "German" : LangNamesCode(I) = "GE" : Texts_Field_ALT(I) = 3
            I = I + 1 : Texts_Field(I) = 50 : LangNamesShown(I) = "French" : LangNamesCode(I) = "FR" : Texts_Field_ALT(I) = 4
        ElseIf IsUser("FAIR") Then
            I = I + 1 : Texts_Field(I) = 27 : LangNamesShown(I) = "French" : LangNamesCode(I) = "FR" : Texts_Field_ALT(I) = 4
            I = I + 1 : Texts_Field(I) = 28 : LangNamesShown(I) = "English" : LangNamesCode(I) = "EN" : Texts_Field_ALT(I) = 1
            I = I + 1 : Texts_Field(I) = 29 : LangNamesShown(I) = "Portug" : LangNamesCode(I) = "PO" : Texts_Field_ALT(I) = 6
        ElseIf IsUser("WELNOTIA") Then
            I = I + 1 : Texts_Field(I) = 52 : LangNamesShown(I) = "German" : LangNamesCode(I) = "GE" : Texts_Field_ALT(I) = 3
            I = I + 1 : Texts_Field(I) = 51 : LangNamesShown(I) = "English" : LangNamesCode(I) = "EN" : Texts_Field_ALT(I) = 1
        ElseIf IsUser("QUAVEVEL") Then
            I = I + 1 : Texts_Field(I) = 30 : LangNamesShown(I) = "English" : LangNamesCode(I) = "EN" : Texts_Field_ALT(I) = 1
        ElseIf IsUser("RENSANEX") Then
            I = I + 1 : Texts_Field(I) = 5 : LangNamesShown(I) = "Spanish" : LangNamesCode(I) = "ES"
            I = I + 1 : Texts_Field(I) = 6 : LangNamesShown(I) = "Portug" : LangNamesCode(I) = "PO"
            I = I + 1 : Texts_Field(I) = 12 : LangNamesShown(I) = "French" : LangNamesCode(I) = "FR"
            I = I + 1 : Texts_Field(I) = 11 : LangNamesShown(I) = "English" : LangNamesCode(I) = "EN"
        ElseIf IsUser("SYTANIX") Then
            I = I + 1 : Texts_Field(I) = 39 : LangNamesShown(I) = "English" : LangNamesCode(I) = "EN" : Texts_Field_ALT(I) = 1
            I = I + 1 : Texts_Field(I) = 40 : LangNamesShown(I) = "Italian" : LangNamesCode(I) = "IT" : Texts_Field_ALT(I) = 2
            I = I + 1 : Texts_Field(I) = 41 : LangNamesShown(I) = "French" : LangNamesCode(I) = "FR" : Texts_Field_ALT(I) = 4
            I = I + 1 : Texts_Field(I) = 42 : LangNamesShown(I) = "Spanish" : LangNamesCode(I) = "ES" : Texts_Field_ALT(I) = 5
            I = I + 1 : Texts_Field(I) = 43 : LangNamesShown(I) = "German" : LangNamesCode(I) = "GE" : Texts_Field_ALT(I) = 3
            I = I + 1 : Texts_Field(I) = 44 : LangNamesShown(I) = "Dutch" : LangNamesCode(I) = "NL" : Texts_Field_ALT(I) = 1
        ElseIf IsUser("CARRIER") Then
            I = I + 1 : Texts_Field(I) = 66 : LangNamesShown(I) = "English" : LangNamesCode(I) = "EN" : Texts_Field_ALT(I) = 1
            I = I + 1 : Texts_Field(I) = 67 : LangNamesShown(I) = "Italian" : LangNamesCode(I) = "IT" : Texts_Field_ALT(I) = 2
            I = I + 1 : Texts_Field(I) = 68 : LangNamesShown(I) = "German" : LangNamesCode(I) = "GE" : Texts_Field_ALT(I) = 3
            I = I + 1 : Texts_Field(I) = 69 : LangNamesShown(I) = "French" : LangNamesCode(I) = "FR" : Texts_Field_ALT(I) = 4
            I = I + 1 : Texts_Field(I) = 70 : LangNamesShown(I) = "Spanish" : LangNamesCode(I) = "ES" : Texts_Field_ALT(I) = 5
        ElseIf IsUser("ROVER") Then
            I = I + 1 : Texts_Field(I) = 19 : LangNamesShown(I) = "English" : LangNamesCode(I) = "EN"
        ElseIf IsUser("TALTAVIO") Then
            I = I + 1 : Texts_Field(I) = 1 : LangNamesShown(I) = "English" : LangNamesCode(I) = "EN"
        ElseIf IsUser("GARREREL") Then
            ' For this user the list depends on PROGRAM_SUBTYPE. The "FRANCE" subtype gets a
            ' single French entry, and every other subtype gets ten entries.
            If PROGRAM_SUBTYPE = "FRANCE" Then
                I = I + 1 : Texts_Field(I) = 4 : LangNamesShown(I) = "French" : LangNamesCode(I) = "FR"
            Else
                I = I + 1 : Texts_Field(I) = 2 : LangNamesShown(I) = "Italian" : LangNamesCode(I) = "IT"
                I = I + 1 : Texts_Field(I) = 1 : LangNamesShown(I) = "English" : LangNamesCode(I) = "EN"
                I = I + 1 : Texts_Field(I) = 3 : LangNamesShown(I) = "German" : LangNamesCode(I) = "GE"
                I = I + 1 : Texts_Field(I) = 4 : LangNamesShown(I) = "French" : LangNamesCode(I) = "FR"
                I = I + 1 : Texts_Field(I) = 8 : LangNamesShown(I) = "Serb" : LangNamesCode(I) = "SE"
                I = I + 1 : Texts_Field(I) = 5 : LangNamesShown(I) = "Spanish" : LangNamesCode(I) = "ES"
                I = I + 1 : Texts_Field(I) = 6 : LangNamesShown(I) = "Portug" : LangNamesCode(I) = "PO"
                I = I + 1 : Texts_Field(I) = 7 : LangNamesShown(I) = "Polish" : LangNamesCode(I) = "PL"
                I = I + 1 : Texts_Field(I) = 9 : LangNamesShown(I) = "CZECH" : LangNamesCode(I) = "CZ"
                I = I + 1 : Texts_Field(I) = 10 : LangNamesShown(I) = "Russian" : LangNamesCode(I) = "RU"
            End If
        ElseIf IsUser("MELREMEX") Then
            I = I + 1 : Texts_Field(I) = 31 : LangNamesShown(I) = "English" : LangNamesCode(I) = "EN" : Texts_Field_ALT(I) = 1
            I = I + 1 : Texts_Field(I) = 32 : LangNamesShown(I) = "Italian" : LangNamesCode(I) = "IT" : Texts_Field_ALT(I) = 2
            I = I + 1 : Texts_Field(I) = 33 : LangNamesShown(I) = "German" : LangNamesCode(I) = "GE" : Texts_Field_ALT(I) = 3
            I = I + 1 : Texts_Field(I) = 34 : LangNamesShown(I) = "French" : LangNamesCode(I) = "FR" : Texts_Field_ALT(I) = 4
            I = I + 1 : Texts_Field(I) = 35 : LangNamesShown(I) = "Spanish" : LangNamesCode(I) = "ES" : Texts_Field_ALT(I) = 5
            I = I + 1 : Texts_Field(I) = 36 : LangNamesShown(I) = "Polish" : LangNamesCode(I) = "PL" : Texts_Field_ALT(I) = 7
            I = I + 1 : Texts_Field(I) = 37 : LangNamesShown(I) = "Portug" : LangNamesCode(I) = "PO" : Texts_Field_ALT(I) = 6
            I = I + 1 : Texts_Field(I) = 38 : LangNamesShown(I) = "Russian" : LangNamesCode(I) = "RU" : Texts_Field_ALT(I) = 10
        ElseIf IsUser("DRAVIRIA") Then
            I = I + 1 : Texts_Field(I) = 71 : LangNamesShown(I) = "English" : LangNamesCode(I) = "EN" : Texts_Field_ALT(I) = 1
            '============================================================================================================
        ElseIf IsUser("JALRAREL") Then
            I = I + 1 : Texts_Field(I) = 13 : LangNamesShown(I) = "Italian" : LangNamesCode(I) = "IT" : Texts_Field_ALT(I) = 2
            I = I + 1 : Texts_Field(I) = 14 : LangNamesShown(I) = "English" : LangNamesCode(I) = "EN" : Texts_Field_ALT(I) = 1
            I = I + 1 : Texts_Field(I) = 15 : LangNamesShown(I) = "Russian" : LangNamesCode(I) = "RU"
            I = I + 1 : Texts_Field(I) = 16 : LangNamesShown(I) = "French" : LangNamesCode(I) = "FR" : Texts_Field_ALT(I) = 4
            I = I + 1 : Texts_Field(I) = 17 : LangNamesShown(I) = "Spanish" : LangNamesCode(I) = "ES" : Texts_Field_ALT(I) = 5
            I = I + 1 : Texts_Field(I) = 18 : LangNamesShown(I) = "German" : LangNamesCode(I) = "GE" : Texts_Field_ALT(I) = 3
        ElseIf IsUser("GARRINIX") Then
            I = I + 1 : Texts_Field(I) = 45 : LangNamesShown(I) = "English" : LangNamesCode(I) = "EN" : Texts_Field_ALT(I) = 1
            I = I + 1 : Texts_Field(I) = 46 : LangNamesShown(I) = "Russian" : LangNamesCode(I) = "RU" : Texts_Field_ALT(I) = 1
        End If
        NumOfLangNames = I

    End Sub
    '-------------------------------------------------------------------------------
    Public Function ThereIsModelByCoil(ByVal CoilType As Short) As Boolean
        Dim i As Short

        ' Linear search over the slots filled by the last GiveThisSizeModels call. Only the first
        ' ThisSizeNumberOfModels entries are checked, so the result is False when that count is 0.
        For i = 1 To ThisSizeNumberOfModels
            If CoilType = ThisSizeCoilTypes(i) Then
                ThereIsModelByCoil = True
                Exit Function
            End If
        Next i
        ThereIsModelByCoil = False
    End Function
    '-------------------------------------------------------------------------------
    Public Sub GiveThisSizeModels(ByVal size_idx As Short)
        ' Fills ThisSizeModels, ThisSizeCoilTypes and the two class arrays for one size, and puts
        ' the joined name in EachSizeAllModelsName(size_idx). Each coil slot from 1 to 6 gives a
        ' candidate name. The candidate is refined by RefineSizeName and kept only if its coil
        ' classes fit the position's number of coils. Any exception, such as an index past the end
        ' of a lookup, ends the routine silently with whatever has been filled so far.
        Try
            ' CoilType here is the position's NumOfCoils, not the slot i being examined. It
            ' decides whether an additional coil class is required.
            Dim CoilType As Integer = inp(ActualPos).NumOfCoils
            Dim FanType As Integer = inp(ActualPos).FanType
            Dim Esecuz As Integer = inp(ActualPos).Esecuz
            Dim i As Integer, FuncTyp As Integer = FanType
            Dim s As String, t As String

            ' The six slots are cleared even when size_idx is negative and the routine returns at
            ' once.
            For i = 1 To 6
                ThisSizeModels(i) = ""
                ThisSizeCoilTypes(i) = 0
                ThisSizeMainCoilClasses(i) = 0
                ThisSizeAdditionalCoilClasses(i) = 0
            Next i

            If size_idx < 0 Then Exit Sub
            EachSizeAllModelsName(size_idx) = ""

            ThisSizeNumberOfModels = 0
            For i = 1 To 6
                ' The default candidate is the size name stored for slot i in the fan-type table.
                ' The next two blocks may replace it.
                t = FC(FuncTyp).SZ(size_idx).Nam(i)
                '----------------------------------------------------------------------------------------
                If IsUser("TALTAVIO") AndAlso Not IS_CVP_ECM() Then
                    ' For this user the name comes from the Exec entry instead. For IS_SKECM or
                    ' IS_SKJECM, option Esecuz 2 combined with SK_ECM_VERSION_MB = 2 reads Exec
                    ' entry 3.
                    Dim idx As Object = Esecuz
                    If (IS_SKECM() Or IS_SKJECM()) Then
                        If SK_ECM_VERSION_MB = 2 _
                                And Esecuz = 2 Then
                            idx = 3
                        End If
                    End If
                    t = Exec(idx).MODEL(CoilType, size_idx, FanType)
                End If

                '----------------------------------------------------------------------------------------
                If ATLAS_PROGRAM_VERSION Then
                    ' ATLAS naming builds a two-part number from fixed arrays: a size code chosen
                    ' by size_idx and a slot code chosen by i. Example: IS_EXPORT with size_idx 2
                    ' gives "42" for slot 1, "44" for slot 3 and "40" for slots 4 to 6. A size_idx
                    ' past the end of the array raises an exception, which the Catch absorbs.
                    If IS_EXPORT() Then
                        t = ({0, 2, 4, 6, 9})(size_idx) _
                            & ({0, 2, 3, 4, 0, 0, 0})(i)
                        'ATLAS G3 PLUS EXPORT
                    ElseIf IS_EXPORT_ECM() Then
                        t = ({0, 2, 4, 6})(size_idx) _
                            & ({0, 2, 3, 4, 0, 0, 0})(i)
                    Else
                        ' Other ATLAS fan types simply join the two numbers, so size 3 with slot 2
                        ' gives "32".
                        t = (size_idx) & (i)
                    End If
                End If

                '------------------------------------------------------------------------------------------------
                If t <> "" And t <> "-" Then

                    ' For one user the range part starts empty, so the name is built from the size
                    ' part plus whatever RefineSizeName adds to either part.
                    If IsUser("FAIR") Then
                        s = ""
                    Else
                        s = FC(FuncTyp).Model
                    End If
                    ' s (the range part) and t (the size part) are ByRef, so after this call both
                    ' hold the refined strings used below.
                    RefineSizeName(s, t, size_idx, i)

                    Dim ClassNameOf_Coil_Idx As String = "-"
                    ' The main class uses Fun 2. Only classes 1 and 2 give a label, so a slot with
                    ' any other main class is not added.
                    Dim ThisCoilClass As Short = CoilClassInXLS(FuncTyp, GiveXLS_COIL_IDX(FanType, 2, i))
                    If ThisCoilClass = 1 Then
                        ClassNameOf_Coil_Idx = "Std"
                    End If
                    If ThisCoilClass = 2 Then
                        ClassNameOf_Coil_Idx = "Hi"
                    End If

                    If ClassNameOf_Coil_Idx <> "-" Then 'adding main coil

                        Dim Class2NameOf_Coil_Idx As String = "-"
                        ' The additional class uses Fun 1 on the same slot. Only classes 3 and 4
                        ' count as present.
                        Dim ThisCoilClass2 As Short = CoilClassInXLS(FuncTyp, GiveXLS_COIL_IDX(FanType, 1, i))
                        If ThisCoilClass2 = 3 Then
                            Class2NameOf_Coil_Idx = "Std2"
                        End If
                        If ThisCoilClass2 = 4 Then
                            Class2NameOf_Coil_Idx = "Hi2"
                        End If

                        ' With two coils the slot must have an additional class; with any other
                        ' coil count it must not. Example: a slot with main class 1 and additional
                        ' class 3 is kept for NumOfCoils 2 and skipped for NumOfCoils 1.
                        If CoilType = 2 Then
                            If Class2NameOf_Coil_Idx = "-" Then GoTo NEXT_Coil_Idx1
                        Else
                            If Class2NameOf_Coil_Idx <> "-" Then GoTo NEXT_Coil_Idx1
                        End If

                        'yes main coil or additional heating coil
                        '=======================================
                        ThisSizeNumberOfModels += 1
                        ThisSizeMainCoilClasses(ThisSizeNumberOfModels) = ThisCoilClass
                        If CoilType = 2 Then
                            ThisSizeAdditionalCoilClasses(ThisSizeNumberOfModels) = ThisCoilClass2
                        End If

                        ' The range and size parts are joined without a space for the listed users
                        ' and for ATLAS, and with one space otherwise.
                        If IS_SKJECM() And IsUser("JALRAREL") Then
                            t = s & t
                        ElseIf ATLAS_PROGRAM_VERSION Or IsUser("WELNOTIA QUAVEVEL MTA GARRINIX") Then
                            t = s & t
                        Else
                            t = s & " " & t
                        End If
                        ThisSizeModels(ThisSizeNumberOfModels) = t
                        ThisSizeCoilTypes(ThisSizeNumberOfModels) = i

                    End If
                End If
NEXT_Coil_Idx1:
            Next i
            '=========================================================
            '===========================================================
            If IsUser("TALTAVIO") AndAlso ThisSizeNumberOfModels > 1 Then
                ThisSizeNumberOfModels = 1
            End If
            '============================================================================
            If ThisSizeNumberOfModels > 0 Then
                t = ThisSizeModels(1)
                For i = 2 To ThisSizeNumberOfModels
                    t = t + " & " + ThisSizeModels(i)
                Next i
                EachSizeAllModelsName(size_idx) = t
            End If
        Catch ex As Exception
        End Try
    End Sub
    '-------------------------------------------------------------------------------
    Public Function IsUser(ByVal USERS As String) As Boolean
        ' Both the list and the user name are padded with spaces, so only whole space-separated
        ' entries match. For example, the list "GARREREL MILAZO" matches a user named either
        ' "GARREREL" or "MILAZO", but not a user whose name only contains one of them.
        Dim a As String = " " & USERS & " "
        Dim B As String = " " & PROG_USER & " "

        If a.Contains(B) Then
            IsUser = True
        ElseIf PROG_USER = "CYBETEC" Or PROG_USER = "ZENVORO" Then
            If a.Contains(" OEM ") Then
                IsUser = True
            Else
                IsUser = False
            End If
        Else
            IsUser = False
        End If
    End Function
    '-------------------------------------------------------------------------------
    Public Sub RefineSizeNameQUAVEVEL(ByRef RangeName As String, ByRef SizeName As String)
        Dim p As Short, q As String
        ' Fills placeholder letters in the size name with option digits for some fan types. For
        ' other fan types it appends the first letter of the Exec code to the range name. Both
        ' strings are ByRef and are changed in place.
        Dim FanType As Integer = inp(ActualPos).FanType
        Dim Esecuz As Integer = inp(ActualPos).Esecuz

        ' Fan type 5: X becomes 1 for the two MB options and 0 otherwise, d becomes 1 for the two
        ' ElecRes options, and Y always becomes 0. Example: "20XdY" with SKVERSION_MB_ElecRes
        ' becomes "201dY", then "2011Y", then "20110".
        If FanType = 5 Then
            ' The name is upper-cased before searching, so the search for "X" on the next line is
            ' the one that finds the letter, in either case.
            p = InStr(UCase(SizeName), "x")
            If p < 1 Then p = InStr(UCase(SizeName), "X")
            If p > 0 Then
                q = "0"
                If Esecuz = SKVERSION_MB Then q = "1"
                If Esecuz = SKVERSION_MB_ElecRes Then q = "1"
                ' The Mid statement replaces exactly one character at p, so the name keeps its
                ' length.
                Mid(SizeName, p) = q
            End If
            '---------------------------------------------------
            p = InStr(SizeName, "d")
            ' The d search is case-sensitive on the original name, unlike the X and Y searches.
            If p > 0 Then
                q = "0"
                If Esecuz = SKVERSION_ElecRes Then q = "1"
                If Esecuz = SKVERSION_MB_ElecRes Then q = "1"
                Mid(SizeName, p) = q
            End If
            '---------------------------------------------------
            p = InStr(UCase(SizeName), "y")
            If p < 1 Then p = InStr(UCase(SizeName), "Y")
            If p > 0 Then
                Mid(SizeName, p) = "0"

            End If
        ElseIf FanType = 13 Then     'SKECM
            ' Fan type 13 follows the same pattern with its own digits. X becomes 1 only for
            ' SK_ECM_VERSION_MB, d is always 0, and Y becomes 2 for SK_ECM_VERSION_MB and 0
            ' otherwise.
            p = InStr(UCase(SizeName), "x")
            If p < 1 Then p = InStr(UCase(SizeName), "X")
            If p > 0 Then
                q = "0"
                If Esecuz = SK_ECM_VERSION_MB Then q = "1"
                Mid(SizeName, p) = q
            End If
            '---------------------------------------------------
            p = InStr(SizeName, "d")
            If p > 0 Then
                Mid(SizeName, p) = "0"
            End If
            '---------------------------------------------------
            p = InStr(UCase(SizeName), "y")
            If p < 1 Then p = InStr(UCase(SizeName), "Y")
            If p > 0 Then
                q = "0"
                If Esecuz = SK_ECM_VERSION_MB Then q = "2"
                Mid(SizeName, p) = q
            End If

        ElseIf FanType = 4 Then 'CRSO
        ElseIf FanType = 12 Then 'MT
        ElseIf FanType = 6 Then 'CCN
        ElseIf FanType = 9 Or FanType = 10 Or FanType = 11 Then
            ' For fan types 9, 10 and 11 the last character of the size name is replaced by 5, so
            ' "123" becomes "125". Fan type 10 also gets the Exec code letter on the range.
            p = Len(SizeName)
            Mid(SizeName, p) = "5"
            If FanType = 10 Then
                RangeName = RangeName + Left(Exec(Esecuz).Code, 1)
            End If
        Else
            ' Any fan type not listed gets the first character of Exec(Esecuz).Code appended to
            ' the range. Fan types 4, 12 and 6 are left unchanged.
            RangeName = RangeName + Left(Exec(Esecuz).Code, 1)
        End If

    End Sub
    '-------------------------------------------------------------------------------
    Public Sub RefineSizeNameSK(ByRef RangeName As String, ByRef SizeName As String _
                                , ByVal FanType As Integer)
        Dim s As String
        ' Adds the SK option codes to the range and size names, with rules that differ by user.
        ' Only the first branch and the general path reach the final SKCode suffix at the end; the
        ' user branches in between exit early.
        Dim Esecuz As Integer = inp(ActualPos).Esecuz


        ' For the users in this two-name list, IS_SKJECM with the first name sets a fixed range
        ' and prefixes the size. It adds -MP when the board version is above 0 and -E when the
        ' electric resistance is above 0. IS_SK appends the Exec SK code to the range. Any other
        ' fan type overwrites the fourth range character with the first character of the code.
        If IsUser("JALRAREL DRAVIRIA") Then
            If IsUser("JALRAREL") And IS_SKJECM() Then
                Dim SK_Version_MB As Integer = inp(ActualPos).SK_Version_MB
                Dim SK_Version_Eectric_Res As Short = inp(ActualPos).SK_Version_Eectric_Res

                RangeName = "YHK"
                SizeName = "-ECM " & SizeName
                If SK_Version_MB > 0 Then
                    RangeName = RangeName + "-MP"
                End If
                If SK_Version_Eectric_Res > 0 Then
                    SizeName = SizeName + "-E"
                End If
            ElseIf IS_SK() Then
                s = Exec(Esecuz).SKCode0JALRAREL
                If s <> "" Then
                    RangeName &= s
                End If
            Else
                s = Exec(Esecuz).SK_ECMCode0JALRAREL
                If s <> "" Then
                    Mid(RangeName, 4, 1) = s
                End If
            End If
        Else

            ' The next three user branches each build the size name their own way and return
            ' without the final suffix.
            If IsUser("MTA") Then
                If IS_SK() Then
                    SizeName = " " & SizeName & Exec(Esecuz).SKCode
                Else
                    SizeName = " " & SizeName & Exec(Esecuz).SK_ECMCode
                End If
                Exit Sub
            End If

            If IsUser("FAIR") Then
                If IS_SK() Then
                    SizeName = Exec(Esecuz).SKCode0FAIR & " " & SizeName
                Else
                    SizeName = Exec(Esecuz).SK_ECMCode0FAIR & " " & SizeName
                End If
                Exit Sub
            End If

            If IsUser("GARRINIX") Then
                If IS_SK() Then
                    s = Exec(Esecuz).SKCode0SYVIVIA & Exec(Esecuz).SKCode
                Else
                    s = Exec(Esecuz).SK_ECMCode0SYVIVIA & Exec(Esecuz).SK_ECMCode
                End If
                SizeName = SizeName & s
                Exit Sub
            End If


            ' This user changes only the IS_SK ElecRes option, where each "2T" in the size is
            ' replaced by SKCode0.
            If IsUser("ZENROBEX") Then
                If IS_SK() AndAlso Esecuz = SKVERSION_ElecRes Then
                    SizeName = SizeName.Replace("2T", Exec(Esecuz).SKCode0)
                End If

                Exit Sub
            End If

            ' General path. For IS_SKJECM and IS_SKECM, the range code comes from Exec entry 3
            ' when a board version is set. The size gains "-" plus Exec entry 2's SK code when an
            ' electric resistance is set. Other SK types use the Exec entry of the current option.
            s = ""
            If IS_SKJECM() Or IS_SKECM() Then
                Dim SK_Version_MB As Integer = inp(ActualPos).SK_Version_MB
                Dim SK_Version_Eectric_Res As Short = inp(ActualPos).SK_Version_Eectric_Res
                If SK_Version_MB > 0 Then
                    s = Exec(3).SKCode0
                End If
                If SK_Version_Eectric_Res > 0 Then
                    SizeName = SizeName & "-" & Exec(2).SKCode
                End If
            ElseIf IS_SK() Then
                s = Exec(Esecuz).SKCode0
            Else
                s = Exec(Esecuz).SK_ECMCode0
            End If

            ' A non-empty code is added to the range after a hyphen. An empty code leaves the
            ' range as it was.
            If s <> "" Then
                RangeName = RangeName + "-" + s
            End If
        End If

        ' Final suffix, for IS_SK only: size "200" with SKCode "E" becomes "200-E".
        If IS_SK() AndAlso Exec(Esecuz).SKCode <> "" Then
            SizeName = SizeName + "-" + Exec(Esecuz).SKCode
        End If

    End Sub

    '-------------------------------------------------------------------------------
    Public Sub RefineSizeName(ByRef RangeName As String, ByRef SizeName As String _
                              , ByVal size_idx As Integer, ByVal Local_CoilType As Integer)

        Try
            ' Turns the range and size names into the final model naming for the current user and
            ' fan type. Several users get the whole model code from lookup tables, returned in
            ' RangeName with SizeName emptied. Other users get suffixes and placeholder
            ' replacements. Any exception is caught and ignored, so both ByRef strings keep
            ' whatever was set before the failure.
            Dim AdditionalCODE As String = ""
            Dim AdditionalCODE2 As String = ""
            Dim p As Short
            Dim q As String

            ' CoilType is the position's NumOfCoils, while Local_CoilType is the slot being named
            ' and is what the lookup tables use.
            Dim FanType As Integer = inp(ActualPos).FanType
            Dim CoilType As Integer = inp(ActualPos).NumOfCoils
            Dim Esecuz As Integer = inp(ActualPos).Esecuz

            ' This user's name comes whole from the Exec entry, chosen as in GiveThisSizeModels,
            ' and the size part is cleared.
            If IsUser("TALTAVIO") And Not IS_CVP_ECM() Then
                Dim idx As Object = Esecuz
                If (IS_SKECM() Or IS_SKJECM()) Then
                    If SK_ECM_VERSION_MB = 2 _
                            And Esecuz = 2 Then
                        idx = 3
                    End If
                End If
                RangeName = Exec(idx).MODEL(CoilType, size_idx, FanType)
                SizeName = ""
                Exit Sub
            End If


            ' For this user each fan-type family reads a full code from its own table. Most
            ' lookups pass size_idx - 1 and Local_CoilType - 1, but the SK table takes size_idx
            ' unshifted. If no family matches, AdditionalCODE stays empty and the range becomes
            ' empty.
            If IsUser("MELREMEX") Then
                If IS_CRSO() Or IS_CRS_ECM() Then
                    Dim CRS_Version As Integer
                    Dim F As Integer = inp(ActualPos).Filter
                    Dim Connection_Side As Integer = inp(ActualPos).Connection_Side
                    If IS_CRSO() Then
                        CRS_Version = 0
                    Else
                        CRS_Version = 1
                    End If

                    AdditionalCODE = MELREMEX_CRS_MODELS(CRS_Version, size_idx - 1, Local_CoilType - 1, F _
                                                      , Connection_Side)
                End If
                If IS_CRSL() Or IS_CRSL_ECM() Then
                    Dim CRSL_Version As Integer
                    ' Unlike the lookup just above, filter and connection side are reduced to 0 or
                    ' 1 here, and any positive value counts as 1.
                    Dim F As Integer = IIf(inp(ActualPos).Filter > 0, 1, 0)
                    Dim Connection_Side As Integer = IIf(inp(ActualPos).Connection_Side > 0, 1, 0)
                    If IS_CRSL() Then
                        CRSL_Version = 0
                    Else
                        CRSL_Version = 1
                    End If

                    AdditionalCODE = MELREMEX_CRSL_MODELS(CRSL_Version, size_idx - 1, Local_CoilType - 1, F _
                                                      , Connection_Side)

                End If

                If IS_CVP() Or IS_CVP_ECM() Then
                    ' The CVP families have a model only in slot 1. Other slots get "-", which
                    ' callers treat as no model.
                    If Local_CoilType = 1 Then
                        Dim Version As Integer = IIf(IS_CVP(), 0, 1)
                        Dim Esecuz_ As Short = inp(ActualPos).Esecuz
                        ' Esecuz is a sum of option bits: heater 1, remote 2, board 4, two-way
                        ' valve 8, three-way valve 16, from Set_Base_Values_For_CVP_Version. X is
                        ' 1 for remote or 2 for board, and the board wins when both are set. Z is
                        ' 1 for two-way or 2 for three-way, and three-way wins. Example: Esecuz 10
                        ' = 2 + 8 gives X = 1, Y = 0, Z = 1.
                        Dim X As Integer = 0
                        If Esecuz_ And CVP_CodeOf(CVP_indexof_RemoteControl) Then X = 1
                        If Esecuz_ And CVP_CodeOf(CVP_indexof_MBelectronicBoard) Then X = 2
                        Dim Y As Integer = IIf(Esecuz_ And CVP_CodeOf(CVP_indexof_ElectricHeater), 1, 0)
                        Dim Z As Integer = 0
                        If Esecuz_ And CVP_CodeOf(CVP_indexof_TwoWayValve) Then Z = 1
                        If Esecuz_ And CVP_CodeOf(CVP_indexof_ThreeWayValve) Then Z = 2
                        AdditionalCODE = MELREMEX_CVP_MODELS(Version, size_idx - 1, Z, X, Y)
                    Else
                        AdditionalCODE = "-"
                    End If
                End If

                If IS_CFF_ECM() Then
                    If Local_CoilType = 1 Then
                        Dim MELREMEX_CFF_VERSION As Integer = 0
                        Dim CFF_VALVE As Integer = 0
                        Dim CFF_TOUCH_ECO As Integer = 0
                        Dim CFF_POSITION As Integer = 0
                        ' The decoding call fills the four ByRef selectors from the current
                        ' options before the table lookup.
                        DECODE_CFF_MELREMEX_ESECUZ(MELREMEX_CFF_VERSION, CFF_VALVE, CFF_TOUCH_ECO, CFF_POSITION)
                        AdditionalCODE = MELREMEX_CFF_MODELS(MELREMEX_CFF_VERSION, size_idx - 1, CFF_VALVE, CFF_TOUCH_ECO, CFF_POSITION)
                    Else
                        AdditionalCODE = "-"
                    End If
                End If

                If IS_CCN() Or IS_CCN_ECM() Then
                    Dim CCN_Version As Integer
                    Dim F As Integer = inp(ActualPos).Filter
                    Dim Connection_Side As Integer = inp(ActualPos).Connection_Side
                    If IS_CCN() Then
                        CCN_Version = 0
                    Else
                        CCN_Version = 1
                    End If
                    Dim Height As Integer = inp(ActualPos).Height
                    Dim SpeedRange As Integer = inp(ActualPos).SpeedRange
                    AdditionalCODE = MELREMEX_CCN_MODELS(CCN_Version, size_idx - 1, Local_CoilType - 1, F, Height, SpeedRange _
                                                      , Connection_Side)
                End If

                If IS_SK() Or IS_SKECM() Then
                    Dim SK_Type As Integer = IIf(IS_SK(), 0, 1)
                    Dim SK_Version_MB As Integer = inp(ActualPos).SK_Version_MB
                    Dim SK_Version_Eectric_Res As Integer = inp(ActualPos).SK_Version_Eectric_Res
                    ' Slots above 4 have no SK code in these tables and get "-".
                    If Local_CoilType > 4 Then
                        AdditionalCODE = "-"
                    Else
                        AdditionalCODE = MELREMEX_SK_MODELS(size_idx, Local_CoilType - 1, SK_Type, SK_Version_MB, SK_Version_Eectric_Res)
                    End If
                End If
                If IS_SKJECM() Then
                    Dim SK_Version_MB As Integer = inp(ActualPos).SK_Version_MB
                    Dim SK_Version_Eectric_Res As Integer = inp(ActualPos).SK_Version_Eectric_Res
                    If Local_CoilType > 4 Then
                        AdditionalCODE = "-"
                    Else
                        AdditionalCODE = MELREMEX_SKJ_MODELS(size_idx - 1, Local_CoilType - 1, SK_Version_MB, SK_Version_Eectric_Res)
                    End If
                End If
                If IS_MTL() Then
                    Dim Connection_Side As Integer = inp(ActualPos).Connection_Side
                    AdditionalCODE = MELREMEX_MT_MODELS(size_idx - 1, Local_CoilType - 1, Connection_Side)
                End If

                If IS_MTL_ECM() Then
                    Dim Connection_Side As Integer = inp(ActualPos).Connection_Side
                    AdditionalCODE = MELREMEX_MTLECM_MODELS(size_idx - 1, Local_CoilType - 1, Connection_Side)
                End If

                If IS_CRC() Or IS_CRC_ECM() Then
                    ' The CRC lookups use Esecuz - 1 as the range index and Filter - 2 as the
                    ' version. Example: Esecuz 1 and Filter 3 give 0 and 1.
                    Dim RangeOrderIdx As Integer = inp(ActualPos).Esecuz - 1
                    Dim CRC_Version As Integer = inp(ActualPos).Filter - 2
                    Dim Connection_Side As Integer = inp(ActualPos).Connection_Side
                    Dim SpeedRange As Integer = inp(ActualPos).SpeedRange
                    If IS_CRC() Then
                        AdditionalCODE = MELREMEX_CRC_MODELS(RangeOrderIdx, size_idx - 1, Local_CoilType - 1 _
                                                          , CRC_Version, Connection_Side, SpeedRange)
                    End If
                    If IS_CRC_ECM() Then
                        AdditionalCODE = MELREMEX_CRC_ECM_MODELS(RangeOrderIdx, size_idx - 1, Local_CoilType - 1 _
                                                              , CRC_Version, Connection_Side)
                    End If
                End If

                ' The table code becomes the whole name. SizeName is emptied so that callers
                ' joining range and size add nothing.
                RangeName = AdditionalCODE
                SizeName = ""
                Exit Sub
            End If


            ' Same table approach for another user, with its own tables. The CRSL lookup covers
            ' only slots 1 to 5 and shows any error in a message box instead of falling to the
            ' outer Catch. A family with no match leaves the range empty.
            If IsUser("JALRAREL") Then

                Dim RangeOrderIdx As Integer = inp(ActualPos).Esecuz - 1

                If IS_CRC() Then
                    AdditionalCODE = JALRAREL_CRC_MODELS(RangeOrderIdx, size_idx - 1, Local_CoilType - 1)
                End If
                If IS_CRC_ECM() Then
                    AdditionalCODE = JALRAREL_CRC_ECM_MODELS(RangeOrderIdx, size_idx - 1, Local_CoilType - 1)
                End If

                If IS_CCN() Then
                    AdditionalCODE = JALRAREL_CCN_MODELS(size_idx - 1, Local_CoilType - 1)
                End If
                If IS_CCN_ECM() Then
                    AdditionalCODE = JALRAREL_CCN_ECM_MODELS(size_idx - 1, Local_CoilType - 1)
                End If
                If IS_SK() Or IS_SKECM() Then
                    AdditionalCODE = JALRAREL_SK_MODELS(size_idx, Local_CoilType - 1, RangeOrderIdx _
                                    , IIf(IS_SK(), 0, 1))
                End If
                If IS_SKJECM() Then
                    AdditionalCODE = JALRAREL_SKJ_MODELS(size_idx - 1, Local_CoilType - 1, RangeOrderIdx)
                End If
                If IS_CRSL() Or IS_CRSL_ECM() Then
                    Try
                        If (Local_CoilType <= 5) Then
                            AdditionalCODE = JALRAREL_CRSL_MODELS(IIf(IS_CRSL(), 0, 1) _
                                        , size_idx - 1, Local_CoilType - 1)
                        End If
                    Catch ex As Exception
                        MsgBox(ex.ToString)
                    End Try
                End If
                If IS_MTL() Or IS_MTL_ECM() Then
                    AdditionalCODE = JALRAREL_MT_MODELS(IIf(IS_MTL(), 0, 1) _
                                    , size_idx - 1, Local_CoilType - 1)
                End If
                If IS_CVP() Or IS_CVP_ECM() Then
                    If Local_CoilType = 1 Then
                        Dim Version As Integer = IIf(IS_CVP(), 0, 1)
                        Dim Esecuz_ As Short = inp(ActualPos).Esecuz
                        Dim X As Integer = 0
                        If Esecuz_ And CVP_CodeOf(CVP_indexof_RemoteControl) Then X = 1
                        If Esecuz_ And CVP_CodeOf(CVP_indexof_MBelectronicBoard) Then X = 2
                        Dim Y As Integer = IIf(Esecuz_ And CVP_CodeOf(CVP_indexof_ElectricHeater), 1, 0)
                        Dim Z As Integer = 0
                        If Esecuz_ And CVP_CodeOf(CVP_indexof_TwoWayValve) Then Z = 1
                        If Esecuz_ And CVP_CodeOf(CVP_indexof_ThreeWayValve) Then Z = 2
                        AdditionalCODE = JALRAREL_CVP_MODELS(Version, size_idx - 1, Z, X, Y)
                    Else
                        AdditionalCODE = "-"
                    End If
                End If
                RangeName = AdditionalCODE
                SizeName = ""
                Exit Sub
            End If

            '------------------------------------------------
            If IsUser("WELNOTIA") Then
                If IS_CVP_ECM() Then
                    SizeName = SizeName + " EC"
                End If
                Exit Sub
            End If

            ' For the CVP families each user branch turns the option bits into suffixes, and then
            ' the routine ends, so the CFF step and the later steps never run for CVP.
            If IS_CVP() Or IS_CVP_ECM() Then
                If IsUser("GARRINIX") Then
                    Dim Esecuz_ As Short = Esecuz
                    ' Suffix order is remote or board, then heater, then valve, and remote wins
                    ' over board because of the ElseIf. Example: remote + heater + three-way gives
                    ' the size suffix "REV3".
                    RangeName = RangeName + "-"
                    If Esecuz_ And CVP_CodeOf(CVP_indexof_RemoteControl) Then
                        SizeName = SizeName & "R"
                    ElseIf Esecuz_ And CVP_CodeOf(CVP_indexof_MBelectronicBoard) Then
                        SizeName = SizeName & "MB"
                    End If
                    If Esecuz_ And CVP_CodeOf(CVP_indexof_ElectricHeater) Then
                        SizeName = SizeName & "E"
                    End If
                    If Esecuz_ And CVP_CodeOf(CVP_indexof_TwoWayValve) Then
                        SizeName = SizeName & "V2"
                    ElseIf Esecuz_ And CVP_CodeOf(CVP_indexof_ThreeWayValve) Then
                        SizeName = SizeName & "V3"
                    End If
                ElseIf IsUser("QUAVEVEL") Then
                    ' The digit 1 or 5 tells IS_CVP from IS_CVP_ECM, followed by one code for the
                    ' control and valve combination. Example: board + two-way gives "-5", and no
                    ' control with no valve gives "-1".
                    If IS_CVP() Then
                        SizeName = SizeName + "1"
                    Else
                        SizeName = SizeName + "5"
                    End If
                    Dim Esecuz_ As Short = Esecuz
                    If Esecuz_ And CVP_CodeOf(CVP_indexof_RemoteControl) Then
                        If Esecuz_ And CVP_CodeOf(CVP_indexof_TwoWayValve) Then
                            SizeName = SizeName + "-Y"
                        ElseIf Esecuz_ And CVP_CodeOf(CVP_indexof_ThreeWayValve) Then
                            SizeName = SizeName + "-Z"
                        Else
                            SizeName = SizeName + "-X"
                        End If
                    ElseIf Esecuz_ And CVP_CodeOf(CVP_indexof_MBelectronicBoard) Then
                        If Esecuz_ And CVP_CodeOf(CVP_indexof_TwoWayValve) Then
                            SizeName = SizeName + "-5"
                        ElseIf Esecuz_ And CVP_CodeOf(CVP_indexof_ThreeWayValve) Then
                            SizeName = SizeName + "-6"
                        Else
                            SizeName = SizeName + "-4"
                        End If
                    Else
                        If Esecuz_ And CVP_CodeOf(CVP_indexof_TwoWayValve) Then
                            SizeName = SizeName + "-2"
                        ElseIf Esecuz_ And CVP_CodeOf(CVP_indexof_ThreeWayValve) Then
                            SizeName = SizeName + "-3"
                        Else
                            SizeName = SizeName + "-1"
                        End If
                    End If
                ElseIf IsUser("MILAZO") Then
                    Dim Esecuz_ As Short = Esecuz
                    If Esecuz_ And CVP_CodeOf(CVP_indexof_RemoteControl) Then
                        RangeName = RangeName & "-I"
                    ElseIf Esecuz_ And CVP_CodeOf(CVP_indexof_MBelectronicBoard) Then
                        RangeName = RangeName & "-MB"
                    End If
                    If Esecuz_ And CVP_CodeOf(CVP_indexof_ElectricHeater) Then
                        RangeName = RangeName & "-E"
                    End If
                    If Esecuz_ And CVP_CodeOf(CVP_indexof_TwoWayValve) Then
                        RangeName = RangeName & "-2W"
                    ElseIf Esecuz_ And CVP_CodeOf(CVP_indexof_ThreeWayValve) Then
                        RangeName = RangeName & "-3W"
                    End If
                Else
                    ' Default CVP naming. The control code s0 and heater code s1 are joined in one
                    ' order for one user and in the other order for everyone else, and the valve
                    ' code goes last. Example for the default order: remote + heater + two-way
                    ' adds "-T-E-2V" to the range.
                    Dim Esecuz_ As Short = Esecuz
                    Dim s0 As String = ""
                    Dim s1 As String = ""
                    If Esecuz_ And CVP_CodeOf(CVP_indexof_RemoteControl) Then
                        If IsUser("MELREMEX") Then
                            s0 = "-IR"
                        Else
                            s0 = "-T"
                        End If

                    ElseIf Esecuz_ And CVP_CodeOf(CVP_indexof_MBelectronicBoard) Then
                        s0 = "-MB"
                    End If
                    If Esecuz_ And CVP_CodeOf(CVP_indexof_ElectricHeater) Then
                        If IsUser("MELREMEX") Then
                            s1 = "-EH"
                        Else
                            s1 = "-E"
                        End If
                    End If

                    If IsUser("MELREMEX") Then
                        RangeName = RangeName & s1 & s0
                    Else
                        RangeName = RangeName & s0 & s1
                    End If

                    If Esecuz_ And CVP_CodeOf(CVP_indexof_TwoWayValve) Then
                        RangeName = RangeName + "-2V"
                    ElseIf Esecuz_ And CVP_CodeOf(CVP_indexof_ThreeWayValve) Then
                        RangeName = RangeName + "-3V"
                    End If
                End If
                Exit Sub
            End If
            '=====================================================================
            If IS_CFF_ECM() Then
                ' CFF_ECM options: s0 comes from the control option, s1 from the valve and s2 from
                ' the command. In each pair the later test wins when both bits are set, so both
                ' valve bits give "-2V". No Exit follows, so the user rules below still run.
                Dim Esecuz_ As Short = Esecuz
                Dim s0 As String = ""
                Dim s1 As String = ""
                Dim s2 As String = ""

                ' Users matched by IsUser("OEM"), including the two names IsUser adds, get
                ' different labels for the same two options.
                If IsUser("OEM") Then
                    If Esecuz_ And CFF_CodeOf(CFF_indexof_IV) Then
                        s0 = "-NC"
                    End If
                    If Esecuz_ And CFF_CodeOf(CFF_indexof_MV) Then
                        s0 = "-CV"
                    End If
                Else
                    If Esecuz_ And CFF_CodeOf(CFF_indexof_IV) Then
                        s0 = "-IV"
                    End If
                    If Esecuz_ And CFF_CodeOf(CFF_indexof_MV) Then
                        s0 = "-MV"
                    End If
                End If
                If Esecuz_ And CFF_CodeOf(CFF_indexof_ThreeWayValve) Then
                    s1 = "-3V"
                End If
                If Esecuz_ And CFF_CodeOf(CFF_indexof_TwoWayValve) Then
                    s1 = "-2V"
                End If
                If Esecuz_ And CFF_CodeOf(CFF_indexof_Command_TOUCH) Then
                    s2 = "-CB-T"
                End If
                If Esecuz_ And CFF_CodeOf(CFF_indexof_Command_ECO) Then
                    s2 = "-CB-E"
                End If
                RangeName = RangeName & s0 & s1 & s2

            End If

            ' After the CFF step only one of these branches runs. The ATLAS and EXPORT checks and
            ' the general SK path are reached only when no named user matched.
            If IsUser("QUAVEVEL") Then
                RefineSizeNameQUAVEVEL(RangeName, SizeName)
            ElseIf IsUser("MILAZO") Then
                If IS_CRC() Or IS_CRC_ECM() Or IS_CRT() Or IS_CRTECM() Then
                    SizeName = SizeName & " " & Exec(Esecuz).Code
                End If
                If (FanType = 5 Or FanType = 13) Then
                    RefineSizeNameSK(RangeName, SizeName, FanType)
                End If
            ElseIf IsUser("MTA") Then

                ' Fan type 1 wraps the size with the Exec Code in front and Code2 behind.
                If FanType = 1 Then
                    SizeName = Exec(Esecuz).Code + SizeName + Exec(Esecuz).Code2
                End If

                If FanType = 10 Then
                    AdditionalCODE = Exec(Esecuz).Code
                    AdditionalCODE2 = Exec(Esecuz).Code2
                    ' "-I" goes on the trailing code for options up to 2 and on the leading code
                    ' above 2. Example: Esecuz 3 gives Code & "-I" & size & Code2.
                    If Esecuz <= 2 Then AdditionalCODE2 &= "-I"
                    If Esecuz > 2 Then AdditionalCODE &= "-I"
                    SizeName = AdditionalCODE & SizeName & AdditionalCODE2
                End If

                If (FanType = 5 Or FanType = 13) Then
                    RefineSizeNameSK(RangeName, SizeName, FanType)
                End If
            ElseIf IsUser("GARRINIX") Then
                If FanType = 1 Or FanType = 10 Then
                    SizeName = SizeName & Exec(Esecuz).Code
                End If
                If IS_CRR_ECM() Then
                    SizeName = SizeName & "-2" & Exec(Esecuz).CRR_Code
                End If
                If (FanType = 5 Or FanType = 13) Then
                    RefineSizeNameSK(RangeName, SizeName, FanType)
                End If
            ElseIf IsUser("MELREMEX") Then
                ' This user's names are built from letter codes after trimming the size. For SK: S
                ' or E by motor type, then -2P or -4P by coil count, then for option 2 a
                ' size-dependent suffix: size 1 gives -E15, sizes 2 and 3 give -E25, larger sizes
                ' give -E30.
                SizeName = Trim(SizeName)
                If (FanType = 5 Or FanType = 13) Then
                    'S200DT
                    If inp(ActualPos).MotorType = ELECTRICAL_BASE.ELECTRICAL_MOTOR_220 Then
                        RangeName = RangeName + "S"
                    Else
                        RangeName = RangeName + "E"
                    End If

                    If CoilType = 1 Then
                        SizeName = SizeName & "-2P"
                    Else
                        SizeName = SizeName & "-4P"
                    End If

                    If Esecuz = 2 Then
                        If size_idx = 1 Then
                            SizeName = SizeName & "-E15"
                        ElseIf size_idx <= 3 Then
                            SizeName = SizeName & "-E25"
                        Else
                            SizeName = SizeName & "-E30"
                        End If
                    End If
                ElseIf IS_CCN() Or IS_CCN_ECM() Then
                    'CCN-020HS
                    If inp(ActualPos).MotorType = ELECTRICAL_BASE.ELECTRICAL_MOTOR_220 Then
                        RangeName = RangeName + "S"
                    Else
                        RangeName = RangeName + "E"
                    End If


                    ' CCN code: R or X for height, then 3 or X for the filter, then a speed digit.
                    ' The digit is 1 for IS_CCN_ECM, and 2 or 1 for IS_CCN depending on the
                    ' special speed. Example: normal height, G3 filter and IS_CCN_ECM give " size
                    ' X 3 1".
                    If Is_Melremex_Special_Height() Then
                        AdditionalCODE = "R"
                    Else
                        AdditionalCODE = "X"
                    End If

                    If Is_Melremex_G3_Filter() Then
                        AdditionalCODE = AdditionalCODE & " " & "3"
                    Else
                        AdditionalCODE = AdditionalCODE & " " & "X"
                    End If

                    If FanType = 11 Then
                        AdditionalCODE = AdditionalCODE & " " & "1"
                    ElseIf FanType = 6 Then
                        If Is_Melremex_Special_Speed() Then
                            AdditionalCODE = AdditionalCODE & " " & "2"
                        Else
                            AdditionalCODE = AdditionalCODE & " " & "1"
                        End If
                    End If
                    SizeName = " " & SizeName & " " & AdditionalCODE

                ElseIf IS_CRC() Or IS_CRC_ECM() Then
                    Dim s00 As String = ""
                    ' With two coils, the third character of the size is removed and later placed
                    ' after a D. Example: "053" leaves the size "05" and the suffix "D3".
                    If CoilType = 2 Then
                        s00 = Mid(SizeName, 3, 1)
                        SizeName = Left(SizeName, 2)
                    End If

                    ' The return-air side is kept in 1 to 3, and an out-of-range value is reset to
                    ' 1. The property writes inp(ActualPos).Esecuz, so this also changes the
                    ' stored option.
                    If Is_Melremex_RETURN_AIR_SIDE < 1 Or Is_Melremex_RETURN_AIR_SIDE > 3 Then
                        Is_Melremex_RETURN_AIR_SIDE = 1
                    End If
                    ' Side 1, 2 or 3 selects V, C or K, followed by A. Full example: side 1,
                    ' ELECTRICAL_MOTOR_220, size "05", one coil, QualiFun 2, normal speed and G3
                    ' filter give "VAS05AAX*13".
                    AdditionalCODE = Mid("VCK", Is_Melremex_RETURN_AIR_SIDE, 1) & "A"

                    If inp(ActualPos).MotorType = ELECTRICAL_BASE.ELECTRICAL_MOTOR_220 Then
                        AdditionalCODE = AdditionalCODE & "S"
                    Else
                        AdditionalCODE = AdditionalCODE & "E"
                    End If

                    AdditionalCODE = AdditionalCODE & SizeName & "A"

                    If CoilType = 2 Then
                        AdditionalCODE = AdditionalCODE & "D" & s00
                    Else
                        ' QualiFun 2 gives A, 1 gives B, and 3 to 6 give C. Any other value adds
                        ' no letter before the X.
                        If inp(ActualPos).QualiFun = 2 Then
                            AdditionalCODE = AdditionalCODE & "A"
                        ElseIf inp(ActualPos).QualiFun = 1 Then
                            AdditionalCODE = AdditionalCODE & "B"
                        ElseIf inp(ActualPos).QualiFun = 4 Or _
                                inp(ActualPos).QualiFun = 6 Then
                            AdditionalCODE = AdditionalCODE & "C"
                        ElseIf inp(ActualPos).QualiFun = 3 Or _
                                 inp(ActualPos).QualiFun = 5 Then
                            AdditionalCODE = AdditionalCODE & "C"
                        End If

                        AdditionalCODE = AdditionalCODE & "X"
                    End If
                    AdditionalCODE = AdditionalCODE & "*"

                    If Is_Melremex_Special_Speed() Then
                        AdditionalCODE = AdditionalCODE & "2"
                    Else
                        AdditionalCODE = AdditionalCODE & "1"
                    End If

                    ' For the CRC families, Filter 1 gives W, Filter 3 gives 3, and any other
                    ' value gives X.
                    If Is_Melremex_Without_Filter() Then
                        AdditionalCODE = AdditionalCODE & "W"
                    ElseIf Is_Melremex_G3_Filter() Then
                        AdditionalCODE = AdditionalCODE & "3"
                    Else
                        AdditionalCODE = AdditionalCODE & "X"
                    End If

                    SizeName = AdditionalCODE

                ElseIf IS_CRSO() Or IS_CRS_ECM() _
                        Or IS_CRSL() Or IS_CRSL_ECM() Then
                    ' CRS and CRSL code: X only for a single coil, then R or L for the connection
                    ' side, then A or X for the filter. Example: one coil, right side and G3
                    ' filter add "XRA" to the size.
                    If inp(ActualPos).NumOfCoils = 1 Then
                        SizeName = SizeName + "X"
                    End If

                    If Is_Melremex_Connection_Side_Right() Then
                        SizeName = SizeName + "R"
                    Else
                        SizeName = SizeName + "L"
                    End If

                    If Is_Melremex_G3_Filter() Then
                        SizeName = SizeName + "A"
                    Else
                        SizeName = SizeName + "X"
                    End If

                ElseIf IS_MTL_ECM() Or IS_MTL() Then

                    If Is_Melremex_Connection_Side_Right() Then
                        SizeName = SizeName + "R"
                    Else
                        SizeName = SizeName + "L"
                    End If

                End If
            ElseIf IsUser("SYTANIX") Then
                ' Fan types 1 and 10 replace each * in the range with the Exec code. Fan types 5
                ' and 13 replace * in the size with an option code.
                If FanType = 1 Or FanType = 10 Then
                    RangeName = Replace(RangeName, "*", Exec(Esecuz).Code)
                End If
                If FanType = 5 Then
                    p = InStr(UCase(SizeName), "*")
                    If p > 0 Then
                        q = ""
                        ' For fan type 5, Esecuz 1 gives ST, 2 gives EH, 3 gives IR and 4 gives
                        ' IREH. Any other option simply removes the *.
                        If Esecuz = 1 Then q = "ST"
                        If Esecuz = 3 Or Esecuz = 4 Then q = "IR"
                        If Esecuz = 2 Or Esecuz = 4 Then q = q + "EH"

                        SizeName = Replace(SizeName, "*", q)
                    End If
                End If
                If FanType = 13 Then
                    p = InStr(UCase(SizeName), "*")
                    If p > 0 Then
                        q = ""
                        If Esecuz = 1 Then q = "ST"
                        If Esecuz = 2 Then q = "IR"
                        SizeName = Replace(SizeName, "*", q)
                    End If
                End If

            ElseIf IsUser("ZENVORO") Then
                If IS_CCN_ECM() Then
                    ' For IS_CCN_ECM each hyphen in the size becomes " EC-", so "20-4" becomes "20
                    ' EC-4".
                    p = InStr(SizeName, "-")
                    If p > 0 Then
                        SizeName = SizeName.Replace("-", " EC-")
                    End If
                End If
            ElseIf IsUser("FAIR") And (IS_CCN() Or IS_CCN_ECM()) Then
                If Esecuz = 2 Then

                    ' Option 2 appends a fixed size code for sizes 1 to 3. A larger size_idx
                    ' raises an exception, and the outer Catch leaves the size unchanged.
                    Dim ALT_SIZES() As String = {"", "2F350", "2F1150", "2F1400"}
                    SizeName = SizeName & ALT_SIZES(size_idx)
                End If
            ElseIf IS_ATLAS_ECM Then
            ElseIf IS_ATLAS() Then
                ' ATLAS and EXPORT add a speed code to the range: one code for speed 1 and another
                ' for any other speed. The ECM variants add nothing.
                If inp(ActualPos).speed = 1 Then
                    RangeName = RangeName + "46A"
                Else
                    RangeName = RangeName + "68A"
                End If
            ElseIf IS_EXPORT() Then
                If inp(ActualPos).speed = 1 Then
                    RangeName = RangeName + "46C"
                Else
                    RangeName = RangeName + "68C"
                End If
            ElseIf IS_EXPORT_ECM Then
            Else
                ' General path: SK fan types 5, 13 and 22 go through RefineSizeNameSK, and
                ' IS_CRR_ECM appends its Exec CRR code after a space.
                If (FanType = 5 Or FanType = 13 Or FanType = 22) Then
                    RefineSizeNameSK(RangeName, SizeName, FanType)
                ElseIf IS_CRR_ECM() Then
                    SizeName = SizeName + " " + Exec(Esecuz).CRR_Code
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
    '======================================================================================
    Public Sub AddTo_LOG_MESSAGES(ByVal a As String)
    End Sub
    '======================================================================================
    Public Function Set_CHANGE(ByVal x As Single) As Single
        ' For two users, a CHF price is multiplied by RATIO_EUR_CHF. Other users and other
        ' currencies get x back unchanged.
        If IsUser("GARREREL MILAZO") Then
            If CURRENCY_CODE = CURRENCY_IDX.CHF Then x *= RATIO_EUR_CHF
        End If
        Set_CHANGE = x
    End Function
    '======================================================================================
    Public Function SetDecimals(ByVal x As Single) As Single
        ' Rounds a price to cents or to whole units. Adding 0.501 before Int rounds halves up:
        ' 12.345 gives Int(1235.001) / 100 = 12.35, and 12.344 gives 12.34. In whole units, 7.5
        ' gives 8 and 7.4 gives 7.
        If IsUser("MELREMEX") Then
            SetDecimals = Int(x * 100 + 0.501) / 100
        ElseIf IsUser("GARREREL MILAZO") Then
            If CURRENCY_CODE = CURRENCY_IDX.CHF Then
                SetDecimals = Int(x * 100 + 0.501) / 100
            Else
                SetDecimals = Int(x + 0.501)
            End If
        ElseIf IsUser("JALRAREL SYROTOR") Then
            SetDecimals = Int(x * 100 + 0.501) / 100
        Else
            SetDecimals = Int(x + 0.501)
        End If
    End Function
    '======================================================================================

    Function MAX_Eternal_Pressure() As Integer
        ' Returns the highest external pressure: a fixed 50 for one user's CRC families, and
        ' otherwise the fan type's ExtPress entry at index NumberOfExternalPressures.
        If IsUser("MELREMEX") And (IS_CRC_ECM() Or IS_CRC()) Then
            Return 50 '21 09 13 CHANGE
        Else
            ' This call must come first, because it sets the global index that the next line
            ' reads.
            Give_NumberOfExternalPressures()
            Return FC(inp(ActualPos).FanType).ExtPress(NumberOfExternalPressures)
        End If
    End Function
    '======================================================================================
    Public Sub Give_NumberOfExternalPressures()
        ' Sets NumberOfExternalPressures by fan-type family. The first matching branch wins, and
        ' fan types not listed get 3. Example: IS_MTL gives 25, so MAX_Eternal_Pressure reads
        ' ExtPress(25).
        Dim A As Integer = 0
        If IS_CRR() Or IS_CRR_ECM() Or IS_CFR() Or IS_CFF_ECM() Or _
            IS_CVP() Or IS_CVP_ECM() Or IS_CCN() Or IS_CCN_ECM() Or _
            IS_SK() Or IS_SKECM() Or IS_SKJECM() Then
            A = 0
        ElseIf IS_MTL_ECM() Then
            A = 12
        ElseIf IS_MTL() Then
            A = 25
        ElseIf IS_CRSO() Or IS_CRSL() Then
            A = 8
        ElseIf IS_CRS_ECM() Then
            A = 16
        ElseIf IS_CRSL_ECM() Then
            A = 8
        ElseIf IS_CRC() Then
            A = 5
        ElseIf IS_CRC_ECM() Then
            A = 10
        Else
            A = 3
        End If
        NumberOfExternalPressures = A
    End Sub
    '------------------------------------------------------------------------
    Public Function GET_SK_VERSION(ByVal Model_Size As Integer)
        ' Combines the board version and the heater setting into one number. 2 means electronics
        ' with heater, 3 microcircuit without heater, 4 microcircuit with heater, and every other
        ' pair stays at 1. With no As clause, the result is returned as an Object holding an
        ' Integer.
        Dim SK_Version_MB As Short = inp(ActualPos).SK_Version_MB
        Dim SK_Version_Eectric_Res As Integer = inp(ActualPos).SK_Version_Eectric_Res
        Dim SK_Version As Integer = 1

        If SK_Version_MB = ELECTRICAL_VERSION_OF_BOARD.ELECTRONICS _
            And SK_Version_Eectric_Res = ELECTRICAL_HEATER.WITH_ELECTRICAL_HEATER Then
            SK_Version = 2
        End If

        If SK_Version_MB = ELECTRICAL_VERSION_OF_BOARD.MICROCIRCUIT _
            And SK_Version_Eectric_Res = ELECTRICAL_HEATER.WITHOUT_HEATER Then
            SK_Version = 3
        End If

        If SK_Version_MB = ELECTRICAL_VERSION_OF_BOARD.MICROCIRCUIT _
            And SK_Version_Eectric_Res = ELECTRICAL_HEATER.WITH_ELECTRICAL_HEATER Then
            SK_Version = 4
        End If
        Return SK_Version
    End Function

    '------------------------------------------------------------------------
    Public Function GET_SK_VERSION_NAME(ByVal Model_Size As Integer)
        Dim SK_Version_MB As Short = inp(ActualPos).SK_Version_MB
        Dim SK_Version_Eectric_Res As Integer = inp(ActualPos).SK_Version_Eectric_Res
        Dim SK_Version As Integer = 1

        If SK_Version_MB = ELECTRICAL_VERSION_OF_BOARD.ELECTRONICS _
            And SK_Version_Eectric_Res = ELECTRICAL_HEATER.WITH_ELECTRICAL_HEATER Then
            SK_Version = 2
        End If

        If SK_Version_MB = ELECTRICAL_VERSION_OF_BOARD.MICROCIRCUIT _
            And SK_Version_Eectric_Res = ELECTRICAL_HEATER.WITHOUT_HEATER Then
            SK_Version = 3
        End If

        If SK_Version_MB = ELECTRICAL_VERSION_OF_BOARD.MICROCIRCUIT _
            And SK_Version_Eectric_Res = ELECTRICAL_HEATER.WITH_ELECTRICAL_HEATER Then
            SK_Version = 4
        End If
        ' The same 1-to-4 number selects the name from ExecNamSK_4_options.
        Dim SK_Version_Nam As String = ExecNamSK_4_options(SK_Version)

        ' For fan types other than IS_SKJECM and a size of 0 or more, one user gets the RCX rating
        ' for the size appended with " kW". Example: size 1 adds " 15 kW". This happens only
        ' outside accessory selection and only when the heater is present.
        If Not IS_SKJECM AndAlso Model_Size >= 0 Then
            If IsUser("MELREMEX") Then
                Dim RCX() As Integer = {7, 15, 25, 25, 30, 30, 30}
                If Not AccesoriesSelection AndAlso SK_Version_Eectric_Res = ELECTRICAL_HEATER.WITH_ELECTRICAL_HEATER Then
                    SK_Version_Nam = SK_Version_Nam & " " & RCX(Model_Size) & " kW"
                End If
            End If
        End If

        Return SK_Version_Nam

    End Function

    Public Sub FindModels2()
        ' Builds ModelNamesPlus(i) for each size from GiveFirstMod() to NumModel(FanType). For
        ' each coil type it refreshes the per-size lists, checks that the coil type has a model,
        ' refines the name, and joins all names of the size with three spaces. A size with no
        ' model keeps "-". Any exception stops the loop and leaves later sizes as they were.
        Dim FanType As Integer = inp(ActualPos).FanType
        Dim a, b, s As String
        Dim i As Short, j As Integer
        Dim NumOfCoilTypes As Integer

        Try
            FirstMd = GiveFirstMod()
            LastMd = NumModel(FanType)
            NumOfCoilTypes = GiveNumOfCoilTypes()
            For i = FirstMd To LastMd
                s = "-"
                For j = 1 To NumOfCoilTypes
                    ' CoilType is not declared in this routine, so it is a variable shared outside
                    ' it. After the loop it keeps the last coil type.
                    CoilType = j
                    ' The lists built here depend on size i and the position, not on j.
                    ' ThereIsModelByCoil then checks coil type j against them.
                    GiveThisSizeModels(i)
                    If ThereIsModelByCoil(CoilType) Then

                        a = FC(FanType).Model
                        b = FC(FanType).SZ(i).Nam(CoilType)
                        If b <> "" And b <> "-" Then
                            RefineSizeName(a, b, i, CoilType)

                            ' Range and size are joined with a hyphen for one user's fan types 1
                            ' and 10, with nothing for the listed users and families, and with a
                            ' space by default.
                            If IsUser("SYTANIX") Then
                                If FanType = 1 Or FanType = 10 Then
                                    a = a + "-" + b
                                Else
                                    a = a & b
                                End If
                            ElseIf IS_ATLAS() Or IS_ATLAS_ECM() Or IS_EXPORT() Or IS_EXPORT_ECM() Then
                                a = a & b
                            ElseIf IsUser("WELNOTIA MTA QUAVEVEL GARRINIX") Then
                                a = a & b
                            ElseIf IsUser("MELREMEX") And (IS_CRC() Or IS_CRC_ECM()) Then
                                a = a & b
                            Else
                                a = a + " " + b
                            End If

                            ' For one user's SK fan types, the joined name is replaced by a table
                            ' code. The code is chosen by the pipe code from FAIR_SK_PIPE_E, the
                            ' size, the slot, the SK type, the option minus 1 and the flag below.
                            If IsUser("FAIR") And (IS_SK() Or IS_SKECM()) Then
                                Dim SK_Typ As Integer = IIf(IS_SK(), 0, 1)
                                Dim Esecuz As Integer = inp(ActualPos).Esecuz - 1
                                ' Versione_E is 1 minus SK_Version_ELVIRA, so a version of 0 gives
                                ' 1 and a version of 1 gives 0.
                                Dim Versione_E As Object = 1 - inp(ActualPos).SK_Version_ELVIRA   ' PER GALAXY
                                Dim PE As Integer = FAIR_SK_PIPE_E()
                                a = Trim(FAIR_SK_MODELS(PE, i, CoilType - 1, SK_Typ, Esecuz _
                                                        , Versione_E))

                            End If

                            ' These lookups repeat those in RefineSizeName, with i as the size.
                            ' They overwrite a, so the joined name is replaced by the table code.
                            If IsUser("MELREMEX") Then
                                If IS_CRSO() Or IS_CRS_ECM() Then
                                    Dim CRS_Version As Integer
                                    Dim F As Integer = inp(ActualPos).Filter
                                    Dim Connection_Side As Integer = inp(ActualPos).Connection_Side
                                    If IS_CRSO() Then
                                        CRS_Version = 0
                                    Else
                                        CRS_Version = 1
                                    End If

                                    a = MELREMEX_CRS_MODELS(CRS_Version, i - 1, CoilType - 1, F _
                                                          , Connection_Side)
                                End If
                                If IS_CRSL() Or IS_CRSL_ECM() Then
                                    Dim CRSL_Version As Integer
                                    Dim F As Integer = inp(ActualPos).Filter
                                    Dim Connection_Side As Integer = inp(ActualPos).Connection_Side
                                    If IS_CRSL() Then
                                        CRSL_Version = 0
                                    Else
                                        CRSL_Version = 1
                                    End If

                                    a = MELREMEX_CRSL_MODELS(CRSL_Version, i - 1, CoilType - 1, F _
                                                          , Connection_Side)
                                End If
                                If IS_CVP() Or IS_CVP_ECM() Then
                                    If CoilType = 1 Then
                                        Dim Version As Integer = IIf(IS_CVP(), 0, 1)
                                        Dim Esecuz_ As Short = inp(ActualPos).Esecuz
                                        Dim X As Integer = 0
                                        If Esecuz_ And CVP_CodeOf(CVP_indexof_RemoteControl) Then X = 1
                                        If Esecuz_ And CVP_CodeOf(CVP_indexof_MBelectronicBoard) Then X = 2
                                        Dim Y As Integer = IIf(Esecuz_ And CVP_CodeOf(CVP_indexof_ElectricHeater), 1, 0)
                                        Dim Z As Integer = 0
                                        If Esecuz_ And CVP_CodeOf(CVP_indexof_TwoWayValve) Then Z = 1
                                        If Esecuz_ And CVP_CodeOf(CVP_indexof_ThreeWayValve) Then Z = 2
                                        a = MELREMEX_CVP_MODELS(Version, i - 1, Z, X, Y)
                                    Else
                                        a = "-"
                                    End If
                                End If
                                If IS_CFF_ECM() Then
                                    If CoilType = 1 Then
                                        Dim MELREMEX_CFF_VERSION As Integer = 0
                                        Dim CFF_VALVE As Integer = 0
                                        Dim CFF_TOUCH_ECO As Integer = 0
                                        Dim CFF_POSITION As Integer = 0
                                        DECODE_CFF_MELREMEX_ESECUZ(MELREMEX_CFF_VERSION, CFF_VALVE, CFF_TOUCH_ECO, CFF_POSITION)
                                        a = MELREMEX_CFF_MODELS(MELREMEX_CFF_VERSION, i - 1, CFF_VALVE, CFF_TOUCH_ECO, CFF_POSITION)
                                    Else
                                        a = "-"
                                    End If
                                End If

                                If IS_CCN() Or IS_CCN_ECM() Then
                                    Dim CCN_Version As Integer
                                    Dim F As Integer = inp(ActualPos).Filter
                                    Dim Connection_Side As Integer = inp(ActualPos).Connection_Side
                                    If IS_CCN() Then
                                        CCN_Version = 0
                                    Else
                                        CCN_Version = 1
                                    End If

                                    Dim Height As Integer = inp(ActualPos).Height
                                    Dim SpeedRange As Integer = inp(ActualPos).SpeedRange
                                    a = MELREMEX_CCN_MODELS(CCN_Version, i - 1, CoilType - 1 _
                                                         , F, Height, SpeedRange, Connection_Side)
                                End If

                                If IS_SK() Or IS_SKECM() Then
                                    Dim SK_Version As Integer = IIf(IS_SK(), 0, 1)
                                    Dim SK_Version_MB As Integer = inp(ActualPos).SK_Version_MB
                                    Dim SK_Version_Eectric_Res As Integer = inp(ActualPos).SK_Version_Eectric_Res
                                    a = MELREMEX_SK_MODELS(i, CoilType - 1, SK_Version, SK_Version_MB, SK_Version_Eectric_Res)
                                End If
                                If IS_SKJECM() Then
                                    Dim SK_Version_MB As Integer = inp(ActualPos).SK_Version_MB
                                    Dim SK_Version_Eectric_Res As Integer = inp(ActualPos).SK_Version_Eectric_Res
                                    a = MELREMEX_SKJ_MODELS(i - 1, CoilType - 1, SK_Version_MB, SK_Version_Eectric_Res)
                                End If
                                If IS_MTL() Then
                                    Dim Connection_Side As Integer = inp(ActualPos).Connection_Side
                                    a = MELREMEX_MT_MODELS(i - 1, CoilType - 1, Connection_Side)
                                End If
                                If IS_MTL_ECM() Then
                                    Dim Connection_Side As Integer = inp(ActualPos).Connection_Side
                                    a = MELREMEX_MTLECM_MODELS(i - 1, CoilType - 1, Connection_Side)
                                End If
                                If IS_CRC() Or IS_CRC_ECM() Then
                                    Dim RangeOrderIdx As Integer = inp(ActualPos).Esecuz - 1
                                    Dim CRC_Version As Integer = inp(ActualPos).Filter - 2
                                    Dim Connection_Side As Integer = inp(ActualPos).Connection_Side
                                    Dim SpeedRange As Integer = inp(ActualPos).SpeedRange
                                    If IS_CRC() Then
                                        a = MELREMEX_CRC_MODELS(RangeOrderIdx, i - 1, CoilType - 1 _
                                                              , CRC_Version, Connection_Side, SpeedRange)
                                    End If
                                    If IS_CRC_ECM() Then
                                        a = MELREMEX_CRC_ECM_MODELS(RangeOrderIdx, i - 1, CoilType - 1 _
                                                              , CRC_Version, Connection_Side)
                                    End If
                                End If

                            End If
                            ' Unlike the block above, this user's table codes replace only a name
                            ' that is already non-empty and not "-".
                            If IsUser("JALRAREL") Then
                                Dim RangeOrderIdx As Integer = inp(ActualPos).Esecuz - 1
                                If a <> "" And a <> "-" Then
                                    If IS_CRC() Or IS_CRC_ECM() Then
                                        If IS_CRC() Then
                                            a = JALRAREL_CRC_MODELS(RangeOrderIdx, i - 1, CoilType - 1)
                                        End If
                                        If IS_CRC_ECM() Then
                                            a = JALRAREL_CRC_ECM_MODELS(RangeOrderIdx, i - 1, CoilType - 1)
                                        End If
                                    End If

                                    If IS_CCN() Then
                                        a = JALRAREL_CCN_MODELS(i - 1, CoilType - 1)
                                    End If
                                    If IS_CCN_ECM() Then
                                        a = JALRAREL_CCN_ECM_MODELS(i - 1, CoilType - 1)
                                    End If
                                    If IS_SK() Or IS_SKECM() Then
                                        a = JALRAREL_SK_MODELS(i, CoilType - 1, RangeOrderIdx _
                                                        , IIf(IS_SK(), 0, 1))
                                    End If
                                    If IS_SKJECM() Then
                                        a = JALRAREL_SKJ_MODELS(i - 1, CoilType - 1, RangeOrderIdx)
                                    End If
                                    If IS_CVP() Or IS_CVP_ECM() Then
                                        If CoilType = 1 Then
                                            Dim Version As Integer = IIf(IS_CVP(), 0, 1)
                                            Dim Esecuz_ As Short = inp(ActualPos).Esecuz
                                            Dim X As Integer = 0
                                            If Esecuz_ And CVP_CodeOf(CVP_indexof_RemoteControl) Then X = 1
                                            If Esecuz_ And CVP_CodeOf(CVP_indexof_MBelectronicBoard) Then X = 2
                                            Dim Y As Integer = IIf(Esecuz_ And CVP_CodeOf(CVP_indexof_ElectricHeater), 1, 0)
                                            Dim Z As Integer = 0
                                            If Esecuz_ And CVP_CodeOf(CVP_indexof_TwoWayValve) Then Z = 1
                                            If Esecuz_ And CVP_CodeOf(CVP_indexof_ThreeWayValve) Then Z = 2
                                            a = JALRAREL_CVP_MODELS(Version, i - 1, Z, X, Y)
                                        Else
                                            a = "-"
                                        End If
                                    End If

                                End If
                            End If
                            ' The first real name replaces the "-" marker, and later names follow
                            ' after three spaces, so "A" then "B" give "A   B".
                            If a <> "" And a <> "-" Then
                                If s = "-" Then
                                    s = ""
                                Else
                                    s = s + "   "
                                End If
                                s = s + a
                                ' For two users a CVP name replaces the whole accumulated string
                                ' with CVP_MODEL for the size and the options.
                                If IsUser("CARRIER TALTAVIO") Then
                                    If IS_CVP() Or IS_CVP_ECM() Then
                                        Dim Version As Short = 0
                                        If IS_CVP_ECM() Then Version = 1
                                        Dim Esecuz_ As Integer = inp(ActualPos).Esecuz
                                        s = CVP_MODEL(Version, i, Esecuz_)
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next j
                ModelNamesPlus(i) = s
            Next i
        Catch ex As Exception
        End Try

    End Sub
    '------------------------------------------------------------
    Public Function FAIR_SK_PIPE_E() As Integer
        ' Returns 0 for one coil (or none) without electric resistance, 1 for one coil with it,
        ' and 2 for two coils. More than two coils leaves the default return value 0.
        If inp(ActualPos).NumOfCoils <= 1 Then
            If inp(ActualPos).SK_Version_Eectric_Res = 0 Then
                FAIR_SK_PIPE_E = 0
            Else
                FAIR_SK_PIPE_E = 1
            End If
        ElseIf inp(ActualPos).NumOfCoils = 2 Then
            FAIR_SK_PIPE_E = 2
        End If

    End Function
    '------------------------------------------------------------
    Public Function IS_CRC() As Boolean
        ' Each IS_ predicate below compares the current position's FanType with one number. The
        ' numbers 1 to 25 are each used exactly once, so at most one predicate is True for a
        ' position. All of them read inp(ActualPos), so ActualPos must be set first.
        IS_CRC = inp(ActualPos).FanType = 1
    End Function
    '------------------------------------------------------------
    Public Function IS_CRC_ECM() As Boolean
        IS_CRC_ECM = inp(ActualPos).FanType = 10
    End Function
    '------------------------------------------------------------
    Public Function IS_CRT() As Boolean
        IS_CRT = inp(ActualPos).FanType = 2
    End Function
    '------------------------------------------------------------
    Public Function IS_CRR() As Boolean
        IS_CRR = inp(ActualPos).FanType = 3
    End Function
    '------------------------------------------------------------
    Public Function IS_CFR() As Boolean
        IS_CFR = inp(ActualPos).FanType = 19
    End Function
    '------------------------------------------------------------
    Public Function IS_CFF_ECM() As Boolean
        IS_CFF_ECM = inp(ActualPos).FanType = 20
    End Function
    '------------------------------------------------------------
    Public Function IS_CRR_ECM() As Boolean
        IS_CRR_ECM = inp(ActualPos).FanType = 21
    End Function
    '------------------------------------------------------------
    Public Function IS_CRSO() As Boolean
        IS_CRSO = inp(ActualPos).FanType = 4
    End Function
    '------------------------------------------------------------
    Public Function IS_CRSL() As Boolean
        IS_CRSL = inp(ActualPos).FanType = 23
    End Function
    '------------------------------------------------------------
    Public Function IS_SK() As Boolean
        IS_SK = inp(ActualPos).FanType = 5
    End Function
    '------------------------------------------------------------
    Public Function IS_CCN() As Boolean
        IS_CCN = inp(ActualPos).FanType = 6
    End Function
    '------------------------------------------------------------
    Public Function IS_CVP() As Boolean
        IS_CVP = inp(ActualPos).FanType = 7
    End Function
    '------------------------------------------------------------
    Public Function IS_CVP_ECM() As Boolean
        IS_CVP_ECM = inp(ActualPos).FanType = 14
    End Function
    '------------------------------------------------------------
    Public Function IS_CRTECM() As Boolean
        IS_CRTECM = inp(ActualPos).FanType = 8
    End Function
    '------------------------------------------------------------
    Public Function IS_CRS_ECM() As Boolean
        IS_CRS_ECM = inp(ActualPos).FanType = 9
    End Function
    '------------------------------------------------------------
    Public Function IS_CRSL_ECM() As Boolean
        IS_CRSL_ECM = inp(ActualPos).FanType = 24
    End Function
    '------------------------------------------------------------
    Public Function IS_CCN_ECM() As Boolean
        IS_CCN_ECM = inp(ActualPos).FanType = 11
    End Function
    '------------------------------------------------------------
    Public Function IS_MTL() As Boolean
        IS_MTL = inp(ActualPos).FanType = 12
    End Function
    '------------------------------------------------------------
    Public Function IS_MTL_ECM() As Boolean
        IS_MTL_ECM = inp(ActualPos).FanType = 25
    End Function
    '------------------------------------------------------------
    Public Function IS_SKECM() As Boolean
        IS_SKECM = inp(ActualPos).FanType = 13
    End Function
    '------------------------------------------------------------
    Public Function IS_SKJECM() As Boolean
        IS_SKJECM = inp(ActualPos).FanType = 22
    End Function
    '------------------------------------------------------------
    Public Function IS_ATLAS() As Boolean
        IS_ATLAS = inp(ActualPos).FanType = 15
    End Function
    '------------------------------------------------------------
    Public Function IS_ATLAS_ECM() As Boolean
        IS_ATLAS_ECM = inp(ActualPos).FanType = 16
    End Function
    '------------------------------------------------------------
    Public Function IS_EXPORT() As Boolean
        IS_EXPORT = inp(ActualPos).FanType = 17
    End Function
    '------------------------------------------------------------
    Public Function IS_EXPORT_ECM() As Boolean
        IS_EXPORT_ECM = inp(ActualPos).FanType = 18

    End Function
    '------------------------------------------------------------
    '------------------------------------------------------------
    Public Sub Set_Base_Values_For_CVP_Version()

        ' Sets, per user, which array index each CVP option uses, then gives each option a fixed
        ' bit value. Esecuz stores options as a sum of these bits, so this must run before any CVP
        ' bit test or name is built.
        If IsUser("DRAVIRIA") Then
            CVP_NumOf = 3
            CVP_indexof_ElectricHeater = 4
            CVP_indexof_RemoteControl = 0
            CVP_indexof_MBelectronicBoard = 1
            CVP_indexof_TwoWayValve = 2
            CVP_indexof_ThreeWayValve = 3

            ' ReDim without Preserve clears DescrOfVERSIONS_CVP and gives it entries 0 to
            ' CVP_NumOf.
            ReDim DescrOfVERSIONS_CVP(CVP_NumOf)
            'if ist frame
            GROUP_VERSION_CVP(0) = 1
            GROUP_VERSION_CVP(1) = 1
            GROUP_VERSION_CVP(2) = 2
            GROUP_VERSION_CVP(3) = 2

        ElseIf IsUser("CARRIER") Then
            CVP_NumOf = 3
            CVP_indexof_RemoteControl = 0
            CVP_indexof_ElectricHeater = 1
            CVP_indexof_TwoWayValve = 2
            CVP_indexof_ThreeWayValve = 3
            CVP_indexof_MBelectronicBoard = 4

            ReDim DescrOfVERSIONS_CVP(CVP_NumOf)
            'if ist frame
            GROUP_VERSION_CVP(CVP_indexof_RemoteControl) = 0
            GROUP_VERSION_CVP(CVP_indexof_ElectricHeater) = 1
            GROUP_VERSION_CVP(CVP_indexof_TwoWayValve) = 2
            GROUP_VERSION_CVP(CVP_indexof_ThreeWayValve) = 2

        Else
            CVP_NumOf = 4
            CVP_indexof_ElectricHeater = 0
            CVP_indexof_RemoteControl = 1
            CVP_indexof_MBelectronicBoard = 2
            CVP_indexof_TwoWayValve = 3
            CVP_indexof_ThreeWayValve = 4
            ReDim DescrOfVERSIONS_CVP(CVP_NumOf)
            ' GROUP_VERSION_CVP gives each option index a group number, so options with the same
            ' number, such as the two valves, share a group.
            GROUP_VERSION_CVP(0) = 0
            GROUP_VERSION_CVP(1) = 1
            GROUP_VERSION_CVP(2) = 1
            GROUP_VERSION_CVP(3) = 2
            GROUP_VERSION_CVP(4) = 2
        End If

        ' The bit values follow the option, not the index: heater 1, remote 2, board 4, two-way 8,
        ' three-way 16. An Esecuz value therefore means the same options for every user, even
        ' though the index layout differs.
        CVP_CodeOf(CVP_indexof_ElectricHeater) = 1
        CVP_CodeOf(CVP_indexof_RemoteControl) = 2
        CVP_CodeOf(CVP_indexof_MBelectronicBoard) = 4
        CVP_CodeOf(CVP_indexof_TwoWayValve) = 8
        CVP_CodeOf(CVP_indexof_ThreeWayValve) = 16


    End Sub
    '------------------------------------------------------------
    Public Sub Set_Base_Values_For_CFF_Version()
        ' Fixed index layout for the CFF options, with powers of two as bit values. One user gets
        ' two more options at indexes 6 and 7 with bits 64 and 128, and CFF_NumOf becomes 7 so
        ' that name loops cover them.
        CFF_NumOf = 5
        CFF_indexof_MV = 0
        CFF_indexof_IV = 1
        CFF_indexof_TwoWayValve = 2
        CFF_indexof_ThreeWayValve = 3
        CFF_indexof_Command_ECO = 4
        CFF_indexof_Command_TOUCH = 5
        If IsUser("MELREMEX") Then
            CFF_NumOf = 7
            CFF_indexof_Leftside = 6
            CFF_indexof_Rightside = 7
        End If
        'if ist frame
        GROUP_VERSION_CFF(0) = 111
        GROUP_VERSION_CFF(1) = 111
        GROUP_VERSION_CFF(2) = 1
        GROUP_VERSION_CFF(3) = 1
        GROUP_VERSION_CFF(4) = 2
        GROUP_VERSION_CFF(5) = 2

        CFF_CodeOf(CFF_indexof_MV) = 1
        CFF_CodeOf(CFF_indexof_IV) = 2
        CFF_CodeOf(CFF_indexof_TwoWayValve) = 4
        CFF_CodeOf(CFF_indexof_ThreeWayValve) = 8
        CFF_CodeOf(CFF_indexof_Command_ECO) = 16
        CFF_CodeOf(CFF_indexof_Command_TOUCH) = 32
        If IsUser("MELREMEX") Then
            GROUP_VERSION_CFF(6) = 113
            GROUP_VERSION_CFF(7) = 113
            CFF_CodeOf(CFF_indexof_Leftside) = 64
            CFF_CodeOf(CFF_indexof_Rightside) = 128
        End If

    End Sub

    Public Function GiveNumOfCoilTypes() As Short
        Dim A As Short
        Dim FanType As Integer = inp(ActualPos).FanType

        ' Number of coil slots per family, starting from 4. Later lines override earlier ones, so
        ' the last matching line decides. Example: IS_MTL gives 6 and IS_CVP gives 1.
        A = 4
        If IS_ATLAS() Or IS_ATLAS_ECM() Or IS_EXPORT() Or IS_EXPORT_ECM() Then
            A = 3 ' 05 05 2011
        End If

        If IS_MTL_ECM() Or IS_MTL() Then A = 6
        If IS_CRSO() Then A = 6
        If IS_CRSL() Then A = 6
        If IS_CRSL_ECM() Then A = 6
        If IS_CRS_ECM() Then A = 6
        If IS_CRC() Then A = 5
        If IS_CRC_ECM() Then A = 5
        If IS_CRS_ECM() Then A = 5
        If IS_CVP() Or IS_CVP_ECM() Or IS_CRR_ECM() Then A = 1
        If IS_CFR() Or IS_CFF_ECM() Then A = 1
        If IS_CCN() Or IS_CCN_ECM Then A = 5
        GiveNumOfCoilTypes = A

    End Function
    '------------------------------------------------------------
    Public Function CVP_EsecuzName() As String
        ' Joins, with " + ", the descriptions of every option whose bit is set in Esecuz, in index
        ' order from 0 to CVP_NumOf. Example for the default layout: Esecuz 10 sets bits 2 and 8,
        ' which are indexes 1 and 3. No bits set gives an empty string.
        Dim ESECUZName As String = ""
        Dim idx As Integer
        For idx = 0 To CVP_NumOf
            If inp(ActualPos).Esecuz And CVP_CodeOf(idx) Then
                AddOne_DescrOfVERSION(ESECUZName, DescrOfVERSIONS_CVP(idx))
            End If
        Next
        CVP_EsecuzName = ESECUZName
    End Function
    '------------------------------------------------------------
    Public Function CFF_EsecuzName() As String
        ' Same as CVP_EsecuzName, but for the CFF options and their descriptions.
        Dim ESECUZName As String = ""
        Dim idx As Integer
        For idx = 0 To CFF_NumOf
            If inp(ActualPos).Esecuz And CFF_CodeOf(idx) Then
                AddOne_DescrOfVERSION(ESECUZName, DescrOfVERSIONS_CFF(idx))
            End If
        Next
        CFF_EsecuzName = ESECUZName
    End Function
    '------------------------------------------------------------
    Public Function MTO_EsecuzName() As String
        ' Filter 1 and Filter 2 each pick their own description, and Plenum 1 adds another. One
        ' user also gets a fourth description for connection side 1.
        Dim ESECUZName As String = ""
        If inp(ActualPos).Filter = 1 Then
            AddOne_DescrOfVERSION(ESECUZName, DescrOfVERSION_MT(1))
        End If
        If inp(ActualPos).Filter = 2 Then
            AddOne_DescrOfVERSION(ESECUZName, DescrOfVERSION_MT(2))
        End If
        If inp(ActualPos).Plenum = 1 Then
            AddOne_DescrOfVERSION(ESECUZName, DescrOfVERSION_MT(3))
        End If
        If IsUser("MELREMEX") Then
            If inp(ActualPos).Connection_Side = 1 Then
                AddOne_DescrOfVERSION(ESECUZName, DescrOfVERSION_MT(4))
            End If
        End If

        MTO_EsecuzName = ESECUZName
    End Function
    '------------------------------------------------------------
    Private Sub AddOne_DescrOfVERSION(ByRef a As String, ByVal DESCR As String)
        ' " + " is placed only between entries, so the first description has no leading separator.
        If a <> "" Then a = a + " + "
        a = a + DESCR
    End Sub
    '------------------------------------------------------------
    Public Function Is_Melremex_G3_Filter() As Boolean
        ' What counts as a G3 filter depends on the family: Filter 3 for the CRC types, Filter 1
        ' for the CRS, CRSL, CCN and MTL types, and never for any other type.
        If IS_CRC() Or IS_CRC_ECM() Then
            Is_Melremex_G3_Filter = inp(ActualPos).Filter = 3

        ElseIf IS_CRSO() Or IS_CRS_ECM() _
                Or IS_CRSL() Or IS_CRSL_ECM() Then
            Is_Melremex_G3_Filter = inp(ActualPos).Filter = 1
        ElseIf IS_CCN() Or IS_CCN_ECM() Then
            Is_Melremex_G3_Filter = inp(ActualPos).Filter = 1

        ElseIf IS_MTL_ECM() Or IS_MTL() Then
            Is_Melremex_G3_Filter = inp(ActualPos).Filter = 1
        Else
            Is_Melremex_G3_Filter = False
        End If
    End Function
    Public Function Is_Melremex_Connection_Side_Right() As Boolean
        If IS_MTL_ECM() Or IS_MTL() Or IS_MTL_ECM() _
            Or IS_CRSO() Or IS_CRS_ECM() _
            Or IS_CRSL() Or IS_CRSL_ECM() _
            Or IS_CRC() Or IS_CRC_ECM() _
            Or IS_CCN() Or IS_CCN_ECM() Then

            ' For the listed families the side is right when Connection_Side is 1. For IS_CFF_ECM
            ' the right-side bit in Esecuz decides, and any nonzero And result converts to True.
            Is_Melremex_Connection_Side_Right = inp(ActualPos).Connection_Side = 1

        ElseIf IS_CFF_ECM() Then
            Dim Esecuz_ As Short = inp(ActualPos).Esecuz
            Is_Melremex_Connection_Side_Right = (Esecuz_ And CFF_CodeOf(CFF_indexof_Rightside))
        Else
            Is_Melremex_Connection_Side_Right = False
        End If
    End Function
    Public Function Is_Melremex_Without_Filter() As Boolean
        If IS_CRC() Or IS_CRC_ECM() Then
            ' Filter 1 means no filter only for the CRC families. In the CRS, CRSL, CCN and MTL
            ' families, Filter 1 is the G3 filter instead.
            Is_Melremex_Without_Filter = inp(ActualPos).Filter = 1
        Else
            Is_Melremex_Without_Filter = False
        End If
    End Function
    '--------------------------------------------------------------

    Public Function Is_Melremex_Special_Height() As Boolean
        If IS_CCN() Or IS_CCN_ECM() Then
            ' Height 1 marks the special height, and only for the CCN families.
            Is_Melremex_Special_Height = inp(ActualPos).Height = 1
        Else
            Is_Melremex_Special_Height = False
        End If
    End Function
    Public Function Is_Melremex_Special_Speed() As Boolean
        If IS_CRC() Or IS_CRC_ECM() Then
            ' SpeedRange 1 marks the special speed, for the CRC and CCN families alike.
            Is_Melremex_Special_Speed = inp(ActualPos).SpeedRange = 1
        ElseIf IS_CCN() Or IS_CCN_ECM() Then
            Is_Melremex_Special_Speed = inp(ActualPos).SpeedRange = 1
        Else
            Is_Melremex_Special_Speed = False
        End If
    End Function

    ''' <summary>
    ''' A read and write alias of inp(ActualPos).Esecuz. Setting the return-air side replaces the
    ''' current option value, as RefineSizeName does when it resets an out-of-range side to 1.
    ''' </summary>
    Public Property Is_Melremex_RETURN_AIR_SIDE As Integer
        Get
            Return inp(ActualPos).Esecuz
        End Get
        Set(ByVal value As Integer)
            inp(ActualPos).Esecuz = value
        End Set
    End Property
    '=======================================================================
    Public Enum PDF_VIEW
        SAVE_AND_VIEW = 1
        SAVE = 2
        PRINT = 3
    End Enum

    '=======================================================================

    Public Function GET_MODEL_DESCR_BY_EXECUTION(ByVal esecuz As Integer _
                                                , ByVal idx_Coil As Integer _
                                                , ByVal FanType As Integer) As String
        ' Only one user gets a description: from the _RUSS table when Lang_Name_Code is "RU", and
        ' from the _ENGL table otherwise. Every other user gets an empty string. A Nothing result
        ' is turned into "", and since = also treats "" as equal to Nothing, an empty result stays
        ' empty.
        Dim s As String = ""
        If IsUser("GARRINIX") Then
            If Lang_Name_Code = "RU" Then
                s = Exec(esecuz).MODEL_DESCR_BY_EXECUTION_RUSS(idx_Coil, FanType)
            Else
                s = Exec(esecuz).MODEL_DESCR_BY_EXECUTION_ENGL(idx_Coil, FanType)
            End If
            If s = Nothing Then
                s = ""
            End If
        End If

        Return s
    End Function

    '-------------------------------------------------------------------------------
End Module
