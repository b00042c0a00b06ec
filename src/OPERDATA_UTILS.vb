''' <summary>
''' Works out which operating-data rows apply to the current input position inp(ActualPos), fills
''' their display texts and checks their values. Clear_OPERDATA_IdxValues zeroes every row flag,
''' PreSet_OPERDATA_IdxValues marks the needed rows with -1 from QualiFun and the global mode flags,
''' and Set_OPERDATA_IdxValues turns each marked flag into a consecutive row number and returns the
''' row count. Both check functions compare against those row numbers, and a flag left at 0 means
''' the row is absent, so the three setup calls must run in that order before checking.
''' ReadOPERDATAstrings and Set_OPERDATA_NumericFields fill the l1Txt, l3Txt and l2Txt text arrays.
''' </summary>
Module OPERDATA_UTILS

    ''' <summary>
    ''' Zero marks a row as absent. PreSet_OPERDATA_IdxValues only ever sets flags to -1 and never
    ''' clears them, so this reset must run first or rows flagged for an earlier position would
    ''' survive.
    ''' </summary>
    Public Sub Clear_OPERDATA_IdxValues()
        idxRaffText = 0
        idxRAFFREDD = 0
        idxRaffPR = 0
        idxRaffPS = 0
        idxRaffM3h = 0
        idxRaffDbA = 0
        idxRaffTS = 0
        idxUR1 = 0
        idxTH = 0
        idxRaffTE = 0
        idxRaffITU = 0
        idxRaffIQW = 0
        idxRaffIDPW = 0

        idxRISCALD = 0
        idxRiscPS = 0
        idxRiscM3h = 0
        idxRiscDbA = 0
        idxRiscTS = 0
        idxRiscTE = 0
        idxRiscITU = 0
        idxRiscIQW = 0
        idxRiscIDPW = 0
    End Sub

    Public Sub PreSet_OPERDATA_IdxValues()
        ' The dBa row goes to the Risc group for QualiFun 1, 4 and 6 and to the Raff group for 2,
        ' 3 and 5; any other QualiFun adds it to neither. This happens only when dBa_Dat is
        ' positive.
        If inp(ActualPos).dBa_Dat > 0 Then
            If inp(ActualPos).QualiFun = 1 Then idxRiscDbA = -1
            If inp(ActualPos).QualiFun = 4 Then idxRiscDbA = -1
            If inp(ActualPos).QualiFun = 6 Then idxRiscDbA = -1
            If inp(ActualPos).QualiFun = 2 Then idxRaffDbA = -1
            If inp(ActualPos).QualiFun = 3 Then idxRaffDbA = -1
            If inp(ActualPos).QualiFun = 5 Then idxRaffDbA = -1
        End If
        ' The m3h row uses the same QualiFun split, and only when the selected speed range is
        ' InpPosSpeed_m3h.
        If Selected_Speed_Range = InpPosSpeed_m3h Then
            If inp(ActualPos).QualiFun = 1 Then idxRiscM3h = -1
            If inp(ActualPos).QualiFun = 4 Then idxRiscM3h = -1
            If inp(ActualPos).QualiFun = 6 Then idxRiscM3h = -1
            If inp(ActualPos).QualiFun = 2 Then idxRaffM3h = -1
            If inp(ActualPos).QualiFun = 3 Then idxRaffM3h = -1
            If inp(ActualPos).QualiFun = 5 Then idxRaffM3h = -1
        End If
        ' The empty Then branch works as a negation: Raff rows are flagged for every QualiFun
        ' except 1.
        If inp(ActualPos).QualiFun = 1 Then
        Else
            idxRAFFREDD = -1
            ' The power row is skipped when ResaMax is true or QualiFun is 4 or 6; otherwise
            ' exactly one of PR or PS is flagged. Example: QualiFun 3, ResaMax false and
            ' IsTotPower true flag idxRaffPR.
            If inp(ActualPos).ResaMax Or inp(ActualPos).QualiFun = 4 Or inp(ActualPos).QualiFun = 6 Then
            Else
                If IsTotPower Then
                    idxRaffPR = -1
                Else
                    idxRaffPS = -1
                End If
            End If
            idxRaffTS = -1
            ' At most one humidity row is flagged, and UR1 wins over TH when both mode flags are
            ' set.
            If IsAirRh Then
                idxUR1 = -1
            ElseIf IsAirTh Then
                idxTH = -1
            End If
            idxRaffTE = -1
            ' At most one Raff water row is flagged; the test order gives temperature priority
            ' over flow, and flow over drop.
            If IsWaterTemp Then
                idxRaffITU = -1
            ElseIf IsWaterFlow Then
                idxRaffIQW = -1
            ElseIf IsWaterDrop Then
                idxRaffIDPW = -1
            End If
        End If
        ' Risc rows are flagged for every QualiFun except 2.
        If inp(ActualPos).QualiFun = 2 Then
        Else
            idxRISCALD = -1

            ' The Risc PS row is skipped when ResaMax is true or QualiFun is 3 or 5.
            If inp(ActualPos).ResaMax Or inp(ActualPos).QualiFun = 3 Or inp(ActualPos).QualiFun = 5 Then
            Else
                idxRiscPS = -1
            End If
            idxRiscTS = -1
            idxRiscTE = -1

            ' The Risc water row is skipped only for QualiFun 5 with a single coil when
            ' IsWaterDrop is off. Example: QualiFun 5, NumOfCoils 1 and IsWaterFlow flag no water
            ' row, while IsWaterDrop with the same inputs flags idxRiscIDPW.
            If (inp(ActualPos).QualiFun = 5 And inp(ActualPos).NumOfCoils = 1) And Not IsWaterDrop Then
            Else
                If IsWaterTemp Then
                    idxRiscITU = -1
                ElseIf IsWaterFlow Then
                    idxRiscIQW = -1
                ElseIf IsWaterDrop Then
                    idxRiscIDPW = -1
                End If
            End If
            If inp(ActualPos).QualiFun = 3 Then
                If IsWaterTemp Then
                    idxRiscITU = -1
                ElseIf IsWaterFlow Then
                    idxRiscIQW = -1
                ElseIf IsWaterDrop Then
                    idxRiscIDPW = -1
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Walks the flags in a fixed order, Raff rows first and then Risc rows, giving each nonzero
    ''' one the next number. Example: with RAFFREDD, RaffPS, RaffTS, RaffTE and RISCALD flagged,
    ''' they become 1 to 5 and GRows is 5. Any nonzero value counts, so a second call without a
    ''' reset assigns the same numbers again.
    ''' </summary>
    Public Sub Set_OPERDATA_IdxValues(ByRef GRows As Short)
        Dim Tel As Short
        Tel = 0
        ' idxRaffText is forced to 0, so it never receives a row number.
        idxRaffText = 0
        If idxRAFFREDD Then
            Tel = Tel + 1
            idxRAFFREDD = Tel
        End If
        If idxRaffPR Then
            Tel = Tel + 1
            idxRaffPR = Tel
        End If
        If idxRaffPS Then
            Tel = Tel + 1
            idxRaffPS = Tel
        End If
        If idxRaffM3h Then
            Tel = Tel + 1
            idxRaffM3h = Tel
        End If
        If idxRaffDbA Then
            Tel = Tel + 1
            idxRaffDbA = Tel
        End If
        If idxRaffTS Then
            Tel = Tel + 1
            idxRaffTS = Tel
        End If
        If idxUR1 Then
            Tel = Tel + 1
            idxUR1 = Tel
        End If
        If idxTH Then
            Tel = Tel + 1
            idxTH = Tel
        End If
        If idxRaffTE Then
            Tel = Tel + 1
            idxRaffTE = Tel
        End If
        If idxRaffITU Then
            Tel = Tel + 1
            idxRaffITU = Tel
        End If
        If idxRaffIQW Then
            Tel = Tel + 1
            idxRaffIQW = Tel
        End If
        If idxRaffIDPW Then
            Tel = Tel + 1
            idxRaffIDPW = Tel
        End If

        If idxRISCALD Then
            Tel = Tel + 1
            idxRISCALD = Tel
        End If
        If idxRiscPS Then
            Tel = Tel + 1
            idxRiscPS = Tel
        End If
        If idxRiscM3h Then
            Tel = Tel + 1
            idxRiscM3h = Tel
        End If
        If idxRiscDbA Then
            Tel = Tel + 1
            idxRiscDbA = Tel
        End If
        If idxRiscTS Then
            Tel = Tel + 1
            idxRiscTS = Tel
        End If
        If idxRiscTE Then
            Tel = Tel + 1
            idxRiscTE = Tel
        End If
        If idxRiscITU Then
            Tel = Tel + 1
            idxRiscITU = Tel
        End If
        If idxRiscIQW Then
            Tel = Tel + 1
            idxRiscIQW = Tel
        End If
        If idxRiscIDPW Then
            Tel = Tel + 1
            idxRiscIDPW = Tel
        End If

        ' GRows is passed ByRef and returns the number of rows shown.
        GRows = Tel
    End Sub

    Public Sub ReadOPERDATAstrings()
        Dim tel As Short
        ' FrameParm(13) comes first, so the 41 FramLin calls that follow fill 22 entries of l1Txt
        ' and then 19 of l3Txt, in order.
        FrameParm(13)
        For tel = 1 To 22
            l1Txt(tel) = FramLin()
        Next
        For tel = 1 To 19
            l3Txt(tel) = FramLin()
        Next
    End Sub
    Public Sub Set_OPERDATA_NumericFields()
        Dim i As Short
        'LABEL 'Raff'
        i = 0
        ' Slots are fixed regardless of which rows are flagged: 1 to 11 hold the Raff values and
        ' 12 to 19 the Risc values. Zero values under the all-"#" patterns format as empty
        ' strings.
        i = i + 1 : l2Txt(i) = Format(inp(ActualPos).Raff.PRI, "#######")
        i = i + 1 : l2Txt(i) = Format(inp(ActualPos).Raff.PSI, "#######")
        i = i + 1 : l2Txt(i) = Format(inp(ActualPos).m3h, "#######")
        i = i + 1 : l2Txt(i) = Format(inp(ActualPos).dBa, "####0.0")
        i = i + 1 : l2Txt(i) = Format(inp(ActualPos).Raff.TS, "####0.0")
        i = i + 1 : l2Txt(i) = Format(inp(ActualPos).UR1, "#######.00")
        i = i + 1 : l2Txt(i) = Format(inp(ActualPos).TH, "####0.0")
        i = i + 1 : l2Txt(i) = Format(inp(ActualPos).Raff.TE, "####0.0")
        i = i + 1 : l2Txt(i) = Format(inp(ActualPos).Raff.ITU, "####0.0") '1° temp d'adduzione
        '2019_02_07
        If Qw_lh Then
            ' With Qw_lh set, the flow is multiplied by 3600 and shown with two decimals;
            ' otherwise the raw value is shown with six. Example: 0.0125 becomes "45.00", or
            ' "0.012500" without Qw_lh.
            i = i + 1 : l2Txt(i) = Format(inp(ActualPos).Raff.IQWI * 3600, "##0.00")
        Else
            i = i + 1 : l2Txt(i) = Format(inp(ActualPos).Raff.IQWI, "##0.000000")
        End If

        i = i + 1 : l2Txt(i) = Format(inp(ActualPos).Raff.IDPWI, "####0.0") 'perdita di carico lato acqua pos ind

        'LABEL 'Risc'

        i = i + 1 : l2Txt(i) = Format(inp(ActualPos).Risc.PSI, "#######")
        i = i + 1 : l2Txt(i) = Format(inp(ActualPos).m3h, "#######")
        i = i + 1 : l2Txt(i) = Format(inp(ActualPos).dBa, "####0.0")
        i = i + 1 : l2Txt(i) = Format(inp(ActualPos).Risc.TS, "####0.0")
        i = i + 1 : l2Txt(i) = Format(inp(ActualPos).Risc.TE, "####0.0")
        i = i + 1 : l2Txt(i) = Format(inp(ActualPos).Risc.ITU, "####0.0")

        If Qw_lh Then
            i = i + 1 : l2Txt(i) = Format(inp(ActualPos).Risc.IQWI * 3600, "##0.00")
        Else
            i = i + 1 : l2Txt(i) = Format(inp(ActualPos).Risc.IQWI, "##0.000000")
        End If

        i = i + 1 : l2Txt(i) = Format(inp(ActualPos).Risc.IDPWI, "####0.0")
    End Sub

    ''' <summary>
    ''' Checks the single row whose number is index. It returns "" when the value is in range;
    ''' otherwise it returns a message built from t and sets FANCOIL_SELECTION_ERROR_CODE. The
    ''' blocks do not stop at the first failure, so a later failing test overwrites the message and
    ''' the code.
    ''' </summary>
    Public Function OPERDATA_ChekOneVal(ByVal index As Integer, ByVal t As String) As String
        Dim TMin As Single
        Dim TMax As Single
        Dim THMin As Single
        Dim THMax As Single
        Dim RefCondWaterMax As Single

        Dim DeltaMax As Single

        Dim RHMax As Single
        Dim RHMin As Single

        OPERDATA_ChekOneVal = ""

        ' These are the default limits. Each later product block overrides them in turn, so the
        ' last matching block wins. Example: ATLAS with CVP gives TMax 70, not 180.
        TMin = 5
        TMax = 80
        THMin = 30
        THMax = 6
        RefCondWaterMax = 40
        DeltaMax = 40
        RHMin = 0
        RHMax = 100

        If ATLAS_PROGRAM_VERSION Then
            THMax = -2 ' prima 6 - 2018_11_13 - valido solo per atlas e med - OGNI versione
            RefCondWaterMax = 34

            THMin = 35 ' Da 2019 06 11
            TMax = 180
            ' Export variants of the ATLAS build lower TMax from 180 to 120.
            If IS_EXPORT() Or IS_EXPORT_ECM() Then
                TMax = 120
            End If
        End If

        ' SK variants reset every limit, undoing any ATLAS values set above.
        If IS_SK() Or IS_SKECM() Or IS_SKJECM() Then
            TMin = 5
            DeltaMax = 40
            RHMin = 15
            RHMax = 75
            THMax = 6
            RefCondWaterMax = 24
            THMin = 35
            TMax = 80
        End If

        If IS_CVP() Or IS_CVP_ECM() Then
            TMin = 6
            TMax = 70
        End If

        ' Index 999 does no validation and leaves the error code unchanged. It returns the current
        ' limits as "|"-separated items, each detail line prefixed with a non-breaking space. The
        ' labels print the variables as they stand, for example DeltaMax as the maximum ambient
        ' temperature.
        If index = 999 Then ' limiti di esercizio
            OPERDATA_ChekOneVal = "|Limits of use"
            OPERDATA_ChekOneVal &= "|Boundary conditions for summer cooling"
            OPERDATA_ChekOneVal &= "|" & ChrW(160) & " Minimum Inlet water temperature °C        " & TMin
            OPERDATA_ChekOneVal &= "|" & ChrW(160) & " Maximum ambient air temperature °C        " & DeltaMax
            OPERDATA_ChekOneVal &= "|" & ChrW(160) & " Minimum ambient air RH%                   " & RHMin
            OPERDATA_ChekOneVal &= "|" & ChrW(160) & " Maximum ambient air RH%                   " & RHMax
            If IS_SK() Or IS_SKECM() Or IS_SKJECM() Then
                OPERDATA_ChekOneVal &= "|" & ChrW(160) & " Maximum delta (wet bulb - T.avg water) °C 14"
            End If

            OPERDATA_ChekOneVal &= "|Boundary conditions for winter heating                  "
            OPERDATA_ChekOneVal &= "|" & ChrW(160) & " Minimum ambient air temperature: °C       " & THMax
            OPERDATA_ChekOneVal &= "|" & ChrW(160) & " Maximum ambient air temperature: °C       " & RefCondWaterMax

            If IS_SK() Or IS_SKECM() Or IS_SKJECM() Then
                OPERDATA_ChekOneVal &= "|" & ChrW(160) & " Maximum outlet air temperature: °C        57"
            End If

            OPERDATA_ChekOneVal &= "|" & ChrW(160) & " Minimum inlet water temperature: °C       " & THMin
            OPERDATA_ChekOneVal &= "|" & ChrW(160) & " Maximum inlet water temperature: °C       " & TMax
            Exit Function
        End If
        OPERDATA_ChekOneVal = ""

        ' A power value below 1 fails.
        If index = idxRaffPS Then
            If inp(ActualPos).Raff.PS < 1 Then
                OPERDATA_ChekOneVal = t
                FANCOIL_SELECTION_ERROR_CODE = 19
            End If
        End If

        If index = idxRaffPR Then
            If inp(ActualPos).Raff.PR < 1 Then
                OPERDATA_ChekOneVal = t
                FANCOIL_SELECTION_ERROR_CODE = 20
            End If
        End If


        If index = idxRiscPS Then
            If inp(ActualPos).Risc.PS < 1 Then
                OPERDATA_ChekOneVal = t
                FANCOIL_SELECTION_ERROR_CODE = 21
            End If
        End If

        ' The air flow must stay between 50 and 10000, checked for whichever group owns the m3h
        ' row.
        If index = idxRaffM3h Or index = idxRiscM3h Then
            If inp(ActualPos).m3h < 50 Then
                OPERDATA_ChekOneVal = t & ": MIN = 50 m3/h"
                FANCOIL_SELECTION_ERROR_CODE = 22
            End If
            If inp(ActualPos).m3h > 10000 Then
                OPERDATA_ChekOneVal = t & ": MAX = 10000 m3/h"
                FANCOIL_SELECTION_ERROR_CODE = 22
            End If
        End If
        If index = idxRaffDbA Or index = idxRiscDbA Then
            If inp(ActualPos).dBa < 10 Then
                OPERDATA_ChekOneVal = t & ": MIN = 10"
                FANCOIL_SELECTION_ERROR_CODE = 23
            End If

            If inp(ActualPos).dBa > 60 Then
                OPERDATA_ChekOneVal = t & ": MAX = 60"
                FANCOIL_SELECTION_ERROR_CODE = 23
            End If
        End If

        ' The 0.05 tolerance lets values that display as the limit at one decimal pass. Example:
        ' with TMin 5, 4.96 passes and 4.94 fails.
        If index = idxRaffTE Then
            If inp(ActualPos).Raff.TE < TMin - 0.05 Then
                OPERDATA_ChekOneVal = t & ": MIN = " & TMin & "°C"
                FANCOIL_SELECTION_ERROR_CODE = 24
            End If
        End If
        ' Risc.TE must lie between THMin and TMax. If both tests fail, the minimum message is
        ' written last and wins.
        If index = idxRiscTE Then
            If inp(ActualPos).Risc.TE > TMax + 0.05 Then
                OPERDATA_ChekOneVal = t & ": MAX = " & TMax & "°C"
                FANCOIL_SELECTION_ERROR_CODE = 25
            End If
            If inp(ActualPos).Risc.TE < THMin - 0.05 Then
                OPERDATA_ChekOneVal = t & ": MIN = " & THMin & "°C"
                FANCOIL_SELECTION_ERROR_CODE = 25
            End If
        End If
        ' Risc.TS has its minimum checked against THMax here and its maximum against
        ' RefCondWaterMax further down; both failures set code 26.
        If index = idxRiscTS Then
            If inp(ActualPos).Risc.TS < THMax - 0.05 Then
                OPERDATA_ChekOneVal = t & ": MIN = " & THMax & "°C"
                FANCOIL_SELECTION_ERROR_CODE = 26
            End If

        End If

        If index = idxRaffTS Then
            If inp(ActualPos).Raff.TS > DeltaMax + 0.05 Then
                OPERDATA_ChekOneVal = t & ": MAX = " & DeltaMax & "°C"
                FANCOIL_SELECTION_ERROR_CODE = 29
            End If
        End If

        If index = idxRiscTS Then
            If inp(ActualPos).Risc.TS > RefCondWaterMax + 0.05 Then
                OPERDATA_ChekOneVal = t & ": MAX = " & RefCondWaterMax & "°C"
                FANCOIL_SELECTION_ERROR_CODE = 26
            End If
        End If

        ' The 0.01 tolerance matches the two decimals used to display UR1.
        If index = idxUR1 Then
            If inp(ActualPos).UR1 > RHMax + 0.01 Then
                OPERDATA_ChekOneVal = t & ": MAX = " & RHMax & "%"
                FANCOIL_SELECTION_ERROR_CODE = 27
            End If
            If inp(ActualPos).UR1 < RHMin - 0.01 Then
                OPERDATA_ChekOneVal = t & ": MIN = " & RHMin & "%"
                FANCOIL_SELECTION_ERROR_CODE = 27
            End If
        End If

    End Function

    ''' <summary>
    ''' Clears ErrProvd2Message and then checks temperature ordering for each group. Every failing
    ''' pair stores its message under both row numbers, and the function returns the last failure,
    ''' or "" if none. The "&gt; 0" guards skip rows that are absent, since their number is 0.
    ''' </summary>
    Public Function OPERDATACheckCrossVals() As String
        Dim i As Integer
        Dim T As Single

        'TH

        OPERDATACheckCrossVals = ""

        For i = 1 To 17
            ErrProvd2Message(i) = ""
        Next i

        ' TE, TU and TS are read after this call and again after SetRiscVar, so both groups
        ' compare the same names with different contents.
        SetRaffVar()

        ' T is read straight from the input position rather than from the shared variables.
        T = inp(ActualPos).TH

        ' Raff needs TE < TU < TS, and equal values fail. Example: TE 7, TU 12 and TS 27 pass,
        ' while TE 12 with TU 12 fails.
        If idxRaffTE > 0 And idxRaffITU > 0 Then
            If TE >= TU Then
                OPERDATACheckCrossVals = L1Msg(idxRaffTE) & "[=" & CStr(TE) & "] >= "
                OPERDATACheckCrossVals = OPERDATACheckCrossVals & L1Msg(idxRaffITU) & "[=" & CStr(TU) & "]"
                ErrProvd2Message(idxRaffTE) = OPERDATACheckCrossVals
                ErrProvd2Message(idxRaffITU) = OPERDATACheckCrossVals
            End If
        End If

        If idxRaffTE > 0 And idxRaffTS > 0 Then
            If TE >= TS Then
                OPERDATACheckCrossVals = L1Msg(idxRaffTE) & "[=" & CStr(TE) & "] >= "
                OPERDATACheckCrossVals = OPERDATACheckCrossVals & L1Msg(idxRaffTS) & "[=" & CStr(TS) & "]"
                ErrProvd2Message(idxRaffTE) = OPERDATACheckCrossVals
                ErrProvd2Message(idxRaffTS) = OPERDATACheckCrossVals
            End If
        End If
        If idxRaffITU > 0 And idxRaffTS > 0 Then
            If TU >= TS Then
                OPERDATACheckCrossVals = L1Msg(idxRaffITU) & "[=" & CStr(TU) & "] >= "
                OPERDATACheckCrossVals = OPERDATACheckCrossVals & L1Msg(idxRaffTS) & "[=" & CStr(TS) & "]"
                ErrProvd2Message(idxRaffITU) = OPERDATACheckCrossVals
                ErrProvd2Message(idxRaffTS) = OPERDATACheckCrossVals
            End If
        End If
        ' T must lie above TE and at most TS. Example: with TE 7 and TS 27, T 20 passes and T 7
        ' fails.
        If idxRaffTE > 0 And idxTH > 0 Then
            If T <= TE Then
                OPERDATACheckCrossVals = L1Msg(idxTH) & "[=" & CStr(T) & "] <= "
                OPERDATACheckCrossVals = OPERDATACheckCrossVals & L1Msg(idxRaffTE) & "[=" & CStr(TE) & "]"
                ErrProvd2Message(idxTH) = OPERDATACheckCrossVals
                ErrProvd2Message(idxRaffTE) = OPERDATACheckCrossVals
            End If
        End If

        If idxRaffTS > 0 And idxTH > 0 Then
            If T > TS Then
                OPERDATACheckCrossVals = L1Msg(idxTH) & "[=" & CStr(T) & "] > "
                OPERDATACheckCrossVals = OPERDATACheckCrossVals & L1Msg(idxRaffTS) & "[=" & CStr(TS) & "]"
                ErrProvd2Message(idxTH) = OPERDATACheckCrossVals
                ErrProvd2Message(idxRaffTS) = OPERDATACheckCrossVals
            End If
        End If

        ' The Risc checks reverse the order and need TE > TU > TS. Example: TE 45, TU 40 and TS 20
        ' pass, while TU 20 with TS 20 fails.
        SetRiscVar()


        If idxRiscTE > 0 And idxRiscITU > 0 Then
            If TE <= TU Then
                OPERDATACheckCrossVals = L1Msg(idxRiscTE) & "[=" & CStr(TE) & "] <= "
                OPERDATACheckCrossVals = OPERDATACheckCrossVals & L1Msg(idxRiscITU) & "[=" & CStr(TU) & "]"
                ErrProvd2Message(idxRiscTE) = OPERDATACheckCrossVals
                ErrProvd2Message(idxRiscITU) = OPERDATACheckCrossVals
            End If
        End If

        If idxRiscITU > 0 And idxRiscTS > 0 Then
            If TU <= TS Then
                OPERDATACheckCrossVals = L1Msg(idxRiscITU) & "[=" & CStr(TU) & "] <= "
                OPERDATACheckCrossVals = OPERDATACheckCrossVals & L1Msg(idxRiscTS) & "[=" & CStr(TS) & "]"
                ErrProvd2Message(idxRiscITU) = OPERDATACheckCrossVals
                ErrProvd2Message(idxRiscTS) = OPERDATACheckCrossVals
            End If
        End If
        If idxRiscTE > 0 And idxRiscTS > 0 Then
            If TE <= TS Then
                OPERDATACheckCrossVals = L1Msg(idxRiscTE) & "[=" & CStr(TE) & "] <= "
                OPERDATACheckCrossVals = OPERDATACheckCrossVals & L1Msg(idxRiscTS) & "[=" & CStr(TS) & "]"
                ErrProvd2Message(idxRiscTE) = OPERDATACheckCrossVals
                ErrProvd2Message(idxRiscTS) = OPERDATACheckCrossVals
            End If
        End If

    End Function


End Module
