''' <summary>
''' Maps the speed choices offered for each fan-coil family to positions in per-family speed and
''' voltage tables, builds the labels shown for them, and computes airflow and motor power at a
''' chosen speed against external pressure. Def_Params_Of_Speed_Input must run first for the current
''' input: it sets NunOfInputSpeeds, the InpPosSpeed_* positions (left at -1 when a range is absent)
''' and Shown_Speeds, which ActualSpeed_From_ActualSpeedIdx and GiveSpeedNameToCalcGrid then compare
''' with Selected_Speed_Range. Read_VelocNam fills the name arrays those lookups read.
''' SetVoltToAirflowParms must precede AirFlow_From_Volt, which interpolates airflow between the
''' ascending voltages stored in Volt_STD. The other airflow routines find where table or polynomial
''' fan pressure meets external pressure plus optional losses, and report through shared PUBLIC_DEFS
''' fields and error codes 5 and 54.
''' </summary>
Module Speed_Functions
    ''' <summary>
    ''' Count of speeds in the full list for the current fan type, set by SetVoltToAirflowParms and
    ''' reused by AirFlow_From_Volt as the length of its airflow arrays, so both must run for the
    ''' same fan type.
    ''' </summary>
    Private NumOfSpeedsSTD As Int16
    ''' <summary>
    ''' Voltages of the full speed list in ascending order at indices 1 to NumOfSpeedsSTD; index 0
    ''' is unused, and entries above the count keep whatever an earlier fan type left there.
    ''' </summary>
    Dim Volt_STD(8) As Single
    ''' <summary>
    ''' Lowest and highest voltage of the current full list, copied from both ends of Volt_STD by
    ''' SetVoltToAirflowParms.
    ''' </summary>
    Public MinVoltage As Single
    Public MaxVoltage As Single
    ''' <summary>
    ''' Voltage per CRS_ECM full-list position; Read_VelocNam formats entries 1 to
    ''' CRS_ECM_FullNumOfSpeeds into labels, so this array must be sized and filled before that
    ''' runs.
    ''' </summary>
    Public CRS_ECM_VOLT() As Single
    ''' <summary>
    ''' Length of the MTL_ECM full list, used as the loop bound in Read_VelocNam, AirFlows_MTL_ECM
    ''' and MTL_ECM_Speed_from_m3h; the next field is the ALL-range count that Last_Speed_ALL
    ''' returns.
    ''' </summary>
    Public MTL_ECM_FullNumOfSpeeds As Integer
    Public MTL_ECM_MaxNumOfSpeeds As Integer
    Private x_NunOfInputSpeeds As Int16
    ''' <summary>
    ''' Position in Shown_Speeds of the range the user picked; the speed routines compare it with
    ''' the InpPosSpeed_* values below, so it only has meaning after Def_Params_Of_Speed_Input has
    ''' set them for the same input.
    ''' </summary>
    Public Selected_Speed_Range As Int16
    ''' <summary>
    ''' Positions of each range type in Shown_Speeds, reset to -1 when the family offers no such
    ''' range. Because -1 is below any real position, tests of the form Selected_Speed_Range &gt;=
    ''' InpPosSpeed_1_OF_10V are always paired with InpPosSpeed_1_OF_10V &gt; 0.
    ''' </summary>
    Public InpPosSpeed_3Standard As Int16
    Public InpPosSpeed_5Standard As Int16
    Public InpPosSpeed_ALL As Int16
    Public InpPosSpeed_VOLTS_From_Performance As Int16
    Public InpPosSpeed_1_OF_10V As Int16
    Public InpPosSpeed_1_TO_10V As Int16
    Public InpPosSpeed_m3h As Int16

    ''' <summary>
    ''' Label suffixes for standard speeds 1 to 3; index 0 is blank so the array can be indexed
    ''' directly by speed.
    ''' </summary>
    Public CRC_ECM_3SPEEDS_VOLTS() As String = {"", " (10V)", " (5V)", " (1V)"}
    Public CRC_ECM_5SPEEDS_VOLTS() As Single = {0, 10, 7.5, 5, 3, 1}
    ''' <summary>
    ''' Voltages of the eight-step full list, highest first; index k is row k of the ALL range, so
    ''' index 1 is 10 V and index 8 is 1 V.
    ''' </summary>
    Public CRC_ECM_8SPEEDS_VOLTS() As Single = {0, 10, 8.5, 7.5, 6.5, 5, 3, 2, 1}
    ''' <summary>
    ''' Standard speeds 1 to 3 as positions counted from the bottom of the eight-step list.
    ''' ActualSpeed_From_ActualSpeedIdx turns them into top-first positions as 9 minus the value, so
    ''' 8 becomes 1 (10 V), 4 becomes 5 (5 V) and 1 becomes 8 (1 V), matching the suffixes above.
    ''' </summary>
    Public CRC_ECM_standard_speed() As Int16 = {0, 8, 4, 1}
    ''' <summary>
    ''' Five-speed choices in the same bottom-counted form: 8, 6, 4, 3, 1 become top-first positions
    ''' 1, 3, 5, 6, 8, whose voltages 10, 7.5, 5, 3 and 1 are exactly CRC_ECM_5SPEEDS_VOLTS.
    ''' </summary>
    Public CRC_ECM_standard_5_speed() As Int16 = {0, 8, 6, 4, 3, 1}
    ''' <summary>
    ''' Inverse of the previous table: indexed by a bottom-counted eight-step position it gives the
    ''' five-speed choice, for example 6 gives 2 and 1 gives 5, with 0 where the position is not one
    ''' of the five.
    ''' </summary>
    Public CRC_ECM_standard_5_speed_index() As Int16 = {0, 5, 0, 4, 0, 3, 2, 0, 1}
    ''' <summary>
    ''' Standard speed positions by size and speed, read by CRC_standard_speed only when the IsUser
    ''' branch there is not taken.
    ''' </summary>
    Public CRC_STD_speed(9, 3) As Int16

    ''' <summary>
    ''' Voltage for each position of the low-speed ECM full list, highest first; Read_VelocNam
    ''' formats these as labels, so position 9 shows 6.3 V.
    ''' </summary>
    Public CRSL_ECM_VOLT() As Single = {0, 10, 9.5, 9, 8.5, 8, 7.5, 7, 6.5, 6.3, 6, 5.5, 5, 4, 3.5, 3, 2.5, 2, 1}
    Public CRSL_ECM_standard_speed3(4, 3) As Int16
    Public CRSL_ECM_VOLTS_3_SPEEDS(,) As Single = {{4, 6.3, 8}, {4, 6.5, 8.5}, {3.5, 7, 9}, {2.5, 5, 8}}
    ''' <summary>
    ''' ALL-range and combined-voltage tables for the low-speed ECM family; each entry is a
    ''' full-list position that ActualSpeed_From_ActualSpeedIdx returns and the label code formats.
    ''' </summary>
    Public CRSL_ECM_standard_speed5(5) As Int16
    Public CRSL_ECM_standard_speed10(10) As Int16
    ''' <summary>
    ''' CRS_ECM standard speeds by size, and the five ALL-range positions;
    ''' GiveSpeedNameToCalcGrid2_ALL compares entries of the two to decide which ALL rows are
    ''' standard speeds.
    ''' </summary>
    Public CRS_ECM_standard_speed3(3, 3) As Int16
    Public CRS_ECM_standard_speed5(5) As Int16
    ''' <summary>
    ''' Rows are sizes 0 to 7, columns standard speeds 1 to 3 counted from the bottom of the
    ''' five-step list. With MaxIdx 6 for FanType 23, row 1 gives top-first positions 1, 2, 5 and
    ''' row 7 gives 2, 3, 5; row 0 is all zero.
    ''' </summary>
    Public CRSL_standard_speed(,) As Int16 = {{0, 0, 0, 0}, {0, 5, 4, 1}, {0, 5, 4, 1}, {0, 5, 4, 1}, {0, 5, 4, 1}, {0, 5, 4, 1}, {0, 5, 4, 1}, {0, 4, 3, 1}}
    Public CRS_standard_speed(4, 3) As Int16

    ''' <summary>
    ''' Returns the bottom-counted position of standard speed 1 to 3 for a size. For the user tested
    ''' by IsUser the size is ignored and a fixed table is used, chosen by the special-speed check:
    ''' speed 2 gives 3 normally or 4 in the special case. Otherwise CRC_STD_speed(size, speed) is
    ''' read, so size must be a valid row. Callers that pass -1 as the size do so only on paths
    ''' guarded by the same user test.
    ''' </summary>
    Public Function CRC_standard_speed(ByVal size As Integer, ByVal speed As Integer) As Int16
        Dim NormalCase() As Int16 = {0, 5, 3, 1}
        Dim SpecialCase() As Int16 = {0, 6, 4, 2}

        If IsUser("MELREMEX") Then
            If Is_Melremex_Special_Speed() Then
                CRC_standard_speed = SpecialCase(speed)
            Else
                CRC_standard_speed = NormalCase(speed)
            End If
        Else
            CRC_standard_speed = CRC_STD_speed(size, speed)
        End If

    End Function

    ''' <summary>
    ''' Scans CRS_ECM_standard_speed5 from 1 to 5 and returns the first ALL-range row whose
    ''' full-list position equals speed. When nothing matches the result is 999, so a caller must
    ''' check for that value before using the result as an array index.
    ''' </summary>
    Public Function CRS_ECM_standard_5_speed_index_19(ByVal speed As Integer) As Int16
        Dim Idx As Int16
        For Idx = 1 To 5
            If speed = CRS_ECM_standard_speed5(Idx) Then
                CRS_ECM_standard_5_speed_index_19 = Idx
                Exit Function
            End If
        Next
        CRS_ECM_standard_5_speed_index_19 = 999
    End Function
    ''' <summary>
    ''' Maps option 1 to 6 onto 10 down to 5 by direct lookup; 0 gives 0 and any value outside 0 to
    ''' 6 raises an index error.
    ''' </summary>
    Function EXPORT_ECM_standard_6_speed(ByVal speed As Integer) As Int16
        Dim EXPORT_6_Speed() As Int16 = {0, 10, 9, 8, 7, 6, 5}
        EXPORT_ECM_standard_6_speed = EXPORT_6_Speed(speed)
    End Function
    ''' <summary>
    ''' Same lookup as the EXPORT table above: option 1 gives 10 and option 6 gives 5.
    ''' </summary>
    Function ATLAS_ECM_standard_6_speed(ByVal speed As Integer) As Int16
        Dim ATLAS_6_Speed() As Int16 = {0, 10, 9, 8, 7, 6, 5}
        ATLAS_ECM_standard_6_speed = ATLAS_6_Speed(speed)
    End Function

    ''' <summary>
    ''' CVP standard speeds by size; ActualSpeed_From_ActualSpeedIdx subtracts them from 7, the
    ''' six-speed count plus one, to get top-first positions.
    ''' </summary>
    Public CVP_standard_speed(4, 3) As Int16
    Public CVP_ECM_5SPEEDS_VOLTS() As Single = {0, 10, 7.5, 5, 3, 1}
    ''' <summary>
    ''' Bottom-counted standard speeds for the five-step CVP_ECM list: with MaxIdx 6 they become
    ''' positions 1, 3 and 5, whose voltages in CVP_ECM_5SPEEDS_VOLTS are 10, 5 and 1.
    ''' </summary>
    Public CVP_ECM_standard_speed_3() As Int16 = {0, 5, 3, 1}
    Public CFF_ECM_6SPEEDS_VOLTS() As Single = {0, 10, 7.5, 5, 3.5, 2, 1}
    ''' <summary>
    ''' CFF_ECM standard speeds counted from the bottom of the six-step list; with MaxIdx 7 they
    ''' become positions 1, 3 and 6, that is 10 V, 5 V and 1 V in CFF_ECM_6SPEEDS_VOLTS.
    ''' </summary>
    Public CFF_ECM_standard_speed_3() As Int16 = {0, 6, 4, 1}


    Public CRR_ECM_3SPEEDS_VOLTS() As String = {"", " (10V)", " (5V)", " (1V)"}
    ''' <summary>
    ''' With MaxIdx 6 the positions are 1, 3 and 5, which in CRR_ECM_5SPEEDS_VOLTS are 10, 5 and 1
    ''' V, agreeing with the suffix strings on the line above.
    ''' </summary>
    Public CRR_ECM_standard_speed() As Int16 = {0, 5, 3, 1}
    Public CRR_ECM_5SPEEDS_VOLTS() As Single = {0, 10, 7.5, 5, 3, 1}

    Public CRT_ECM_3SPEEDS_VOLTS() As String = {"", " (10V)", " (5V)", " (1V)"}
    Public CRT_standard_speed(3) As Int16
    Public CCN_ECM_standard_speed() As Int16 = {0, 5, 3, 1}
    Public CCN_ECM_3SPEEDS_VOLTS() As String = {"", " (10V)", " (5V)", " (1V)"}
    Public CCN_ECM_5SPEEDS_VOLTS() As Single = {0, 0, 0, 0, 0, 0}
    Public CCN_standard_speed(3, 3, 6) As Int16
    Public CCN_special_speed(3, 3, 6) As Int16

    Public SK_ECM_3SPEEDS_VOLTS() As Single = {0, 0, 0, 0}

    Public SKJ_ECM_5SPEEDS_VOLTS() As Single = {0, 10, 7.5, 5, 3, 1}

    ''' <summary>
    ''' Backing field for LastSpeed, the highest MTO speed number, which the MTO label code counts
    ''' down from.
    ''' </summary>
    Private x_LastSpeed As Int16
    ''' <summary>
    ''' Bottom-counted standard speeds for SKJECM, stored as Single; with MaxIdx 6 they become
    ''' positions 1, 3 and 5.
    ''' </summary>
    Public SKJ_ECM_standard_speed() As Single = {0, 5, 3, 1}
    Public SKJ_ECM_3SPEEDS_VOLTS() As String = {"", " (10V)", " (5V)", " (1V)"}

    ''' <summary>
    ''' Voltage per position of the 17-step MTL_ECM list, highest first, formatted into labels by
    ''' Read_VelocNam.
    ''' </summary>
    Public MTL_ECM_VOLT() As Single = {0, 10, 9.5, 9, 8.5, 8, 7.5, 7, 6.5, 6, 5.5, 5, 4.5, 4, 3.5, 3, 2, 1}
    Public MTL_ECM_standard_speed10(10) As Integer
    Public MTL_ECM_standard_speed5(5) As Integer
    ''' <summary>
    ''' MTL_ECM standard speeds by size and speed; with the five-entry and ten-entry tables above,
    ''' all entries are full-list positions returned by ActualSpeed_From_ActualSpeedIdx.
    ''' </summary>
    Public MTL_ECM_standard_speed3(5, 3) As Integer

    Public dBA_CRSO_in(4, 5, 8) As Int16
    Public dBA_CRSO_out(4, 5, 8) As Int16
    Public dBA_CRSO_global(4, 5, 8) As Int16
    Public dBA_CRSL_in(7, 5, 8) As Single
    Public dBA_CRSL_out(7, 5, 8) As Single
    Public dBA_CRSL_global(7, 5, 8) As Single
    Public dBA_CRSL_ECM_in(4, 15, 8) As Single
    Public dBA_CRSL_ECM_out(4, 15, 8) As Single
    Public dBA_CRSL_ECM_global(4, 15, 8) As Single
    Public m3h_CRSL_ECM(4, 15, 8) As Object
    Public dBA_MTL_ECM_in(5, 17, 13) As Single
    Public dBA_MTL_ECM_out(5, 17, 13) As Single
    Public dBA_MTL_ECM_global(5, 17, 13) As Single
    Public m3h_MTL_ECM(5, 17, 13) As Object
    Public dBA_MTO_in(7, 5, 17) As Int16
    Public dBA_MTO_out(7, 5, 17) As Int16
    Public dBA_MTO_global(7, 5, 17) As Int16
    Public dBA_MTO_EXT_PRESS(17) As Int16
    Public dBA_CRS_ECM_in(3, 19, 11) As Single
    Public dBA_CRS_ECM_out(3, 19, 11) As Single
    Public dBA_CRS_ECM_global(3, 19, 11) As Single
    Public dBA_CRS_ECM_EXT_PRESS(11) As Int16
    Public CRS_ECM_NoiseCriteria(3, 19) As Single
    Public CRS_ECM_NoiseRating(3, 19) As Single
    Public ESP_for_dBA_MTO(7, 3) As Object

    ''' <summary>
    ''' Returns a speed number for option 1 or 2, choosing the table from the current input's speed
    ''' field: when it is 2, option 1 gives 2 and option 2 gives 1; otherwise 4 and 3.
    ''' ActualSpeed_From_ActualSpeedIdx subtracts the result from MaxIdx, and
    ''' GiveSpeedNameToCalcGrid uses it to pick a pole label.
    ''' </summary>
    Public Function ATLAS_standard_speed(ByVal speed As Integer) As Int16
        Dim ATLAS_2_Speed() As Int16 = {0, 2, 1}
        Dim ATLAS_4_Speed() As Int16 = {0, 4, 3}
        If PUBLIC_DEFS.inp(PUBLIC_DEFS.ActualPos).speed = 2 Then
            ATLAS_standard_speed = ATLAS_2_Speed(speed)
        Else
            ATLAS_standard_speed = ATLAS_4_Speed(speed)
        End If
    End Function

    ''' <summary>
    ''' Number of entries in Shown_Speeds for the current input; Def_Params_Of_Speed_Input sets it
    ''' and its label loops run from 1 to this count.
    ''' </summary>
    Public Property NunOfInputSpeeds() As Int16
        Get
            NunOfInputSpeeds = x_NunOfInputSpeeds
        End Get
        Set(ByVal value As Int16)
            x_NunOfInputSpeeds = value
        End Set
    End Property
    Public ActualSpeed As Int16
    Public FirstSpeed As Int16

    ''' <summary>
    ''' Highest MTO speed number, read when building MTO labels; with LastSpeed 5, row 2 is labelled
    ''' speed 4.
    ''' </summary>
    Public Property LastSpeed() As Int16
        Get
            LastSpeed = x_LastSpeed
        End Get
        Set(ByVal value As Int16)
            x_LastSpeed = value
        End Set
    End Property
    ''' <summary>
    ''' Rebuilds the range choices for the current input: all positions are reset to -1, then one
    ''' family branch sets the count and the 3-standard, 5-standard, ALL and m3h positions and
    ''' copies labels into Shown_Speeds. The blocks after the family chain adjust that result in
    ''' order: a per-user CRC override, an added volts-from-performance entry, a copy into
    ''' VelocNam_CRS_ECM, and a test-mode cap of 3 that overrides everything before it.
    ''' </summary>
    Public Sub Def_Params_Of_Speed_Input()
        Dim interspeed As Int16
        Dim ActualInp = PUBLIC_DEFS.inp(PUBLIC_DEFS.ActualPos)
        ' Every position starts at -1 so a range not offered by the chosen family can never equal
        ' a valid Selected_Speed_Range.
        InpPosSpeed_3Standard = -1
        InpPosSpeed_5Standard = -1
        InpPosSpeed_ALL = -1
        InpPosSpeed_m3h = -1
        InpPosSpeed_VOLTS_From_Performance = -1
        InpPosSpeed_1_TO_10V = -1
        InpPosSpeed_1_OF_10V = -1

        ' CRC_ECM offers five ranges with the five-standard choice at position 5 and no ALL range;
        ' labels 1 to 5 come from VelocNam_CRC_ECM through Speed_Range_Names_in_input.
        If IS_CRC_ECM() Then
            NunOfInputSpeeds = 5
            InpPosSpeed_3Standard = 4
            InpPosSpeed_5Standard = 5
            InpPosSpeed_ALL = -1

            ' For the user tested here, when ResaMax is -1 or -2, eleven voltage entries follow:
            ' position 6 is the combined 1-to-10 V list and positions 7 to 16 are the single
            ' voltages 10 V down to 1 V written by Read_VelocNam. InpPosSpeed_1_OF_10V therefore
            ' marks the first single-voltage entry and the count becomes 16.
            If IsUser("MELREMEX") AndAlso ((PUBLIC_DEFS.inp(PUBLIC_DEFS.ActualPos).ResaMax = -1) Or (PUBLIC_DEFS.inp(PUBLIC_DEFS.ActualPos).ResaMax = -2)) Then
                InpPosSpeed_1_TO_10V = NunOfInputSpeeds + 1
                InpPosSpeed_1_OF_10V = InpPosSpeed_1_TO_10V + 1
                NunOfInputSpeeds = NunOfInputSpeeds + 11
            End If
            ' A second user gets only the combined list, so the count grows by one to 6 and
            ' neither single-voltage entries nor InpPosSpeed_1_OF_10V are set.
            If IsUser("GARREREL") AndAlso ((PUBLIC_DEFS.inp(PUBLIC_DEFS.ActualPos).ResaMax = -1) Or (PUBLIC_DEFS.inp(PUBLIC_DEFS.ActualPos).ResaMax = -2)) Then
                InpPosSpeed_1_TO_10V = NunOfInputSpeeds + 1
                NunOfInputSpeeds = NunOfInputSpeeds + 1
            End If
            ' Labels are copied for every range including the added voltage entries, so the label
            ' source must hold at least NunOfInputSpeeds entries.
            For interspeed = 1 To NunOfInputSpeeds
                PUBLIC_DEFS.Shown_Speeds(interspeed) = Speed_Range_Names_in_input(interspeed)
            Next

        ElseIf IS_CFF_ECM() Then
            NunOfInputSpeeds = 5
            InpPosSpeed_3Standard = 4
            InpPosSpeed_ALL = 5
        ElseIf IS_MTL() Or IS_CVP() Or IS_CVP_ECM() Or IS_CRR_ECM() Or IS_CRC() Or IS_CRT() Or IS_CCN() Or IS_CCN_ECM() Or IS_SKJECM() Then
            NunOfInputSpeeds = 5
            InpPosSpeed_3Standard = 4
            InpPosSpeed_ALL = 5
            If (IsUser("MELREMEX")) And IS_CVP_ECM() Then
                If (PUBLIC_DEFS.inp(PUBLIC_DEFS.ActualPos).ResaMax = -1) Or (PUBLIC_DEFS.inp(PUBLIC_DEFS.ActualPos).ResaMax = -2) Then
                    InpPosSpeed_1_TO_10V = NunOfInputSpeeds + 1
                    InpPosSpeed_1_OF_10V = InpPosSpeed_1_TO_10V + 1
                    NunOfInputSpeeds = NunOfInputSpeeds + 11
                End If
            ElseIf (IsUser("GARREREL")) And (IS_CVP_ECM() Or IS_CRR_ECM()) Then
                If (PUBLIC_DEFS.inp(PUBLIC_DEFS.ActualPos).ResaMax = -1) Or (PUBLIC_DEFS.inp(PUBLIC_DEFS.ActualPos).ResaMax = -2) Then
                    InpPosSpeed_1_TO_10V = NunOfInputSpeeds + 1
                    NunOfInputSpeeds = NunOfInputSpeeds + 1
                End If
            End If
            For interspeed = 1 To NunOfInputSpeeds
                PUBLIC_DEFS.Shown_Speeds(interspeed) = Speed_Range_Names_in_input(interspeed)
            Next
        ElseIf IS_CRS_ECM() Then
            ' CRS_ECM adds an airflow-driven range at position 6, so the voltage entries start at
            ' 7: the combined list at 7 and single voltages at 8 to 17, matching
            ' VelocNam_CRS_ECM_ResaMax as Read_VelocNam fills it. Labels here come straight from
            ' that array instead of Speed_Range_Names_in_input.
            NunOfInputSpeeds = 6
            InpPosSpeed_3Standard = 4
            InpPosSpeed_ALL = 5
            InpPosSpeed_m3h = 6

            If IsUser("MELREMEX") AndAlso ((PUBLIC_DEFS.inp(PUBLIC_DEFS.ActualPos).ResaMax = -1) Or (PUBLIC_DEFS.inp(PUBLIC_DEFS.ActualPos).ResaMax = -2)) Then
                InpPosSpeed_1_TO_10V = 7
                InpPosSpeed_1_OF_10V = 8
                NunOfInputSpeeds = NunOfInputSpeeds + 11
            End If

            If IsUser("GARREREL") AndAlso ((PUBLIC_DEFS.inp(PUBLIC_DEFS.ActualPos).ResaMax = -1) Or (PUBLIC_DEFS.inp(PUBLIC_DEFS.ActualPos).ResaMax = -2)) Then
                InpPosSpeed_1_TO_10V = 7
                NunOfInputSpeeds = NunOfInputSpeeds + 1
            End If

            For interspeed = 1 To NunOfInputSpeeds
                PUBLIC_DEFS.Shown_Speeds(interspeed) = PUBLIC_DEFS.VelocNam_CRS_ECM_ResaMax(interspeed)
            Next
        ElseIf IS_CRSL_ECM() Or IS_MTL_ECM() Then
            NunOfInputSpeeds = 6
            InpPosSpeed_3Standard = 4
            InpPosSpeed_ALL = 5
            InpPosSpeed_m3h = 6

            If IsUser("MELREMEX") AndAlso ((PUBLIC_DEFS.inp(PUBLIC_DEFS.ActualPos).ResaMax = -1) Or (PUBLIC_DEFS.inp(PUBLIC_DEFS.ActualPos).ResaMax = -2)) Then
                InpPosSpeed_1_TO_10V = 7
                InpPosSpeed_1_OF_10V = 8
                NunOfInputSpeeds = NunOfInputSpeeds + 11
            End If

            ' For this user the count is set to 7 outright rather than increased, keeping the six
            ' base ranges plus the combined voltage list.
            If IsUser("JALRAREL") AndAlso ((PUBLIC_DEFS.inp(PUBLIC_DEFS.ActualPos).ResaMax = -1) Or (PUBLIC_DEFS.inp(PUBLIC_DEFS.ActualPos).ResaMax = -2)) Then
                InpPosSpeed_1_TO_10V = 7
                NunOfInputSpeeds = 7
            End If
            If IsUser("GARREREL") AndAlso ((PUBLIC_DEFS.inp(PUBLIC_DEFS.ActualPos).ResaMax = -1) Or (PUBLIC_DEFS.inp(PUBLIC_DEFS.ActualPos).ResaMax = -2)) Then
                InpPosSpeed_1_TO_10V = 7
                NunOfInputSpeeds = NunOfInputSpeeds + 1
            End If

            For interspeed = 1 To NunOfInputSpeeds
                PUBLIC_DEFS.Shown_Speeds(interspeed) = PUBLIC_DEFS.VelocNam_CRS_ECM_ResaMax(interspeed)
            Next
        ElseIf IS_CRSO() Or IS_CRSL() Then
            NunOfInputSpeeds = 5
            InpPosSpeed_3Standard = 4
            InpPosSpeed_ALL = 5
            For interspeed = 1 To NunOfInputSpeeds
                PUBLIC_DEFS.Shown_Speeds(interspeed) = Speed_Range_Names_in_input(interspeed)
            Next
        ElseIf IS_ATLAS() Or IS_EXPORT() Then
            NunOfInputSpeeds = 2
            For interspeed = 1 To NunOfInputSpeeds
                PUBLIC_DEFS.Shown_Speeds(interspeed) = Speed_Range_Names_in_input(interspeed)
            Next
        ElseIf IS_ATLAS_ECM() Or IS_EXPORT_ECM() Then
            NunOfInputSpeeds = 7
            InpPosSpeed_ALL = 7
            For interspeed = 1 To NunOfInputSpeeds
                PUBLIC_DEFS.Shown_Speeds(interspeed) = Speed_Range_Names_in_input(interspeed)
            Next
        Else
            NunOfInputSpeeds = 4
            InpPosSpeed_3Standard = 4
            For interspeed = 1 To NunOfInputSpeeds
                PUBLIC_DEFS.Shown_Speeds(interspeed) = Speed_Range_Names_in_input(interspeed)
            Next
        End If


        ' For the tested user on CRC this replaces whatever the family branch set: four ranges, no
        ' ALL, and labels carrying the speed number from CRC_standard_speed, which is passed -1
        ' because the size is not read on this path. With the normal table entries 1 to 3 read
        ' name(5), NAME(3) in upper case and name(1), and entry 4 lists the numbers in reverse
        ' order as name(1,3,5), or (2,4,6) with the special table.
        If IsUser("MELREMEX") AndAlso IS_CRC() Then
            NunOfInputSpeeds = 4
            InpPosSpeed_3Standard = 4
            InpPosSpeed_ALL = -1
            For interspeed = 1 To 3
                Dim S As String = Speed_Range_Names_in_input(interspeed)
                S += "(" & Format(CRC_standard_speed(-1, interspeed), "") & ")"
                If interspeed = 2 Then S = UCase(S)
                PUBLIC_DEFS.Shown_Speeds(interspeed) = S
            Next
            interspeed = 4
            Dim Ss As String = Speed_Range_Names_in_input(interspeed) & "("
            For k As Int16 = 3 To 1 Step -1
                Ss += Format(CRC_standard_speed(-1, k), "")
                If k <> 1 Then Ss += ","
            Next k
            Ss += ")"
            PUBLIC_DEFS.Shown_Speeds(interspeed) = Ss
        End If

        ' When IsUser accepts the listed user string and ResaMax is 0, SKECM, CCN_ECM and CRC_ECM
        ' get one more range at the end for voltage taken from performance data; its position is
        ' stored so GiveSpeedNameToCalcGrid and ActualSpeed_From_ActualSpeedIdx can test for it
        ' before anything else.
        If IsUser("MELREMEX ZENVORO GARREREL JALRAREL OEM") AndAlso ((PUBLIC_DEFS.inp(PUBLIC_DEFS.ActualPos).ResaMax = 0) AndAlso (IS_SKECM() Or IS_CCN_ECM() Or IS_CRC_ECM())) Then
            NunOfInputSpeeds = NunOfInputSpeeds + 1
            InpPosSpeed_VOLTS_From_Performance = NunOfInputSpeeds
            PUBLIC_DEFS.Shown_Speeds(NunOfInputSpeeds) = PUBLIC_DEFS.VelocNam_By_VOLTS
        End If
        ' Speed_Range_Names_in_input reads VelocNam_CRS_ECM for these families, so copying the
        ' resolved labels back keeps later name lookups in step with what was just built.
        If IS_CRS_ECM() Or IS_CRSL_ECM() Then
            For interspeed = 1 To NunOfInputSpeeds
                PUBLIC_DEFS.VelocNam_CRS_ECM(interspeed) = PUBLIC_DEFS.Shown_Speeds(interspeed)
            Next
        End If
        ' Test mode caps the count at 3 after every other rule has run, so Shown_Speeds may still
        ' hold more labels than NunOfInputSpeeds reports.
        If PUBLIC_DEFS.IsDLL_TEST Then
            NunOfInputSpeeds = 3
        End If
    End Sub
    ''' <summary>
    ''' Returns how many speeds the ALL range lists for a fan type code. The checks are independent
    ''' Ifs, so the last match wins and unknown codes keep the default 6. FanType 12 depends on
    ''' size_idx: above 5 gives 3, otherwise 5, so the default -11 gives 5. The IS_CFF_ECM() test
    ''' looks at the current input, not at FanType, and sets 6 for any code not matched by a later
    ''' line.
    ''' </summary>
    Public Function NumOfSpeeds_for_Speed_Range_ALL(ByVal FanType As Int16, Optional ByVal size_idx As Integer = -11) As Int16
        NumOfSpeeds_for_Speed_Range_ALL = 6
        If FanType = 1 Then NumOfSpeeds_for_Speed_Range_ALL = 6 'CRC
        If FanType = 10 Then NumOfSpeeds_for_Speed_Range_ALL = 8 'CRC_ECM
        If FanType = 2 Then NumOfSpeeds_for_Speed_Range_ALL = 6 'CRT
        If FanType = 8 Then NumOfSpeeds_for_Speed_Range_ALL = 3 'ATLAS
        If FanType = 3 Then NumOfSpeeds_for_Speed_Range_ALL = 3 'EXPORT
        If FanType = 4 Then NumOfSpeeds_for_Speed_Range_ALL = 5 'CRS
        If FanType = 9 Then NumOfSpeeds_for_Speed_Range_ALL = 5 'CRS_ECM
        If FanType = 23 Then NumOfSpeeds_for_Speed_Range_ALL = 5 'CRS_LOW_SPEED
        If FanType = 24 Then NumOfSpeeds_for_Speed_Range_ALL = 5 'CRSL_ECM
        If FanType = 5 Then NumOfSpeeds_for_Speed_Range_ALL = 3 'MTO
        If FanType = 13 Then NumOfSpeeds_for_Speed_Range_ALL = 3 'SKE
        If FanType = 22 Then NumOfSpeeds_for_Speed_Range_ALL = 5 'SKJECM
        If FanType = 6 Then NumOfSpeeds_for_Speed_Range_ALL = 6 'CCN
        If FanType = 11 Then NumOfSpeeds_for_Speed_Range_ALL = 5 'CCN_ECM
        If FanType = 25 Then NumOfSpeeds_for_Speed_Range_ALL = 5 'MTL_ECM
        If FanType = 12 Then
            If size_idx > 5 Then
                NumOfSpeeds_for_Speed_Range_ALL = 3
            Else
                NumOfSpeeds_for_Speed_Range_ALL = 5
            End If
        End If
        If FanType = 7 Then NumOfSpeeds_for_Speed_Range_ALL = 6 'CVP
        If IS_CFF_ECM() Then NumOfSpeeds_for_Speed_Range_ALL = 6
        If FanType = 14 Then NumOfSpeeds_for_Speed_Range_ALL = 5 'CVP_ECM
        If FanType = 21 Then NumOfSpeeds_for_Speed_Range_ALL = 5 'CRR_ECM
        If FanType = 15 Then NumOfSpeeds_for_Speed_Range_ALL = 4 'ATLAS_ECM
        If FanType = 16 Then NumOfSpeeds_for_Speed_Range_ALL = 6 'EXPORT_ECM
        If FanType = 17 Then NumOfSpeeds_for_Speed_Range_ALL = 4
        If FanType = 18 Then NumOfSpeeds_for_Speed_Range_ALL = 6

    End Function


    ''' <summary>
    ''' Converts a results-grid row index into a speed position in the family's full list, based on
    ''' Selected_Speed_Range. For standard ranges most families subtract a bottom-counted table
    ''' value from MaxIdx, the ALL count plus one; CRC_ECM standard speed 2 gives 9 - 4 = 5. The
    ''' volts-from-performance range and unhandled families return the index unchanged, and the ECM
    ''' families 9, 24 and 25 use their own mapping further down for every range.
    ''' </summary>
    Public Function ActualSpeed_From_ActualSpeedIdx(ByVal FanType As Int16, ByVal ActualSpeedIdx As Int16) As Int16
        ' Tested first so the volts-from-performance range returns the index unchanged whatever
        ' the fan type.
        If Selected_Speed_Range = InpPosSpeed_VOLTS_From_Performance Then
            ActualSpeed_From_ActualSpeedIdx = ActualSpeedIdx
            Exit Function
        End If
        If Not Selected_Speed_Range = InpPosSpeed_ALL Then
            Dim MaxIdx As Int16
            ' MaxIdx is computed without a size, so for FanType 12 it uses the default size and
            ' equals 6; the MTO branch below does not use it.
            MaxIdx = NumOfSpeeds_for_Speed_Range_ALL(FanType) + 1
            If FanType = 12 Then 'MTO
                ' For MTO sizes above 5 the index is the speed; for smaller sizes standard speeds
                ' 1, 2 and 3 map to 1, 3 and 5. An index outside 1 to 3 falls through the later
                ' tests to the identity at the end.
                If PUBLIC_DEFS.mdIdx > 5 Then
                    ActualSpeed_From_ActualSpeedIdx = ActualSpeedIdx
                    Exit Function
                End If
                If ActualSpeedIdx = 1 Then ActualSpeed_From_ActualSpeedIdx = 1 : Exit Function
                If ActualSpeedIdx = 2 Then ActualSpeed_From_ActualSpeedIdx = 3 : Exit Function
                If ActualSpeedIdx = 3 Then ActualSpeed_From_ActualSpeedIdx = 5 : Exit Function
            End If
            If FanType = 10 Then 'CRC_ECM
                ' Five-standard range: index 2 gives 9 - CRC_ECM_standard_5_speed(2) = 9 - 6 = 3,
                ' the 7.5 V entry.
                If Selected_Speed_Range = InpPosSpeed_5Standard Then
                    ActualSpeed_From_ActualSpeedIdx = MaxIdx - CRC_ECM_standard_5_speed(ActualSpeedIdx)
                ElseIf Selected_Speed_Range >= InpPosSpeed_1_OF_10V And InpPosSpeed_1_OF_10V > 0 Then
                    ActualSpeed_From_ActualSpeedIdx = ActualSpeedIdx
                ElseIf Selected_Speed_Range = InpPosSpeed_1_TO_10V Then
                    ActualSpeed_From_ActualSpeedIdx = ActualSpeedIdx
                Else
                    ActualSpeed_From_ActualSpeedIdx = MaxIdx - CRC_ECM_standard_speed(ActualSpeedIdx)
                End If
                Exit Function
            End If
            If FanType = 7 Then 'CVP
                ' Size-dependent tables use PUBLIC_DEFS.mdIdx as the size, so it must be set for
                ' the current selection before this function is called.
                ActualSpeed_From_ActualSpeedIdx = MaxIdx - CVP_standard_speed(PUBLIC_DEFS.mdIdx, ActualSpeedIdx)
                Exit Function
            End If
            If FanType = 14 Then 'CVP_ECM
                ActualSpeed_From_ActualSpeedIdx = MaxIdx - CVP_ECM_standard_speed_3(ActualSpeedIdx)
                Exit Function
            End If
            If FanType = 20 Then 'CFF_ECM
                ActualSpeed_From_ActualSpeedIdx = MaxIdx - CFF_ECM_standard_speed_3(ActualSpeedIdx)
                Exit Function
            End If
            If FanType = 21 Then 'CRR_ECM
                ActualSpeed_From_ActualSpeedIdx = MaxIdx - CRR_ECM_standard_speed(ActualSpeedIdx)
                Exit Function
            End If
            If FanType = 6 Then 'CCN
                ' The CCN lookup is also keyed by coil type, taken from PUBLIC_DEFS.CoilType.
                ActualSpeed_From_ActualSpeedIdx = MaxIdx - CCN_STD_SPEED(ActualSpeedIdx, PUBLIC_DEFS.mdIdx, PUBLIC_DEFS.CoilType)
                Exit Function
            End If
            If FanType = 22 Then 'SKJECM
                ActualSpeed_From_ActualSpeedIdx = MaxIdx - SKJ_ECM_standard_speed(ActualSpeedIdx)
                Exit Function
            End If
            If FanType = 11 Then 'CCN_ECM
                ActualSpeed_From_ActualSpeedIdx = MaxIdx - CCN_ECM_standard_speed(ActualSpeedIdx)
                Exit Function
            End If
            If FanType = 1 Then 'CRC
                ActualSpeed_From_ActualSpeedIdx = MaxIdx - CRC_standard_speed(PUBLIC_DEFS.mdIdx, ActualSpeedIdx)
                Exit Function
            End If
            If FanType = 2 Then 'CRT
                ActualSpeed_From_ActualSpeedIdx = MaxIdx - CRT_standard_speed(ActualSpeedIdx)
                Exit Function
            End If
            If FanType = 4 Then 'CRS
                ActualSpeed_From_ActualSpeedIdx = MaxIdx - CRS_standard_speed(PUBLIC_DEFS.mdIdx, ActualSpeedIdx)
                Exit Function
            End If
            If FanType = 23 Then 'CRS_LOW_SPEED
                ActualSpeed_From_ActualSpeedIdx = MaxIdx - CRSL_standard_speed(PUBLIC_DEFS.mdIdx, ActualSpeedIdx)
                Exit Function
            End If
            If FanType = 15 Then 'ATLAS_ECM
                ActualSpeed_From_ActualSpeedIdx = MaxIdx - ATLAS_standard_speed(ActualSpeedIdx)
                Exit Function
            End If
            If FanType = 17 Then
                ActualSpeed_From_ActualSpeedIdx = MaxIdx - ATLAS_standard_speed(ActualSpeedIdx)
                Exit Function
            End If
        End If
        ' The three ECM families with long voltage lists reach this point for every range,
        ' including ALL, because none of them is handled in the block above.
        If FanType = 9 Then 'CRS_ECM
            If (Selected_Speed_Range = InpPosSpeed_ALL) Then
                ActualSpeed_From_ActualSpeedIdx = CRS_ECM_standard_speed5(ActualSpeedIdx)
            ElseIf (Selected_Speed_Range = InpPosSpeed_3Standard) Then
                ActualSpeed_From_ActualSpeedIdx = CRS_ECM_standard_speed3(PUBLIC_DEFS.mdIdx, ActualSpeedIdx)
            ElseIf (Selected_Speed_Range = InpPosSpeed_m3h) Then
                ActualSpeed_From_ActualSpeedIdx = CRS_ECM_Speed_from_m3h()
            ElseIf (Selected_Speed_Range = InpPosSpeed_1_TO_10V) Then
                ' Doubling minus one samples every other full-list entry: indices 1 to 10 give
                ' positions 1, 3, 5 up to 19.
                ActualSpeed_From_ActualSpeedIdx = ActualSpeedIdx * 2 - 1
            ElseIf (Selected_Speed_Range >= InpPosSpeed_1_OF_10V) And InpPosSpeed_1_OF_10V > 0 Then
                ActualSpeed_From_ActualSpeedIdx = ActualSpeedIdx * 2 - 1
            Else
                ' Any other range: indices 1 to 3 are standard speeds looked up by size, higher
                ' indices are used as they stand.
                If ActualSpeedIdx <= 3 Then
                    ActualSpeed_From_ActualSpeedIdx = CRS_ECM_standard_speed3(PUBLIC_DEFS.mdIdx, ActualSpeedIdx)
                Else
                    ActualSpeed_From_ActualSpeedIdx = ActualSpeedIdx
                End If
            End If
        ElseIf FanType = 24 Then  'CRSL_ECM
            If Selected_Speed_Range = InpPosSpeed_ALL Then
                ActualSpeed_From_ActualSpeedIdx = CRSL_ECM_standard_speed5(ActualSpeedIdx)
            ElseIf (Selected_Speed_Range = InpPosSpeed_3Standard) Then
                ActualSpeed_From_ActualSpeedIdx = CRSL_ECM_standard_speed3(PUBLIC_DEFS.mdIdx, ActualSpeedIdx)
            ElseIf (Selected_Speed_Range = InpPosSpeed_m3h) Then
                ActualSpeed_From_ActualSpeedIdx = CRSL_ECM_Speed_from_m3h()
            ElseIf Selected_Speed_Range = InpPosSpeed_1_TO_10V Then
                ' The low-speed ECM family takes the combined voltage range from its ten-entry
                ' table, while a single-voltage choice still uses the doubling rule.
                ActualSpeed_From_ActualSpeedIdx = CRSL_ECM_standard_speed10(ActualSpeedIdx)
            ElseIf (Selected_Speed_Range >= InpPosSpeed_1_OF_10V) And (InpPosSpeed_1_OF_10V > 0) Then
                ActualSpeed_From_ActualSpeedIdx = ActualSpeedIdx * 2 - 1
            Else
                If ActualSpeedIdx <= 3 Then
                    ActualSpeed_From_ActualSpeedIdx = CRSL_ECM_standard_speed3(PUBLIC_DEFS.mdIdx, ActualSpeedIdx)
                Else
                    ActualSpeed_From_ActualSpeedIdx = ActualSpeedIdx
                End If
            End If
        ElseIf FanType = 25 Then  'MTL_ECM
            If Selected_Speed_Range = InpPosSpeed_ALL Then
                ActualSpeed_From_ActualSpeedIdx = MTL_ECM_standard_speed5(ActualSpeedIdx)
            ElseIf (Selected_Speed_Range = InpPosSpeed_3Standard) Then
                ActualSpeed_From_ActualSpeedIdx = MTL_ECM_standard_speed3(PUBLIC_DEFS.mdIdx, ActualSpeedIdx)
            ElseIf (Selected_Speed_Range = InpPosSpeed_m3h) Then
                ActualSpeed_From_ActualSpeedIdx = MTL_ECM_Speed_from_m3h()
            ElseIf Selected_Speed_Range = InpPosSpeed_1_TO_10V Then
                ActualSpeed_From_ActualSpeedIdx = MTL_ECM_standard_speed10(ActualSpeedIdx)
            ElseIf (Selected_Speed_Range >= InpPosSpeed_1_OF_10V) And (InpPosSpeed_1_OF_10V > 0) Then
                ActualSpeed_From_ActualSpeedIdx = ActualSpeedIdx * 2 - 1
            Else
                If ActualSpeedIdx <= 3 Then
                    ActualSpeed_From_ActualSpeedIdx = MTL_ECM_standard_speed3(PUBLIC_DEFS.mdIdx, ActualSpeedIdx)
                Else
                    ActualSpeed_From_ActualSpeedIdx = ActualSpeedIdx
                End If
            End If
        Else
            ActualSpeed_From_ActualSpeedIdx = ActualSpeedIdx
        End If

    End Function

    ''' <summary>
    ''' Picks the label array for the current family and returns entry speed; speed is passed ByRef
    ''' but only read. CRR_ECM shares the CRC_ECM labels and CCN_ECM shares the CRS labels. The
    ''' array is chosen from the current input, not from an argument, so the result depends on which
    ''' input is active.
    ''' </summary>
    Public Function Speed_Range_Names_in_input(ByRef speed As Int16) As String
        If IS_CRC() Or IS_CRT() Or IS_CCN() Or IS_CVP() Or IS_CFF_ECM() Then
            Speed_Range_Names_in_input = PUBLIC_DEFS.VelocNam_CRC_CCN(speed)
        ElseIf IS_CRC_ECM() Then
            Speed_Range_Names_in_input = PUBLIC_DEFS.VelocNam_CRC_ECM(speed)
        ElseIf IS_CVP_ECM() Or IS_SKJECM() Then
            Speed_Range_Names_in_input = PUBLIC_DEFS.VelocNam_CVP_ECM(speed)
        ElseIf IS_CRSO() Or IS_CRSL() Or IS_CCN_ECM() Then
            Speed_Range_Names_in_input = PUBLIC_DEFS.VelocNam_CRS(speed)
        ElseIf IS_CRS_ECM() Or IS_CRSL_ECM() Or IS_MTL_ECM() Then
            Speed_Range_Names_in_input = PUBLIC_DEFS.VelocNam_CRS_ECM(speed)
        ElseIf IS_CRR_ECM() Then
            Speed_Range_Names_in_input = PUBLIC_DEFS.VelocNam_CRC_ECM(speed)
        ElseIf IS_MTL() Then
            Speed_Range_Names_in_input = PUBLIC_DEFS.VelocNam_MTO(speed)
        ElseIf IS_ATLAS() Then
            Speed_Range_Names_in_input = PUBLIC_DEFS.VelocNam_ATLAS(speed)
        ElseIf IS_EXPORT() Then
            Speed_Range_Names_in_input = PUBLIC_DEFS.VelocNam_EXPORT(speed)
        ElseIf IS_ATLAS_ECM() Then
            Speed_Range_Names_in_input = PUBLIC_DEFS.VelocNam_ATLAS_ECM(speed)
        ElseIf IS_EXPORT_ECM() Then
            Speed_Range_Names_in_input = PUBLIC_DEFS.VelocNam_EXPORT_ECM(speed)
        Else
            Speed_Range_Names_in_input = PUBLIC_DEFS.VelocNam(speed)
        End If
    End Function
    ''' <summary>
    ''' Builds the grid label for a row of the ALL range. Most families turn the row index into a
    ''' bottom-counted speed number, for six-step lists 7 minus the index, show that number or its
    ''' voltage, and append the short standard-speed name when it is one of the three standard
    ''' speeds. An unmatched FanType returns an empty string. IS_MTL_ECM() reads the current input
    ''' rather than FanType.
    ''' </summary>
    Public Function GiveSpeedNameToCalcGrid2_ALL(ByVal FanType As Int16, ByVal ActualSpeedIdx As Int16) As String
        Dim interMT As Integer
        Dim interFan As Integer
        GiveSpeedNameToCalcGrid2_ALL = ""
        If FanType = 7 Then 'CVP
            ' CVP: row 1 gives speed 6; if 6 equals the size's standard speed at position k, short
            ' name k is appended.
            interMT = 7 - ActualSpeedIdx
            GiveSpeedNameToCalcGrid2_ALL = Str(interMT)
            For interFan = 1 To 3
                If interMT = CVP_standard_speed(PUBLIC_DEFS.mdIdx, interFan) Then
                    GiveSpeedNameToCalcGrid2_ALL += " " & PUBLIC_DEFS.ShortVelocNam(interFan)
                    Exit For
                End If
            Next
        End If
        If FanType = 14 Then 'CVP_ECM
            ' The label is the voltage alone; row 3 gives 5 V.
            interMT = 6 - ActualSpeedIdx
            GiveSpeedNameToCalcGrid2_ALL = CStr(CVP_ECM_5SPEEDS_VOLTS(ActualSpeedIdx)) & " V"
        End If
        If FanType = 20 Then 'CFF_ECM
            interMT = 7 - ActualSpeedIdx
            GiveSpeedNameToCalcGrid2_ALL = CStr(CFF_ECM_6SPEEDS_VOLTS(ActualSpeedIdx)) & " V"
            For interFan = 1 To 3
                If interMT = CFF_ECM_standard_speed_3(interFan) Then
                    GiveSpeedNameToCalcGrid2_ALL += " " & PUBLIC_DEFS.ShortVelocNam(interFan)
                    Exit For
                End If
            Next
        End If
        If FanType = 21 Then 'CRR_ECM
            interMT = 6 - ActualSpeedIdx
            GiveSpeedNameToCalcGrid2_ALL = CStr(CRR_ECM_5SPEEDS_VOLTS(ActualSpeedIdx)) & " V"
        End If
        If FanType = 1 Then 'CRC
            interMT = 7 - ActualSpeedIdx
            GiveSpeedNameToCalcGrid2_ALL = Str(interMT)
            For interFan = 1 To 3
                If interMT = CRC_standard_speed(PUBLIC_DEFS.mdIdx, interFan) Then
                    GiveSpeedNameToCalcGrid2_ALL += " " & PUBLIC_DEFS.ShortVelocNam(interFan)
                    Exit For
                End If
            Next
        End If
        If (FanType = 10) Then 'CRC_ECM
            ' CRC_ECM: row 5 shows 5.0V and, since 9 - 5 = 4 equals standard speed 2, appends
            ' short name 2; row 2 shows 8.5V with no suffix.
            GiveSpeedNameToCalcGrid2_ALL = Format(CRC_ECM_8SPEEDS_VOLTS(ActualSpeedIdx), "0.0") & "V"
            interMT = 9 - ActualSpeedIdx
            For interFan = 1 To 3
                If interMT = CRC_ECM_standard_speed(interFan) Then
                    GiveSpeedNameToCalcGrid2_ALL += " " & PUBLIC_DEFS.ShortVelocNam(interFan)
                    Exit For
                End If
            Next
        End If
        If FanType = 6 Then 'CCN
            interMT = 7 - ActualSpeedIdx
            GiveSpeedNameToCalcGrid2_ALL = Str(interMT)
            For interFan = 1 To 3
                If interMT = CCN_STD_SPEED(interFan, PUBLIC_DEFS.mdIdx, PUBLIC_DEFS.CoilType) Then
                    GiveSpeedNameToCalcGrid2_ALL += " " & PUBLIC_DEFS.ShortVelocNam(interFan)
                    Exit For
                End If
            Next
        End If
        If FanType = 11 Then 'CCN_ECM
            interMT = 6 - ActualSpeedIdx
            GiveSpeedNameToCalcGrid2_ALL = Str(interMT)
            For interFan = 1 To 3
                If interMT = CCN_ECM_standard_speed(interFan) Then
                    GiveSpeedNameToCalcGrid2_ALL += " " & PUBLIC_DEFS.ShortVelocNam(interFan)
                    Exit For
                End If
            Next
        End If
        If FanType = 22 Then 'SKJECM
            interMT = 6 - ActualSpeedIdx
            GiveSpeedNameToCalcGrid2_ALL = Str(interMT)
            For interFan = 1 To 3
                If interMT = SKJ_ECM_standard_speed(interFan) Then
                    GiveSpeedNameToCalcGrid2_ALL += " " & PUBLIC_DEFS.ShortVelocNam(interFan)
                    Exit For
                End If
            Next
        End If
        If (FanType = 2) Then 'CRT
            interMT = 7 - ActualSpeedIdx
            GiveSpeedNameToCalcGrid2_ALL = Str(interMT)
            For interFan = 1 To 3
                If interMT = CRT_standard_speed(interFan) Then
                    GiveSpeedNameToCalcGrid2_ALL += " " & PUBLIC_DEFS.ShortVelocNam(interFan)
                    Exit For
                End If
            Next
        End If
        If (FanType = 4) Then 'CRS
            interMT = 6 - ActualSpeedIdx
            GiveSpeedNameToCalcGrid2_ALL = Str(interMT)
            For interFan = 1 To 3
                If interMT = CRS_standard_speed(PUBLIC_DEFS.mdIdx, interFan) Then
                    GiveSpeedNameToCalcGrid2_ALL += " " & PUBLIC_DEFS.ShortVelocNam(interFan)
                    Exit For
                End If
            Next
        End If
        If (FanType = 23) Then 'CRS_LOW_SPEED
            interMT = 6 - ActualSpeedIdx
            GiveSpeedNameToCalcGrid2_ALL = Str(interMT)
            For interFan = 1 To 3
                If interMT = CRSL_standard_speed(PUBLIC_DEFS.mdIdx, interFan) Then
                    GiveSpeedNameToCalcGrid2_ALL += " " & PUBLIC_DEFS.ShortVelocNam(interFan)
                    Exit For
                End If
            Next
        End If
        If (FanType = 9) Then 'CRS_ECM
            ' CRS_ECM labels only rows that are standard speeds: row r is mapped to entry 6 - r of
            ' the five-entry ALL table and compared with the size's three standard speeds; other
            ' rows return an empty string, and GiveSpeedNameToCalcGrid adds it after the voltage
            ' label.
            interMT = 6 - ActualSpeedIdx
            For interFan = 1 To 3
                If (CRS_ECM_standard_speed5(interMT) = CRS_ECM_standard_speed3(PUBLIC_DEFS.mdIdx, interFan)) Then
                    GiveSpeedNameToCalcGrid2_ALL = PUBLIC_DEFS.ShortVelocNam(interFan)
                    Exit For
                End If
            Next
        End If
        If (FanType = 24) Then 'CRSL_ECM
            interMT = 6 - ActualSpeedIdx
            For interFan = 1 To 3
                If (CRSL_ECM_standard_speed5(interMT) = CRSL_ECM_standard_speed3(PUBLIC_DEFS.mdIdx, interFan)) Then
                    GiveSpeedNameToCalcGrid2_ALL = PUBLIC_DEFS.ShortVelocNam(interFan)
                    Exit For
                End If
            Next
        End If
        If IS_MTL_ECM() Then 'MTL_ECM
            interMT = 6 - ActualSpeedIdx
            For interFan = 1 To 3
                If (MTL_ECM_standard_speed5(interMT) = MTL_ECM_standard_speed3(PUBLIC_DEFS.mdIdx, interFan)) Then
                    GiveSpeedNameToCalcGrid2_ALL = PUBLIC_DEFS.ShortVelocNam(interFan)
                    Exit For
                End If
            Next
        End If
        If (FanType = 12) Then 'MTO
            ' MTO counts down from LastSpeed: with LastSpeed 5, row 1 is speed 5 and row 5 is
            ' speed 1.
            interMT = LastSpeed - ActualSpeedIdx + 1
            GiveSpeedNameToCalcGrid2_ALL = Str(interMT)
        End If
    End Function
    ''' <summary>
    ''' Returns the label for a grid row under the selected range. The ElseIf order sets precedence:
    ''' volts-from-performance first, then ATLAS and EXPORT families, the three long-list ECM
    ''' families by FanType, the ALL range for the rest, the tested user's CRC format,
    ''' five-standard, voltage ranges, per-family three-standard forms, and finally the plain short
    ''' name.
    ''' </summary>
    Public Function GiveSpeedNameToCalcGrid(ByVal FanType As Int16, ByVal ActualSpeedIdx As Int16) As String
        GiveSpeedNameToCalcGrid = ""
        If Selected_Speed_Range = InpPosSpeed_VOLTS_From_Performance Then
            ' ActualVolt is a shared value, so every row gets the same text, such as 6.50 V.
            GiveSpeedNameToCalcGrid = Format(ActualVolt, "0.00") & " V"
        ElseIf IS_ATLAS() Or IS_EXPORT() Then
            Dim Ss As String
            Dim OrdineScelta As Int16
            ' The option becomes a speed number and then a pole label; with an input speed of 2,
            ' row 1 reads 6p and row 2 reads 8p, otherwise 4p and 6p.
            OrdineScelta = ATLAS_standard_speed(ActualSpeedIdx)
            Ss = ""
            Dim SpeedString() As String = {"", "8p", "6p", "6p", "4p"}
            Ss = SpeedString(OrdineScelta)
            GiveSpeedNameToCalcGrid = Ss
        ElseIf IS_ATLAS_ECM() Or IS_EXPORT_ECM() Then
            Dim Ss As String
            Ss = ActualSpeedIdx & " (" & Shown_Speeds(ActualSpeedIdx) & ")"
            GiveSpeedNameToCalcGrid = Ss
        ElseIf FanType = 9 Then
            ' The voltage label of the mapped full-list position is built first and then reshaped
            ' by range: standard rows become short name plus voltage in parentheses, ALL rows gain
            ' the standard-speed name, and voltage ranges are relabelled from the doubled index.
            GiveSpeedNameToCalcGrid = PUBLIC_DEFS.VelocNam_CRS_ECM_19(ActualSpeed_From_ActualSpeedIdx(FanType, ActualSpeedIdx))
            If Selected_Speed_Range <= InpPosSpeed_3Standard Then
                GiveSpeedNameToCalcGrid = PUBLIC_DEFS.ShortVelocNam(ActualSpeedIdx) & " (" & GiveSpeedNameToCalcGrid & ")"
            ElseIf Selected_Speed_Range = InpPosSpeed_ALL Then
                GiveSpeedNameToCalcGrid += " " & GiveSpeedNameToCalcGrid2_ALL(FanType, ActualSpeedIdx)
            ElseIf Selected_Speed_Range = InpPosSpeed_1_TO_10V Then
                GiveSpeedNameToCalcGrid = VelocNam_CRS_ECM_19(ActualSpeedIdx * 2 - 1)
            ElseIf (Selected_Speed_Range >= InpPosSpeed_1_OF_10V) And (InpPosSpeed_1_OF_10V > 0) Then
                GiveSpeedNameToCalcGrid = VelocNam_CRS_ECM_19(ActualSpeedIdx * 2 - 1)
            End If
        ElseIf FanType = 24 Then  'CRSL_ECM
            ' Same pattern with the low-speed labels; both voltage ranges take their label
            ' position from CRSL_ECM_standard_speed10.
            GiveSpeedNameToCalcGrid = PUBLIC_DEFS.VelocNam_CRSL_ECM_15(ActualSpeed_From_ActualSpeedIdx(FanType, ActualSpeedIdx))
            If Selected_Speed_Range <= InpPosSpeed_3Standard Then
                GiveSpeedNameToCalcGrid = PUBLIC_DEFS.ShortVelocNam(ActualSpeedIdx) & " (" & GiveSpeedNameToCalcGrid & ")"
            ElseIf Selected_Speed_Range = InpPosSpeed_ALL Then
                GiveSpeedNameToCalcGrid += " " & GiveSpeedNameToCalcGrid2_ALL(FanType, ActualSpeedIdx)
            ElseIf Selected_Speed_Range = InpPosSpeed_1_TO_10V Then
                GiveSpeedNameToCalcGrid = PUBLIC_DEFS.VelocNam_CRSL_ECM_15(CRSL_ECM_standard_speed10(ActualSpeedIdx))
            ElseIf (Selected_Speed_Range >= InpPosSpeed_1_OF_10V) And (InpPosSpeed_1_OF_10V > 0) Then
                GiveSpeedNameToCalcGrid = PUBLIC_DEFS.VelocNam_CRSL_ECM_15(CRSL_ECM_standard_speed10(ActualSpeedIdx))
            End If
        ElseIf FanType = 25 Then  'MTL_ECM
            ' Same pattern for MTL_ECM; in the ALL range the voltage label is kept without a
            ' standard-speed name.
            GiveSpeedNameToCalcGrid = PUBLIC_DEFS.VelocNam_MTL_ECM_17(ActualSpeed_From_ActualSpeedIdx(FanType, ActualSpeedIdx))
            If Selected_Speed_Range <= InpPosSpeed_3Standard Then
                GiveSpeedNameToCalcGrid = PUBLIC_DEFS.ShortVelocNam(ActualSpeedIdx) & " (" & GiveSpeedNameToCalcGrid & ")"
            ElseIf Selected_Speed_Range = InpPosSpeed_ALL Then
            ElseIf Selected_Speed_Range = InpPosSpeed_1_TO_10V Then
                GiveSpeedNameToCalcGrid = PUBLIC_DEFS.VelocNam_MTL_ECM_17(MTL_ECM_standard_speed10(ActualSpeedIdx))
            ElseIf (Selected_Speed_Range >= InpPosSpeed_1_OF_10V) And (InpPosSpeed_1_OF_10V > 0) Then
                GiveSpeedNameToCalcGrid = PUBLIC_DEFS.VelocNam_MTL_ECM_17(MTL_ECM_standard_speed10(ActualSpeedIdx))
            End If
        ElseIf (Selected_Speed_Range = InpPosSpeed_ALL) Then
            ' Remaining families share the ALL-range label builder above.
            GiveSpeedNameToCalcGrid = GiveSpeedNameToCalcGrid2_ALL(FanType, ActualSpeedIdx)
        ElseIf IsUser("MELREMEX") AndAlso IS_CRC() Then
            ' The tested user's CRC row shows its speed number, so with the normal table row 2
            ' reads NAME(3) in upper case, matching the labels Def_Params_Of_Speed_Input built.
            GiveSpeedNameToCalcGrid = PUBLIC_DEFS.ShortVelocNam(ActualSpeedIdx)
            GiveSpeedNameToCalcGrid += "(" & Format(CRC_standard_speed(-1, ActualSpeedIdx), "") & ")"
            If ActualSpeedIdx = 2 Then GiveSpeedNameToCalcGrid = UCase(GiveSpeedNameToCalcGrid)
        ElseIf Selected_Speed_Range = InpPosSpeed_5Standard Then
            ' Five-standard rows show the voltage and, when the matching bottom-counted position
            ' is a standard speed, its short name: row 3 gives 5.0V plus short name 2, row 2 gives
            ' 7.5V alone.
            GiveSpeedNameToCalcGrid = Format(CRC_ECM_5SPEEDS_VOLTS(ActualSpeedIdx), "0.0") & "V"
            Dim DesiredDontEXSpeed As Int16
            Dim interFan As Int16
            DesiredDontEXSpeed = CRC_ECM_standard_5_speed(ActualSpeedIdx)
            For interFan = 1 To 3
                If DesiredDontEXSpeed = CRC_ECM_standard_speed(interFan) Then
                    GiveSpeedNameToCalcGrid += " " & PUBLIC_DEFS.ShortVelocNam(interFan)
                    Exit For
                End If
            Next
        ElseIf (IS_CRC_ECM() Or IS_CVP_ECM() Or IS_CRR_ECM()) And (Selected_Speed_Range = InpPosSpeed_1_TO_10V) Then
            ' The combined voltage range lists 10 V down to 1 V, so row r reads 11 - r volts, e.g.
            ' row 4 reads 7 V.
            GiveSpeedNameToCalcGrid = (CStr(11 - ActualSpeedIdx)) & " V"
        ElseIf (IS_CRC_ECM() Or IS_CVP_ECM()) And (Selected_Speed_Range >= InpPosSpeed_1_OF_10V) And InpPosSpeed_1_OF_10V > 0 Then
            GiveSpeedNameToCalcGrid = (CStr(11 - ActualSpeedIdx)) & " V"
        ElseIf IS_CVP_ECM() And (Selected_Speed_Range <= InpPosSpeed_3Standard) Then
            Dim ECMConroZenvoRo() As Integer = {0, 10, 5, 1}
            ' Fixed 10, 5 and 1 V for the three standard rows; the CFF_ECM branch below shows the
            ' same values without parentheses.
            GiveSpeedNameToCalcGrid = PUBLIC_DEFS.ShortVelocNam(ActualSpeedIdx) & " (" & CStr(ECMConroZenvoRo(ActualSpeedIdx)) & " V)"

        ElseIf IS_CFF_ECM() And (Selected_Speed_Range <= InpPosSpeed_3Standard) Then
            Dim ECMConroZenvoRo() As Integer = {0, 10, 5, 1}
            GiveSpeedNameToCalcGrid = PUBLIC_DEFS.ShortVelocNam(ActualSpeedIdx) & " " & CStr(ECMConroZenvoRo(ActualSpeedIdx)) & " V"
        ElseIf IS_CRC_ECM() And (Selected_Speed_Range <= InpPosSpeed_3Standard) Then
            GiveSpeedNameToCalcGrid = PUBLIC_DEFS.ShortVelocNam(ActualSpeedIdx) & CRC_ECM_3SPEEDS_VOLTS(ActualSpeedIdx)
        ElseIf IS_CRR_ECM() And (Selected_Speed_Range <= InpPosSpeed_3Standard) Then
            GiveSpeedNameToCalcGrid = PUBLIC_DEFS.ShortVelocNam(ActualSpeedIdx) & CRR_ECM_3SPEEDS_VOLTS(ActualSpeedIdx)
        ElseIf IS_SKECM() And (Selected_Speed_Range <= InpPosSpeed_3Standard) Then
            GiveSpeedNameToCalcGrid = PUBLIC_DEFS.ShortVelocNam(ActualSpeedIdx) & " (" & CStr(SK_ECM_3SPEEDS_VOLTS(ActualSpeedIdx)) & " V)"
        ElseIf IS_SKJECM() And (Selected_Speed_Range <= InpPosSpeed_3Standard) Then
            GiveSpeedNameToCalcGrid = PUBLIC_DEFS.ShortVelocNam(ActualSpeedIdx) & " (" & CStr(SK_ECM_3SPEEDS_VOLTS(ActualSpeedIdx)) & " V)"
        ElseIf IS_CCN_ECM() And (Selected_Speed_Range <= InpPosSpeed_3Standard) Then
            GiveSpeedNameToCalcGrid = PUBLIC_DEFS.ShortVelocNam(ActualSpeedIdx) & CCN_ECM_3SPEEDS_VOLTS(ActualSpeedIdx)
        ElseIf IS_CRTECM() And (Selected_Speed_Range <= InpPosSpeed_3Standard) Then
            GiveSpeedNameToCalcGrid = PUBLIC_DEFS.ShortVelocNam(ActualSpeedIdx) & CRT_ECM_3SPEEDS_VOLTS(ActualSpeedIdx)
        Else
            GiveSpeedNameToCalcGrid = PUBLIC_DEFS.ShortVelocNam(ActualSpeedIdx)
        End If
    End Function
    ''' <summary>
    ''' Loads the speed-range labels. Each FramLin call takes the next entry of the block opened by
    ''' FrameParm(93), so the number and order of calls, including the bare calls whose result is
    ''' dropped, must match that block. The tail builds voltage labels from the VOLT tables, so
    ''' CRS_ECM_VOLT and the three FullNumOfSpeeds counts must be set before this runs.
    ''' </summary>
    Public Sub Read_VelocNam()
        Dim Idx As Int32
        FrameParm(93)
        For Idx = 1 To 5
            VelocNam_CRC_CCN(Idx) = FramLin()
            VelocNam_CRS(Idx) = VelocNam_CRC_CCN(Idx)
        Next
        ' The sixth entry replaces entry 5 of VelocNam_CRS only, so CRS shares labels 1 to 4 with
        ' CRC and CCN but has its own fifth.
        VelocNam_CRS(5) = FramLin()

        For Idx = 1 To 5
            VelocNam_CRC_ECM(Idx) = VelocNam_CRS(Idx)
        Next
        ' The entry is still read to keep later reads aligned, then replaced by the fixed
        ' combined-voltage label.
        VelocNam_CRC_ECM(6) = FramLin()
        VelocNam_CRC_ECM(6) = "1 V    2 V ... 9 V   10 V"
        ' Positions 7 to 16 get single voltages from 10 V down to 1 V (Idx 10 goes to 7, Idx 1 to
        ' 16), matching InpPosSpeed_1_OF_10V = 7 for CRC_ECM.
        For Idx = 10 To 1 Step -1
            VelocNam_CRC_ECM(17 - Idx) = Format(Idx, "") & " V"
        Next Idx
        For Idx = 1 To 20
            ' CVP_ECM reuses the CRC_ECM labels up to index 20, so both arrays must hold at least
            ' 20 entries.
            VelocNam_CVP_ECM(Idx) = VelocNam_CRC_ECM(Idx)
        Next
        FramLin()

        For Idx = 1 To 6
            VelocNam_CRS_ECM_ResaMax(Idx) = FramLin()
        Next
        ' Position 7 holds the combined list and 8 to 17 the single voltages at 18 - Idx, one step
        ' later than CRC_ECM because CRS_ECM has its m3h range at 6.
        VelocNam_CRS_ECM_ResaMax(7) = "1 V    2 V ... 9 V   10 V"

        For Idx = 10 To 1 Step -1
            VelocNam_CRS_ECM_ResaMax(18 - Idx) = Format(Idx, "") & " V"
        Next Idx

        FramLin()
        For Idx = 1 To 4
            VelocNam_CRS_ECM_Scelta(Idx) = FramLin()
        Next
        VelocNam_By_VOLTS = FramLin()


        FramLin()
        For Idx = 1 To 5
            VelocNam_MTO(Idx) = FramLin()
        Next
        FramLin()
        For Idx = 1 To 2
            VelocNam_ATLAS(Idx) = FramLin()
        Next Idx

        FramLin()
        For Idx = 1 To 7
            VelocNam_ATLAS_ECM(Idx) = FramLin()
        Next Idx

        FramLin()
        For Idx = 1 To 2
            VelocNam_EXPORT(Idx) = FramLin()
        Next Idx

        FramLin()
        For Idx = 1 To 7
            VelocNam_EXPORT_ECM(Idx) = FramLin()
        Next Idx

        For Idx = 1 To CRS_ECM_FullNumOfSpeeds
            ' Full-list voltage labels such as 6.5 V; Format with 0.0 follows the current
            ' culture's decimal separator.
            VelocNam_CRS_ECM_19(Idx) = Format(CRS_ECM_VOLT(Idx), "0.0") & " V"
        Next
        For Idx = 1 To CRSL_ECM_FullNumOfSpeeds
            VelocNam_CRSL_ECM_15(Idx) = Format(CRSL_ECM_VOLT(Idx), "0.0") & " V"
        Next
        For Idx = 1 To MTL_ECM_FullNumOfSpeeds
            VelocNam_MTL_ECM_17(Idx) = Format(MTL_ECM_VOLT(Idx), "0.0") & " V"
        Next
    End Sub
    ''' <summary>
    ''' Fills Volt_STD with the current fan type's full-list voltages reversed into ascending order
    ''' and records the range ends; CRC_ECM gives 1, 2, 3, 5, 6.5, 7.5, 8.5, 10 with MinVoltage 1
    ''' and MaxVoltage 10. Fan types not listed leave Volt_STD unchanged, so the ends then come from
    ''' an earlier call. Must run before AirFlow_From_Volt.
    ''' </summary>
    Public Sub SetVoltToAirflowParms()
        Dim FanTyp As Int16 = PUBLIC_DEFS.inp(PUBLIC_DEFS.ActualPos).FanType
        NumOfSpeedsSTD = NumOfSpeeds_for_Speed_Range_ALL(FanTyp)
        Dim interspeed As Int16
        For interspeed = 1 To NumOfSpeedsSTD
            If FanTyp = 13 Then 'SKE
                Volt_STD(interspeed) = SK_ECM_3SPEEDS_VOLTS(NumOfSpeedsSTD - interspeed + 1)
            End If
            If FanTyp = 22 Then 'SKJECM
                Volt_STD(interspeed) = SKJ_ECM_5SPEEDS_VOLTS(NumOfSpeedsSTD - interspeed + 1)
            End If
            If FanTyp = 11 Then 'CCN_ECM
                Volt_STD(interspeed) = CCN_ECM_5SPEEDS_VOLTS(NumOfSpeedsSTD - interspeed + 1)
            End If
            If FanTyp = 14 Then 'CVP_ECM
                Volt_STD(interspeed) = CVP_ECM_5SPEEDS_VOLTS(NumOfSpeedsSTD - interspeed + 1)
            End If
            If FanTyp = 20 Then 'CFF_ECM
                Volt_STD(interspeed) = CFF_ECM_6SPEEDS_VOLTS(NumOfSpeedsSTD - interspeed + 1)
            End If
            If FanTyp = 21 Then 'CRR_ECM
                Volt_STD(interspeed) = CRR_ECM_5SPEEDS_VOLTS(NumOfSpeedsSTD - interspeed + 1)
            End If
            If FanTyp = 10 Then 'CRC_ECM
                Volt_STD(interspeed) = CRC_ECM_8SPEEDS_VOLTS(NumOfSpeedsSTD - interspeed + 1)
            End If

        Next
        MinVoltage = Volt_STD(1)
        MaxVoltage = Volt_STD(NumOfSpeedsSTD)
    End Sub

    ''' <summary>
    ''' Interpolates airflow and nominal airflow at PUBLIC_DEFS.ActualVolt between the two
    ''' bracketing full-list speeds. Tables are read in the same reversed order as Volt_STD, so
    ''' index k of each local array matches Volt_STD(k). Results go to PUBLIC_DEFS.AirFlow,
    ''' AirFlow_Nominal, VOLT_INTERPOLATION_FACTOR and VOLT_INTERPOLATION_INDEX; on failure both
    ''' airflows are 0 and error code 5 is set.
    ''' </summary>
    Public Sub AirFlow_From_Volt(FanTyp As Int16, mdIdx As Int16, Coil_Idx_For_Airflow As Int16, Optional ByVal Use_AirFlowRealHeating As Boolean = False)
        Dim interspeed As Int16
        Dim AirFlow(8) As Single
        Dim AirFlow_Nominal(8) As Single
        Dim ActualVoltage As Single
        PUBLIC_DEFS.AirFlow = 0
        PUBLIC_DEFS.AirFlow_Nominal = 0

        ' min_avail_speed is the lowest ascending-voltage step with usable airflow; only the
        ' pressure-corrected CRC path below can raise it.
        min_avail_speed = 1
        For interspeed = 1 To NumOfSpeedsSTD
            If Use_AirFlowRealHeating = True Then
                AirFlow(interspeed) = FC(FanTyp).SZ(mdIdx).SP(NumOfSpeedsSTD - interspeed + 1).AirFlowRealHeating(Coil_Idx_For_Airflow)
            Else
                AirFlow(interspeed) = FC(FanTyp).SZ(mdIdx).SP(NumOfSpeedsSTD - interspeed + 1).AirFlowReal(Coil_Idx_For_Airflow)
            End If
            AirFlow_Nominal(interspeed) = FC(FanTyp).SZ(mdIdx).SP(NumOfSpeedsSTD - interspeed + 1).AirFlow(Coil_Idx_For_Airflow)
            ' For CRC families with a G3 filter or external pressure each step is recomputed
            ' through the pressure-corrected sub below, which leaves its result in the shared
            ' airflow fields; a step whose nominal airflow is 0 or less moves min_avail_speed
            ' above it. Since the loop runs upward, the highest failing step decides.
            If IS_CRC() Or IS_CRC_ECM() Then
                If Is_Melremex_G3_Filter() OrElse inp(PUBLIC_DEFS.ActualPos).ExtPressIdx > 0 Then
                    AirFlowCRC_MELREMEX_with_G3_ExtPress(NumOfSpeedsSTD - interspeed + 1, Coil_Idx_For_Airflow)
                    AirFlow(interspeed) = PUBLIC_DEFS.AirFlow
                    AirFlow_Nominal(interspeed) = PUBLIC_DEFS.AirFlow_Nominal
                    If PUBLIC_DEFS.AirFlow_Nominal <= 0 Then
                        min_avail_speed = interspeed + 1
                    End If
                End If
            End If
        Next interspeed
        ActualVoltage = PUBLIC_DEFS.ActualVolt
        If (min_avail_speed > NumOfSpeedsSTD) Then
            PUBLIC_DEFS.FANCOIL_SELECTION_ERROR_CODE = 5
            PUBLIC_DEFS.FANCOIL_SELECTION_ERROR_MESSAGE = PUBLIC_DEFS.OUT_OF_AIRFLOW_RANGE_ERROR_MESSAGE
            PUBLIC_DEFS.AirFlow_Nominal = 0
            PUBLIC_DEFS.AirFlow = 0
            Exit Sub
        End If
        ' Voltages down to 90% of the lowest usable step are accepted and extrapolated; with a
        ' lowest step of 1 V, 0.95 V passes and 0.85 V is rejected.
        If (ActualVoltage < (Volt_STD(min_avail_speed) * 0.9)) Then
            PUBLIC_DEFS.FANCOIL_SELECTION_ERROR_CODE = 5
            PUBLIC_DEFS.FANCOIL_SELECTION_ERROR_MESSAGE = PUBLIC_DEFS.OUT_OF_AIRFLOW_RANGE_ERROR_MESSAGE
            PUBLIC_DEFS.AirFlow_Nominal = 0
            PUBLIC_DEFS.AirFlow = 0
            Exit Sub
        End If

        ' Finds the first step above the voltage; CRC_ECM at 6 V stops at step 5 (6.5 V), giving
        ' factor (6 - 5)/(6.5 - 5) = 0.667 between steps 4 and 5. Above the top the index is
        ' clamped to the last step, so 11 V extrapolates with factor (11 - 8.5)/(10 - 8.5) = 1.67.
        For interspeed = min_avail_speed + 1 To NumOfSpeedsSTD
            If ActualVoltage < Volt_STD(interspeed) Then
                Exit For
            End If
        Next
        If interspeed > NumOfSpeedsSTD Then interspeed = NumOfSpeedsSTD
        PUBLIC_DEFS.VOLT_INTERPOLATION_FACTOR = (ActualVoltage - Volt_STD(interspeed - 1)) / (Volt_STD(interspeed) - Volt_STD(interspeed - 1))
        PUBLIC_DEFS.AirFlow = AirFlow(interspeed - 1) + (AirFlow(interspeed) - AirFlow(interspeed - 1)) * PUBLIC_DEFS.VOLT_INTERPOLATION_FACTOR
        PUBLIC_DEFS.AirFlow_Nominal = AirFlow_Nominal(interspeed - 1) + (AirFlow_Nominal(interspeed) - AirFlow_Nominal(interspeed - 1)) * PUBLIC_DEFS.VOLT_INTERPOLATION_FACTOR
        ' Converts the upper bracket back to top-first numbering: step 5 of 8 becomes speed 4.
        PUBLIC_DEFS.VOLT_INTERPOLATION_INDEX = NumOfSpeedsSTD - interspeed + 1
    End Sub
    ''' <summary>
    ''' Sets the shared airflow and nominal airflow for one speed and coil of CRC (model 1) or
    ''' CRC_ECM (model 10). Table values stand unless a G3 filter is present or ExtPressIdx is
    ''' positive; then a fan curve is built by scaling the table airflow with a factor per pressure
    ''' column, and the working point is where a column's external pressure meets the requested
    ''' pressure plus filter loss. If no column reaches it, both airflows become 0.
    ''' </summary>
    Public Sub AirFlowCRC_MELREMEX_with_G3_ExtPress(ByVal spd As Integer, ByVal Coil As Integer)
        Dim Mdl As Integer
        Dim m3h_CRC(,,) As Single

        If IS_CRC() Then
            Mdl = 1
            m3h_CRC = FattPressEst_CRC_OnMaxM3h
        Else
            Mdl = 10
            m3h_CRC = FattPressEst_CRC_ECM_OnMaxM3h
        End If
        AirFlow = FC(Mdl).SZ(mdIdx).SP(spd).AirFlowReal(Coil)
        AirFlow_Nominal = FC(Mdl).SZ(mdIdx).SP(spd).AirFlow(Coil)

        If Is_Melremex_G3_Filter() OrElse inp(PUBLIC_DEFS.ActualPos).ExtPressIdx > 0 Then
            Give_NumberOfExternalPressures()
            Dim NumPressCol As Integer
            NumPressCol = NumberOfExternalPressures
            Dim m3h(NumPressCol) As Single
            Dim m3h_Nominal(NumPressCol) As Single
            Dim ExtPress(NumPressCol) As Single
            Dim AirFlowlim As Single = AirFlow
            Dim AirFlow_Nominal_lim As Single = AirFlow_Nominal
            Dim indey As Integer
            For indey = 0 To NumPressCol
                ExtPress(indey) = PUBLIC_DEFS.FC(Mdl).ExtPress(indey)
                ' Each pressure column's airflow is the table airflow times the factor for that
                ' column, speed and size; ExtPress holds the pressure of the same column.
                m3h(indey) = AirFlowlim * m3h_CRC(indey, spd, mdIdx)
                m3h_Nominal(indey) = AirFlow_Nominal_lim * m3h_CRC(indey, spd, mdIdx)
            Next
            ' Per-size coefficients of the G3 filter loss, linear and quadratic in airflow:
            ' PressDiff = bbb * q + ccc * q * q.
            Dim ScelError_Porta() As Single = {0, 0.05315, 0.03231, 0.0173, 0.0173, 0.01188, 0.01188, 0.009027, 0.007807, 0.007807}
            Dim ScelError_Porta2() As Single = {0, 0.0001279, 0.00004729, 0.00001355, 0.00001355, 0.000006393, 0.000006393, 0.00000369, 0.00000276, 0.00000276}
            Dim bbb As Single = ScelError_Porta(mdIdx)
            Dim ccc As Single = ScelError_Porta2(mdIdx)
            Dim ppLim As Single
            Dim FattPressIdxLim As Integer
            ' With text-box entry ExtPressIdx holds the pressure itself; otherwise it indexes
            ' FC(Mdl).ExtPress. Storing it in an Integer drops any fractional part by rounding.
            FattPressIdxLim = (inp(PUBLIC_DEFS.ActualPos).ExtPressIdx)
            If EXT_PRESS_BY_TEXT_BOX() Then
                ppLim = FattPressIdxLim
            Else
                ppLim = FC(Mdl).ExtPress(FattPressIdxLim)
            End If

            Dim index As Integer
            Dim mass1 As Single
            Dim mass2 As Single
            Dim mass1_Nominal As Single
            Dim mass2_Nominal As Single
            Dim mass1Press As Single
            Dim mass2Press As Single
            Dim InterPol As Single
            Dim max_col As Integer = NumPressCol
            ' The usable curve ends before the first zero airflow; if column 4 scales to 0,
            ' max_col is 3.
            For i As Integer = 0 To NumPressCol
                If m3h(i) = 0 Then
                    max_col = i - 1
                    Exit For
                End If
            Next
            Dim index_Press As Integer = -1
            Dim PressDiff As Single = 0
            Dim AllowedPress As Single
            ' Scans from column 1 for the first column whose pressure is at least the requirement
            ' at that column's airflow: the requested pressure, optionally scaled by (airflow /
            ' AirFlowAtSelectionPoint) to the power 1.8, plus the filter loss. Column 0 is never
            ' chosen because interpolation needs the column before.
            For i As Integer = 1 To max_col
                mass1 = m3h(i)
                If Is_Melremex_G3_Filter() Then PressDiff = (bbb * mass1 + ccc * mass1 * mass1)
                If Adapt_Ext_Press_With_Air_Flow Then
                    Ext_Press_Input_Modified = ppLim * (mass1 / AirFlowAtSelectionPoint) ^ 1.8
                Else
                    Ext_Press_Input_Modified = ppLim 'when not adapting use pressure related to rated airflow
                End If
                AllowedPress = Ext_Press_Input_Modified + PressDiff
                If ExtPress(i) >= AllowedPress Then
                    index_Press = i
                    Exit For
                End If
            Next
            If index_Press < 0 Then
                PUBLIC_DEFS.AirFlow = 0
                PUBLIC_DEFS.AirFlow_Nominal = 0
                Exit Sub
            End If

            mass1 = m3h(index_Press - 1)
            mass2 = m3h(index_Press)
            mass1_Nominal = m3h_Nominal(index_Press - 1)
            mass2_Nominal = m3h_Nominal(index_Press)
            mass1Press = ExtPress(index_Press - 1)
            mass2Press = ExtPress(index_Press)

            ' The requirement depends on the airflow it produces, so ten passes alternate between
            ' interpolating airflow at the current requirement and recomputing the requirement,
            ' averaging new and old values to damp the swing; a value leaving the bracket is
            ' pulled back halfway once more. Nominal airflow uses the final interpolation weight.
            For index = 1 To 10
                InterPol = (AllowedPress - mass1Press) / (mass2Press - mass1Press)
                Dim avoidnan As Single = AllowedPress
                AirFlow = (mass1 * (1 - InterPol) + mass2 * (InterPol))
                If Is_Melremex_G3_Filter() Then PressDiff = (bbb * PUBLIC_DEFS.AirFlow + ccc * PUBLIC_DEFS.AirFlow * PUBLIC_DEFS.AirFlow)
                If Adapt_Ext_Press_With_Air_Flow Then
                    Ext_Press_Input_Modified = ppLim * (PUBLIC_DEFS.AirFlow / AirFlowAtSelectionPoint) ^ 1.8
                Else
                    Ext_Press_Input_Modified = ppLim
                End If
                AllowedPress = Ext_Press_Input_Modified + PressDiff
                AllowedPress = (AllowedPress + avoidnan) * 0.5
                If AllowedPress > mass2Press Then
                    AllowedPress = (AllowedPress + avoidnan) * 0.5
                End If
                If AllowedPress < mass1Press Then
                    AllowedPress = (AllowedPress + avoidnan) * 0.5
                End If
            Next index
            AirFlow_Nominal = (mass1_Nominal * (1 - InterPol) + mass2_Nominal * (InterPol))
        End If

    End Sub
    ''' <summary>
    ''' Finds the MTO operating point for speed spd and a coil index by bisection on airflow. Each
    ''' pass adds coil, filter and plenum loss formulas for the size group to the external pressure,
    ''' interpolates fan pressure at the current airflow from the WTAB_DATITEC2 tables, and raises
    ''' the airflow while the fan still exceeds the system pressure. Motor watts are interpolated at
    ''' the final point. Sets error 5 when no crossing exists and 54 on any exception.
    ''' </summary>
    Public Sub AirFlowMTO(ByVal spd As Integer, ByVal Coil_Idx_For_Airflow As Integer)
        Try
            Dim PerfOnLine As Boolean = False
            Dim Plenum As Integer = inp(PUBLIC_DEFS.ActualPos).Plenum
            Dim Filter As Integer = inp(PUBLIC_DEFS.ActualPos).Filter
            Dim watt_pa As Integer
            Dim column As Integer
            Dim index As Integer
            Dim Comodo As Single
            Dim massPress As Single
            Dim index_lessAirflow As Integer
            Dim InterPol As Single
            Dim InterPol2 As Single
            Dim wwwatt1 As Single
            Dim WWWwatt2 As Single
            Dim WWWwatt3 As Single
            Dim WWWwatt4 As Single

            ' Maps the coil index to a loss case that depends on the size group; a case with no
            ' formula below, such as 4, adds no coil loss.
            If PUBLIC_DEFS.mdIdx > 5 Then
                If Coil_Idx_For_Airflow = 1 Then watt_pa = 4
                If Coil_Idx_For_Airflow = 2 Then watt_pa = 6
                If Coil_Idx_For_Airflow = 3 Then watt_pa = 42
                If Coil_Idx_For_Airflow = 4 Then watt_pa = 62
                If Coil_Idx_For_Airflow = 5 Then watt_pa = 62
                If Coil_Idx_For_Airflow = 6 Then watt_pa = 62
            Else
                If Coil_Idx_For_Airflow = 1 Then watt_pa = 3
                If Coil_Idx_For_Airflow = 2 Then watt_pa = 4
                If Coil_Idx_For_Airflow = 3 Then watt_pa = 31
                If Coil_Idx_For_Airflow = 4 Then watt_pa = 32
                If Coil_Idx_For_Airflow = 5 Then watt_pa = 41
                If Coil_Idx_For_Airflow = 6 Then watt_pa = 42
            End If
            Dim FattPressIdx As Single = inp(PUBLIC_DEFS.ActualPos).ExtPressIdx

            ' With no external pressure, filter or plenum, the catalogue airflow replaces the
            ' computed one at the end.
            If ((FattPressIdx <= 0.1) AndAlso (Filter = 0) AndAlso (Plenum = 0)) Then
                PerfOnLine = True
            End If

            Dim max_col As Integer
            max_col = WTAB_DATITEC2.MT_max_col(spd - 1, PUBLIC_DEFS.mdIdx - 1)

            Dim mo1 As Single
            Dim mo2 As Single
            ' Search bounds are the first and last column airflows, with the upper one raised by
            ' 20% for sizes 1 to 5. The start is their midpoint and the first step a quarter of
            ' their gap: 900 and 500 give a start of 700 and a step of 100.
            mo1 = WTAB_DATITEC2.MT_m3h(0, spd - 1, PUBLIC_DEFS.mdIdx - 1)
            If PUBLIC_DEFS.mdIdx <= 5 Then mo1 *= 1.2
            mo2 = WTAB_DATITEC2.MT_m3h(max_col, spd - 1, PUBLIC_DEFS.mdIdx - 1)
            PUBLIC_DEFS.AirFlow = (mo1 + mo2) / 2

            Dim differiza As Single
            differiza = (mo1 - mo2) / 4

            For index = 1 To 40
                Comodo = FattPressIdx

                If PUBLIC_DEFS.mdIdx > 5 Then
                    ' Sizes above 5 add power-law plenum, coil and filter losses of the current
                    ' airflow to the external pressure.
                    If Plenum <> 0 Then Comodo = (Comodo + 0.000000135 * ((PUBLIC_DEFS.AirFlow) ^ 2))
                    If watt_pa = 6 Then Comodo = (Comodo + 0.00001 * ((PUBLIC_DEFS.AirFlow) ^ 1.6841))
                    If watt_pa = 42 Then Comodo = (Comodo + 0.00002169 * ((PUBLIC_DEFS.AirFlow) ^ 1.6405))
                    If watt_pa = 62 Then Comodo = (Comodo + 0.00003129 * ((PUBLIC_DEFS.AirFlow) ^ 1.6576))
                    If Filter = 1 Then Comodo = (Comodo + 0.00003912 * ((PUBLIC_DEFS.AirFlow) ^ 1.6576))
                    If Filter = 2 Then Comodo = (Comodo + 0.00020073 * ((PUBLIC_DEFS.AirFlow) ^ 1.4954))
                Else
                    ' Sizes 1 to 5 evaluate four quadratic coil terms for the size, combined below
                    ' by coil case.
                    If PUBLIC_DEFS.mdIdx = 1 Then
                        wwwatt1 = 0.000012143 * ((PUBLIC_DEFS.AirFlow) ^ 2) + 0.015357 * (PUBLIC_DEFS.AirFlow) - 3.04
                        WWWwatt2 = 0.0000087619 * ((PUBLIC_DEFS.AirFlow) ^ 2) + 0.012558 * (PUBLIC_DEFS.AirFlow) - 2.86
                        WWWwatt3 = 0.0000061587 * ((PUBLIC_DEFS.AirFlow) ^ 2) + 0.0077499 * (PUBLIC_DEFS.AirFlow) - 1.44
                        WWWwatt4 = 0.0000024762 * ((PUBLIC_DEFS.AirFlow) ^ 2) + 0.0031171 * (PUBLIC_DEFS.AirFlow) - 0.628
                    End If
                    If PUBLIC_DEFS.mdIdx = 2 Then
                        wwwatt1 = 0.0000075357 * ((PUBLIC_DEFS.AirFlow) ^ 2) + 0.01068 * (PUBLIC_DEFS.AirFlow) - 2.3254
                        WWWwatt2 = 0.0000055625 * ((PUBLIC_DEFS.AirFlow) ^ 2) + 0.00826 * (PUBLIC_DEFS.AirFlow) - 1.8605
                        WWWwatt3 = 0.0000037679 * ((PUBLIC_DEFS.AirFlow) ^ 2) + 0.00534 * (PUBLIC_DEFS.AirFlow) - 1.1627
                        WWWwatt4 = 0.0000015134 * ((PUBLIC_DEFS.AirFlow) ^ 2) + 0.00222 * (PUBLIC_DEFS.AirFlow) - 0.49854
                    End If
                    If PUBLIC_DEFS.mdIdx = 3 Then
                        wwwatt1 = 0.0000047321 * ((PUBLIC_DEFS.AirFlow) ^ 2) + 0.0090643 * (PUBLIC_DEFS.AirFlow) - 2.822
                        WWWwatt2 = 0.0000035268 * ((PUBLIC_DEFS.AirFlow) ^ 2) + 0.0068786 * (PUBLIC_DEFS.AirFlow) - 2.1868
                        WWWwatt3 = 0.0000023438 * ((PUBLIC_DEFS.AirFlow) ^ 2) + 0.004575 * (PUBLIC_DEFS.AirFlow) - 1.4287
                        WWWwatt4 = 0.00000095536 * ((PUBLIC_DEFS.AirFlow) ^ 2) + 0.0018557 * (PUBLIC_DEFS.AirFlow) - 0.57736
                    End If
                    If PUBLIC_DEFS.mdIdx = 4 Then
                        wwwatt1 = 0.0000027659 * ((PUBLIC_DEFS.AirFlow) ^ 2) + 0.0064402 * (PUBLIC_DEFS.AirFlow) - 2.3226
                        WWWwatt2 = 0.0000020794 * ((PUBLIC_DEFS.AirFlow) ^ 2) + 0.0048041 * (PUBLIC_DEFS.AirFlow) - 1.7323
                        WWWwatt3 = 0.000001377 * ((PUBLIC_DEFS.AirFlow) ^ 2) + 0.0032246 * (PUBLIC_DEFS.AirFlow) - 1.1622
                        WWWwatt4 = 0.00000058135 * ((PUBLIC_DEFS.AirFlow) ^ 2) + 0.0012337 * (PUBLIC_DEFS.AirFlow) - 0.41051
                    End If
                    If PUBLIC_DEFS.mdIdx = 5 Then
                        wwwatt1 = 0.0000017872 * ((PUBLIC_DEFS.AirFlow) ^ 2) + 0.0054544 * (PUBLIC_DEFS.AirFlow) - 2.6633
                        WWWwatt2 = 0.0000013207 * ((PUBLIC_DEFS.AirFlow) ^ 2) + 0.0042171 * (PUBLIC_DEFS.AirFlow) - 2.1349
                        WWWwatt3 = 0.00000089067 * ((PUBLIC_DEFS.AirFlow) ^ 2) + 0.0027413 * (PUBLIC_DEFS.AirFlow) - 1.341
                        WWWwatt4 = 0.00000034985 * ((PUBLIC_DEFS.AirFlow) ^ 2) + 0.0011737 * (PUBLIC_DEFS.AirFlow) - 0.60687
                    End If

                    ' Each case adds a fixed combination of the four terms; case 31 adds the
                    ' second minus the first plus the fourth.
                    If watt_pa = 3 Then Comodo = Comodo + WWWwatt2 - wwwatt1
                    If watt_pa = 31 Then Comodo = Comodo + WWWwatt2 - wwwatt1 + WWWwatt4
                    If watt_pa = 32 Then Comodo = Comodo + WWWwatt2 - wwwatt1 + WWWwatt3
                    If watt_pa = 41 Then Comodo = Comodo + WWWwatt4
                    If watt_pa = 42 Then Comodo = Comodo + WWWwatt3

                    If Filter = 1 Then
                        If PUBLIC_DEFS.mdIdx = 1 Then Comodo = Comodo + 0.0000029191 * ((PUBLIC_DEFS.AirFlow) ^ 2) + 0.018092 * (PUBLIC_DEFS.AirFlow)
                        If PUBLIC_DEFS.mdIdx = 2 Then Comodo = Comodo + 0.0000029191 * ((PUBLIC_DEFS.AirFlow) ^ 2) + 0.018092 * (PUBLIC_DEFS.AirFlow)
                        If PUBLIC_DEFS.mdIdx = 3 Then Comodo = Comodo + 0.0000018397 * ((PUBLIC_DEFS.AirFlow) ^ 2) + 0.012802 * (PUBLIC_DEFS.AirFlow)
                        If PUBLIC_DEFS.mdIdx = 4 Then Comodo = Comodo + 0.0000010836 * ((PUBLIC_DEFS.AirFlow) ^ 2) + 0.010212 * (PUBLIC_DEFS.AirFlow)
                        If PUBLIC_DEFS.mdIdx = 5 Then Comodo = Comodo + 0.00000069717 * ((PUBLIC_DEFS.AirFlow) ^ 2) + 0.0090602 * (PUBLIC_DEFS.AirFlow)
                    End If
                    ' Filter case 2 on sizes 1 to 5 yields airflow 0 and leaves without setting an
                    ' error code.
                    If Filter = 2 Then
                        PUBLIC_DEFS.AirFlow = 0
                        Exit Sub
                    Else
                        If Not Plenum = 0 Then
                            If PUBLIC_DEFS.mdIdx = 1 Then Comodo = Comodo + 0.00000064045 * ((PUBLIC_DEFS.AirFlow) ^ 2) - 6.9389E-18 * (PUBLIC_DEFS.AirFlow)
                            If PUBLIC_DEFS.mdIdx = 2 Then Comodo = Comodo + 0.00000064045 * ((PUBLIC_DEFS.AirFlow) ^ 2) - 6.9389E-18 * (PUBLIC_DEFS.AirFlow)
                            If PUBLIC_DEFS.mdIdx = 3 Then Comodo = Comodo + 0.00000075609 * ((PUBLIC_DEFS.AirFlow) ^ 2) - 6.9389E-18 * (PUBLIC_DEFS.AirFlow)
                            If PUBLIC_DEFS.mdIdx = 4 Then Comodo = Comodo + 0.00000045407 * ((PUBLIC_DEFS.AirFlow) ^ 2)
                            If PUBLIC_DEFS.mdIdx = 5 Then Comodo = Comodo + 0.00000018097 * ((PUBLIC_DEFS.AirFlow) ^ 2) + 1.7347E-18 * (PUBLIC_DEFS.AirFlow)
                        End If
                    End If

                End If

                ' Columns hold decreasing airflow, so the first column below the current airflow
                ' and its left neighbour bracket it: airflows 900, 800, 700 with a current 750
                ' select columns 2 and 1 with weight (750 - 700)/(800 - 700) = 0.5. If no column
                ' is lower, the last one is used and the weight extrapolates.
                column = max_col
                For I As Integer = 1 To max_col
                    If WTAB_DATITEC2.MT_m3h(I, spd - 1, PUBLIC_DEFS.mdIdx - 1) < PUBLIC_DEFS.AirFlow Then
                        column = I
                        Exit For
                    End If
                Next
                index_lessAirflow = column - 1
                Dim mass1 As Single = WTAB_DATITEC2.MT_m3h(column, spd - 1, PUBLIC_DEFS.mdIdx - 1)
                Dim mass2 As Single = WTAB_DATITEC2.MT_m3h(index_lessAirflow, spd - 1, PUBLIC_DEFS.mdIdx - 1)
                InterPol = (PUBLIC_DEFS.AirFlow - mass1) / (mass2 - mass1)
                InterPol2 = (1.0! - InterPol)
                Dim mass1Press As Single = WTAB_DATITEC2.MT_Pascal(column, spd - 1, PUBLIC_DEFS.mdIdx - 1)
                Dim mass2Press As Single = WTAB_DATITEC2.MT_Pascal(index_lessAirflow, spd - 1, PUBLIC_DEFS.mdIdx - 1)

                massPress = InterPol * mass2Press + InterPol2 * mass1Press

                ' Fan pressure falls as airflow rises, so a system pressure below it means more
                ' airflow is possible. The step halves each pass and the loop stops once it is
                ' under 0.1, eleven passes for a first step of 100.
                If Comodo < massPress Then
                    PUBLIC_DEFS.AirFlow += differiza
                Else
                    PUBLIC_DEFS.AirFlow -= differiza
                End If
                If differiza < 0.1 Then Exit For
                differiza *= 0.5
            Next index


            ' Ending within 0.2 of the lowest-airflow bound while the system pressure still
            ' exceeds the fan's means this speed's curve never reaches the demand.
            If (PUBLIC_DEFS.AirFlow < (mo2 + 0.2)) And (Comodo > massPress) Then
                PUBLIC_DEFS.AirFlow = 0
                PUBLIC_DEFS.FANCOIL_SELECTION_ERROR_CODE = 5
                PUBLIC_DEFS.FANCOIL_SELECTION_ERROR_MESSAGE = PUBLIC_DEFS.OUT_OF_AIRFLOW_RANGE_ERROR_MESSAGE
                Exit Sub
            End If

            Dim Comodo1 As Single = WTAB_DATITEC2.MT_Watt(column, spd - 1, PUBLIC_DEFS.mdIdx - 1)
            Dim Comodo2 As Single = WTAB_DATITEC2.MT_Watt(index_lessAirflow, spd - 1, PUBLIC_DEFS.mdIdx - 1)

            ' Motor power uses the same column pair and weights as the last pressure lookup.
            PUBLIC_DEFS.MotorWatt = InterPol * Comodo2 + InterPol2 * Comodo1
            ' The catalogue airflow replaces the computed one, but MotorWatt keeps the
            ' interpolated value.
            If PerfOnLine Then
                PUBLIC_DEFS.AirFlow = PUBLIC_DEFS.FC(12).SZ(mdIdx).SP(spd).AirFlowReal(Coil_Idx_For_Airflow)
            End If
        Catch ex As Exception
            ' Any exception sets error 54 and shows its text; the shared airflow keeps whatever
            ' value it had reached.
            PUBLIC_DEFS.FANCOIL_SELECTION_ERROR_CODE = 54
            DoMsgBox(ex.ToString, 30000)
        End Try

    End Sub
    ''' <summary>
    ''' CRSO version of the same bisection, using the CRSO tables and the FC(4) pressure list, with
    ''' only the optional G3 filter loss added. With pressure 0.1 Pa or less the catalogue airflow
    ''' and motor watts are returned unless the filter loss applies.
    ''' </summary>
    Public Sub AirFlowCRSO(ByVal spd As Integer, ByVal Coil_Idx_For_Airflow As Integer)
        Try
            Dim PerfOnLine As Boolean = False
            Dim FattPressIdx As Int16 = inp(PUBLIC_DEFS.ActualPos).ExtPressIdx
            Dim FattPress As Single = PUBLIC_DEFS.FC(4).ExtPress(FattPressIdx)
            If FattPress <= 0.1 Then
                PerfOnLine = True
            End If


            Dim column As Integer
            Dim index As Integer
            Dim Comodo As Single
            Dim index_lessAirflow As Integer
            Dim InterPol As Single
            Dim InterPol2 As Single
            Dim massPress As Single


            Dim max_col As Integer
            ' CRSO tables vary by speed for airflow as well as pressure, so the bounds come
            ' straight from the first and last columns of this speed.
            max_col = WTAB_DATITEC2.CRSO_max_col(spd - 1, PUBLIC_DEFS.mdIdx - 1)
            Dim mass1 As Single = WTAB_DATITEC2.CRSO_m3h(0, spd - 1, PUBLIC_DEFS.mdIdx - 1)
            Dim mass2 As Single = WTAB_DATITEC2.CRSO_m3h(max_col, spd - 1, PUBLIC_DEFS.mdIdx - 1)
            PUBLIC_DEFS.AirFlow = (mass1 + mass2) / 2
            Dim differiza As Single = (mass1 - mass2) / 4
            For index = 1 To 40
                Comodo = FattPress
                column = max_col
                For I As Integer = 1 To max_col
                    If WTAB_DATITEC2.CRSO_m3h(I, spd - 1, PUBLIC_DEFS.mdIdx - 1) < PUBLIC_DEFS.AirFlow Then
                        column = I
                        Exit For
                    End If
                Next
                index_lessAirflow = column - 1
                Dim massCol As Single = WTAB_DATITEC2.CRSO_m3h(column, spd - 1, PUBLIC_DEFS.mdIdx - 1)
                Dim massLess As Single = WTAB_DATITEC2.CRSO_m3h(index_lessAirflow, spd - 1, PUBLIC_DEFS.mdIdx - 1)
                InterPol = (PUBLIC_DEFS.AirFlow - massCol) / (massLess - massCol)
                InterPol2 = (1 - InterPol)
                Dim mass1Press As Single = WTAB_DATITEC2.CRSO_Pascal(column, spd - 1, PUBLIC_DEFS.mdIdx - 1)
                Dim mass2Press As Single = WTAB_DATITEC2.CRSO_Pascal(index_lessAirflow, spd - 1, PUBLIC_DEFS.mdIdx - 1)
                massPress = InterPol * mass2Press + InterPol2 * mass1Press

                ' Per-size filter loss coefficients, linear and quadratic in airflow, covering
                ' sizes 1 to 4.
                Dim ScelError_Porta() As Single = {0, 0.0173, 0.01024, 0.007807, 0.005191}
                Dim ScelError_Porta2() As Single = {0, 0.00001355, 0.0000047539, 0.00000276, 0.00000122}
                Dim bbb As Single = ScelError_Porta(PUBLIC_DEFS.mdIdx)
                Dim ccc As Single = ScelError_Porta2(PUBLIC_DEFS.mdIdx)

                ' The filter case switches off the catalogue shortcut because the system pressure
                ' is no longer just the external pressure.
                If IsUser("MELREMEX") AndAlso Is_Melremex_G3_Filter() Then
                    PerfOnLine = False
                    Dim PressDiff As Single = (bbb * PUBLIC_DEFS.AirFlow + ccc * PUBLIC_DEFS.AirFlow * (PUBLIC_DEFS.AirFlow))
                    Comodo = FattPress + PressDiff
                End If

                If Comodo < massPress Then
                    PUBLIC_DEFS.AirFlow += differiza
                Else
                    PUBLIC_DEFS.AirFlow -= differiza
                End If
                If differiza < 0.1 Then Exit For
                differiza *= 0.5
            Next index


            If (PUBLIC_DEFS.AirFlow < (mass2 + 0.2)) And (Comodo > massPress) Then
                PUBLIC_DEFS.AirFlow = 0
                PUBLIC_DEFS.FANCOIL_SELECTION_ERROR_CODE = 5
                PUBLIC_DEFS.FANCOIL_SELECTION_ERROR_MESSAGE = PUBLIC_DEFS.OUT_OF_AIRFLOW_RANGE_ERROR_MESSAGE
                Exit Sub
            End If
            Dim mass1Watt As Single = WTAB_DATITEC2.CRSO_Watt(column, spd - 1, PUBLIC_DEFS.mdIdx - 1)
            Dim mass2Watt As Single = WTAB_DATITEC2.CRSO_Watt(index_lessAirflow, spd - 1, PUBLIC_DEFS.mdIdx - 1)
            PUBLIC_DEFS.MotorWatt = InterPol * mass2Watt + InterPol2 * mass1Watt
            If PerfOnLine Then
                PUBLIC_DEFS.AirFlow = FC(4).SZ(PUBLIC_DEFS.mdIdx).SP(spd).AirFlow(Coil_Idx_For_Airflow)
                PUBLIC_DEFS.MotorWatt = FC(4).SZ(PUBLIC_DEFS.mdIdx).SP(spd).MotorW
            End If
            Exit Sub

        Catch ex As Exception

            PUBLIC_DEFS.FANCOIL_SELECTION_ERROR_CODE = 54
            DoMsgBox(ex.ToString, 30000)
        End Try
    End Sub
    ''' <summary>
    ''' Low-speed CRS version: the airflow columns are shared by all speeds and only pressures and
    ''' watts vary with speed. The upper search bound is the first column where this speed has a
    ''' nonzero pressure, so leading columns without data for the speed are skipped.
    ''' </summary>
    Public Sub AirFlowCRSL(ByVal spd As Integer, ByVal Coil_Idx_For_Airflow As Integer)
        ' Per-size filter loss coefficients for sizes 1 to 7, linear and quadratic in airflow.
        Dim ScelError_Porta() As Single = {0, 0.0149734, 0.0102457665, 0.007807388, 0.007807388, 0.006283824, 0.00519139, 0.00519139}
        Dim ScelError_Porta2() As Single = {0, 0.0000101532, 0.0000047539, 0.0000027604, 0.0000027604, 0.00000178816, 0.0000012205, 0.0000012205}

        Dim PerfOnLine As Boolean = False
        Dim FattPressIdx As Int16 = inp(PUBLIC_DEFS.ActualPos).ExtPressIdx
        Dim FattPressCRS_LOW_SPEED As Single
        ' Read before the Try, so an invalid index into FC(23).ExtPress is not handled by the
        ' Catch below.
        If EXT_PRESS_BY_TEXT_BOX() Then
            FattPressCRS_LOW_SPEED = FattPressIdx
        Else
            FattPressCRS_LOW_SPEED = FC(23).ExtPress(FattPressIdx)
        End If

        Try

            If FattPressCRS_LOW_SPEED <= 0.1 Then
                PerfOnLine = True
            End If


            Dim column As Integer
            Dim index As Integer
            Dim Comodo As Single
            Dim mass1 As Single
            Dim index_lessAirflow As Integer
            Dim InterPol As Single
            Dim InterPol2 As Single
            Dim massPress As Single
            Dim max_col As Integer
            max_col = WTAB_DATITEC2.CRSL_max_col(PUBLIC_DEFS.mdIdx - 1)

            Dim mass2 As Single
            mass1 = WTAB_DATITEC2.CRSL_m3h(0, PUBLIC_DEFS.mdIdx - 1)
            mass2 = WTAB_DATITEC2.CRSL_m3h(max_col, PUBLIC_DEFS.mdIdx - 1)

            Dim Pascal As Single
            ' Pressures 0, 0, 45 at columns 0 to 2 move the upper bound to the airflow of column
            ' 2.
            For column = 0 To max_col
                Pascal = WTAB_DATITEC2.CRSL_Pascal(column, spd - 1, PUBLIC_DEFS.mdIdx - 1)
                If Not Pascal = 0 Then
                    mass1 = WTAB_DATITEC2.CRSL_m3h(column, PUBLIC_DEFS.mdIdx - 1)
                    Exit For
                End If
            Next column



            PUBLIC_DEFS.AirFlow = (mass1 + mass2) / 2
            Dim Differenza As Single = (mass1 - mass2) / 4

            For index = 1 To 40
                Comodo = FattPressCRS_LOW_SPEED
                column = max_col
                For I As Integer = 1 To max_col
                    If WTAB_DATITEC2.CRSL_m3h(I, PUBLIC_DEFS.mdIdx - 1) < PUBLIC_DEFS.AirFlow Then
                        column = I
                        Exit For
                    End If
                Next
                index_lessAirflow = column - 1

                Dim massCol As Single = WTAB_DATITEC2.CRSL_m3h(column, PUBLIC_DEFS.mdIdx - 1)
                Dim massLess As Single = WTAB_DATITEC2.CRSL_m3h(index_lessAirflow, PUBLIC_DEFS.mdIdx - 1)
                InterPol = (PUBLIC_DEFS.AirFlow - massCol) / (massLess - massCol)
                InterPol2 = (1 - InterPol)
                Dim mass1Press As Single = WTAB_DATITEC2.CRSL_Pascal(column, spd - 1, PUBLIC_DEFS.mdIdx - 1)
                Dim mass2Press As Single = WTAB_DATITEC2.CRSL_Pascal(index_lessAirflow, spd - 1, PUBLIC_DEFS.mdIdx - 1)
                massPress = InterPol * mass2Press + InterPol2 * mass1Press

                Dim scelError_Porta_ As Single = ScelError_Porta(PUBLIC_DEFS.mdIdx)
                Dim ScelError_Porta2_ As Single = ScelError_Porta2(PUBLIC_DEFS.mdIdx)
                If IsUser("MELREMEX") AndAlso Is_Melremex_G3_Filter() Then
                    PerfOnLine = False
                    Dim PressDiff As Single = (scelError_Porta_ * PUBLIC_DEFS.AirFlow + ScelError_Porta2_ * PUBLIC_DEFS.AirFlow * (PUBLIC_DEFS.AirFlow))
                    Comodo = FattPressCRS_LOW_SPEED + PressDiff
                End If
                If Comodo < massPress Then
                    PUBLIC_DEFS.AirFlow += Differenza
                Else
                    PUBLIC_DEFS.AirFlow -= Differenza
                End If
                If Differenza < 0.1 Then Exit For
                Differenza *= 0.5
            Next index
            If (PUBLIC_DEFS.AirFlow < (mass2 + 0.2)) And (Comodo > massPress) Then
                PUBLIC_DEFS.AirFlow = 0
                PUBLIC_DEFS.FANCOIL_SELECTION_ERROR_CODE = 5
                PUBLIC_DEFS.FANCOIL_SELECTION_ERROR_MESSAGE = PUBLIC_DEFS.OUT_OF_AIRFLOW_RANGE_ERROR_MESSAGE
                Exit Sub
            End If

            Dim mass1Watt As Single = WTAB_DATITEC2.CRSL_Watt(column, spd - 1, PUBLIC_DEFS.mdIdx - 1)
            Dim mass2Watt As Single = WTAB_DATITEC2.CRSL_Watt(index_lessAirflow, spd - 1, PUBLIC_DEFS.mdIdx - 1)

            PUBLIC_DEFS.MotorWatt = InterPol * mass2Watt + InterPol2 * mass1Watt
            If PerfOnLine Then
                PUBLIC_DEFS.AirFlow = PUBLIC_DEFS.FC(23).SZ(PUBLIC_DEFS.mdIdx).SP(spd).AirFlow(Coil_Idx_For_Airflow)
                PUBLIC_DEFS.MotorWatt = PUBLIC_DEFS.FC(23).SZ(PUBLIC_DEFS.mdIdx).SP(spd).MotorW 'W
            End If
            Exit Sub

        Catch ex As Exception

            PUBLIC_DEFS.FANCOIL_SELECTION_ERROR_CODE = 54
            DoMsgBox(ex.ToString, 30000)
        End Try
    End Sub

    ''' <summary>
    ''' Picks the CRS_ECM full-list speed whose fan curve at the requested m3h best matches the
    ''' required pressure. Each speed's margin is curve pressure minus requirement, quadratic for
    ''' sizes 1 and 2 and cubic above; the smallest absolute margin not below -2 Pa wins, so margins
    ''' 15, 4, -1.5, -8 choose speed 3. If no speed qualifies the result stays -1.
    ''' </summary>
    Public Function CRS_ECM_Speed_from_m3h() As Single

        Dim ExtPressIdx As Integer = inp(PUBLIC_DEFS.ActualPos).ExtPressIdx
        Dim FanType As Integer = inp(PUBLIC_DEFS.ActualPos).FanType
        Dim FattPress As Single = PUBLIC_DEFS.FC(FanType).ExtPress(ExtPressIdx) 'Pascal
        Dim indexPress As Integer
        indexPress = -1
        Dim ScartoPress As Single
        ScartoPress = 9999
        Dim TestPress As Single
        Dim n2 As Single
        Dim n As Single
        Dim C As Single
        Dim column2 As Integer
        Dim AirFlow As Single = PUBLIC_DEFS.inp(PUBLIC_DEFS.ActualPos).m3h

        ' Coefficient set 1 of each speed describes pressure against airflow; sets 2 and 3 are
        ' read elsewhere for other quantities.
        For column2 = 1 To CRS_ECM_FullNumOfSpeeds
            n2 = CRS_ECM_n2(column2, PUBLIC_DEFS.mdIdx, 1)
            n = CRS_ECM_n(column2, PUBLIC_DEFS.mdIdx, 1)
            C = CRS_ECM_C(column2, PUBLIC_DEFS.mdIdx, 1)

            If PUBLIC_DEFS.mdIdx <= 2 Then
                TestPress = n2 * AirFlow * AirFlow + n * AirFlow + C - FattPress 'Pascal
            Else
                Dim n3 As Single
                n3 = CRS_ECM_n3(column2, PUBLIC_DEFS.mdIdx, 1)
                TestPress = n3 * AirFlow * AirFlow * AirFlow + n2 * AirFlow * AirFlow + n * AirFlow + C - FattPress 'Pascal
            End If
            Dim SuperScart As Single
            SuperScart = Math.Abs(TestPress)
            ' A negative margin at speed 1 ends the search with 0 without checking the other
            ' speeds.
            If column2 = 1 And TestPress < 0 Then
                CRS_ECM_Speed_from_m3h = 0
                Exit Function
            End If
            If (SuperScart < ScartoPress) And (TestPress > -2) Then
                ScartoPress = SuperScart
                indexPress = column2
            End If
        Next
        CRS_ECM_Speed_from_m3h = indexPress
    End Function

    ''' <summary>
    ''' Returns the number of the last ALL-range row as an Object holding an Integer; later tests
    ''' override earlier ones, and the ECM families take their maximum counts.
    ''' </summary>
    Public Function Last_Speed_ALL() As Object
        Dim LastIdx As Integer = 6
        If IS_CRC_ECM() Then LastIdx = 5
        If IS_CRSO() Then LastIdx = 5
        If IS_CRSL() Then LastIdx = 5
        If IS_SKJECM() Then LastIdx = 5
        If IS_MTL_ECM() Then LastIdx = MTL_ECM_MaxNumOfSpeeds
        If IS_MTL() Then
            If PUBLIC_DEFS.mdIdx > 5 Then
                LastIdx = 3
            Else
                LastIdx = 5
            End If
        End If
        If IS_CRS_ECM() Then LastIdx = CRS_ECM_MaxNumOfSpeeds
        If IS_CRSL_ECM() Then LastIdx = CRSL_ECM_MaxNumOfSpeeds
        Last_Speed_ALL = LastIdx
    End Function

    ''' <summary>
    ''' True when the external pressure is typed as a value, in which case ExtPressIdx holds the
    ''' pressure rather than an index into FC(...).ExtPress.
    ''' </summary>
    Public Function EXT_PRESS_BY_TEXT_BOX() As Boolean
        If IS_MTL() Or (IsUser("MELREMEX") And (IS_CRC() Or IS_CRC_ECM())) Then
            EXT_PRESS_BY_TEXT_BOX = True
        Else
            EXT_PRESS_BY_TEXT_BOX = False
        End If
    End Function

    ''' <summary>
    ''' Computes airflow and motor watts for every low-speed ECM full-list speed into
    ''' CRSL_ECM_AirFlow and CRSL_ECM_Motor_W, running the AirFlowCRSL bisection once per speed.
    ''' Arrays are cleared first, so after an exception the speeds not yet reached stay 0.
    ''' </summary>
    Public Sub AirFlows_CRSL_ECM()
        Dim ScelError_Porta() As Single = {0, 0.0149734, 0.0102457665, 0.007807388, 0.00519139}
        Dim ScelError_Porta2() As Single = {0, 0.0000101532, 0.0000047539, 0.0000027604, 0.0000012205}
        Dim FattPressIdx As Integer = inp(PUBLIC_DEFS.ActualPos).ExtPressIdx
        Dim FattPressCRSL_ECM As Single
        If EXT_PRESS_BY_TEXT_BOX() Then
            FattPressCRSL_ECM = FattPressIdx
        Else
            FattPressCRSL_ECM = FC(23).ExtPress(FattPressIdx)
        End If
        Try
            Dim Speed_Number As Integer
            For Speed_Number = 1 To CRSL_ECM_FullNumOfSpeeds
                CRSL_ECM_AirFlow(Speed_Number) = 0
            Next

            For Speed_Number = 1 To CRSL_ECM_FullNumOfSpeeds
                Dim SpeedIdx As Integer = Speed_Number

                ' Bounds are recomputed per speed because the first column with nonzero pressure
                ' differs from speed to speed.
                Dim max_col As Integer = WTAB_DATITEC2.CRSL_ECM_max_col(PUBLIC_DEFS.mdIdx - 1)
                Dim mass1 As Single = WTAB_DATITEC2.CRSL_ECM_m3h(0, PUBLIC_DEFS.mdIdx - 1)
                Dim mass2 As Single = WTAB_DATITEC2.CRSL_ECM_m3h(max_col, PUBLIC_DEFS.mdIdx - 1)
                Dim Pascal As Single
                Dim column As Integer
                For column = 0 To max_col
                    Pascal = WTAB_DATITEC2.CRSL_ECM_Pascal(column, SpeedIdx - 1, PUBLIC_DEFS.mdIdx - 1)
                    If Not Pascal = 0 Then
                        mass1 = WTAB_DATITEC2.CRSL_ECM_m3h(column, PUBLIC_DEFS.mdIdx - 1)
                        Exit For
                    End If
                Next column

                PUBLIC_DEFS.AirFlow = (mass1 + mass2) / 2
                Dim differiza As Single = (mass1 - mass2) / 4

                Dim index As Integer
                Dim comodo As Single
                Dim index_lessAirflow As Integer
                Dim InterPol As Single
                Dim InterPol2 As Single
                Dim massPress As Single
                For index = 1 To 40
                    comodo = FattPressCRSL_ECM
                    column = max_col
                    For i As Integer = 1 To max_col
                        If WTAB_DATITEC2.CRSL_ECM_m3h(i, PUBLIC_DEFS.mdIdx - 1) < PUBLIC_DEFS.AirFlow Then
                            column = i
                            Exit For
                        End If
                    Next
                    index_lessAirflow = column - 1
                    Dim massCol As Single = WTAB_DATITEC2.CRSL_ECM_m3h(column, PUBLIC_DEFS.mdIdx - 1)
                    Dim massLess As Single = WTAB_DATITEC2.CRSL_ECM_m3h(index_lessAirflow, PUBLIC_DEFS.mdIdx - 1)
                    InterPol = (PUBLIC_DEFS.AirFlow - massCol) / (massLess - massCol)
                    InterPol2 = (1 - InterPol)
                    Dim mass1Press As Single = WTAB_DATITEC2.CRSL_ECM_Pascal(column, SpeedIdx - 1, PUBLIC_DEFS.mdIdx - 1)
                    Dim mass2Press As Single = WTAB_DATITEC2.CRSL_ECM_Pascal(index_lessAirflow, SpeedIdx - 1, PUBLIC_DEFS.mdIdx - 1)
                    massPress = InterPol * mass2Press + InterPol2 * mass1Press

                    Dim scelError_Porta_ As Single = ScelError_Porta(PUBLIC_DEFS.mdIdx)
                    Dim ScelError_Porta2_ As Single = ScelError_Porta2(PUBLIC_DEFS.mdIdx)
                    If IsUser("MELREMEX") AndAlso Is_Melremex_G3_Filter() Then
                        Dim PressDiff As Single = (scelError_Porta_ * PUBLIC_DEFS.AirFlow + ScelError_Porta2_ * PUBLIC_DEFS.AirFlow * (PUBLIC_DEFS.AirFlow))
                        comodo = FattPressCRSL_ECM + PressDiff
                    End If
                    If comodo < massPress Then
                        PUBLIC_DEFS.AirFlow += differiza
                    Else
                        PUBLIC_DEFS.AirFlow -= differiza
                    End If
                    If differiza < 0.1 Then Exit For
                    differiza *= 0.5
                Next index
                ' No crossing gives airflow 0 without an error code, unlike the single-speed subs;
                ' the watt value is still interpolated at the last bracket.
                If (PUBLIC_DEFS.AirFlow < (mass2 + 0.2)) And (comodo > massPress) Then
                    PUBLIC_DEFS.AirFlow = 0
                End If
                CRSL_ECM_AirFlow(Speed_Number) = PUBLIC_DEFS.AirFlow

                Dim mass1Watt As Single = WTAB_DATITEC2.CRSL_ECM_Watt(column, SpeedIdx - 1, PUBLIC_DEFS.mdIdx - 1)
                Dim mass2Watt As Single = WTAB_DATITEC2.CRSL_ECM_Watt(index_lessAirflow, SpeedIdx - 1, PUBLIC_DEFS.mdIdx - 1)
                PUBLIC_DEFS.MotorWatt = InterPol * mass2Watt + InterPol2 * mass1Watt
                CRSL_ECM_Motor_W(Speed_Number) = PUBLIC_DEFS.MotorWatt
            Next Speed_Number
        Catch ex As Exception

            PUBLIC_DEFS.FANCOIL_SELECTION_ERROR_CODE = 54
            DoMsgBox(ex.ToString, 30000)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the full-list speed for the requested m3h: for each speed from the last index down,
    ''' pressure is interpolated at the bracketing columns, and the first positive pressure at least
    ''' the required one wins. Higher indices carry lower voltages in CRSL_ECM_VOLT, so this is the
    ''' lowest voltage that still meets the pressure; 0 means none does.
    ''' </summary>
    Public Function CRSL_ECM_Speed_from_m3h() As Single
        Dim m3h As Single = inp(PUBLIC_DEFS.ActualPos).m3h
        Dim ExtPressIdx As Integer = inp(PUBLIC_DEFS.ActualPos).ExtPressIdx
        Dim FanType As Integer = inp(PUBLIC_DEFS.ActualPos).FanType
        Dim FattPress As Single = PUBLIC_DEFS.FC(FanType).ExtPress(ExtPressIdx) 'Pascal
        Try
            Dim max_col As Integer = WTAB_DATITEC2.CRSL_ECM_max_col(PUBLIC_DEFS.mdIdx - 1)
            Dim column As Integer = max_col
            Dim SpeedLoop As Integer
            For i As Integer = 1 To max_col
                If WTAB_DATITEC2.CRSL_ECM_m3h(i, PUBLIC_DEFS.mdIdx - 1) < m3h Then
                    column = i
                    Exit For
                End If
            Next
            ' The column bracket depends only on m3h because all speeds share the airflow columns,
            ' so it is found once before the speed loop.
            Dim index_lessAirflow As Integer = column - 1
            Dim mass1 As Single = WTAB_DATITEC2.CRSL_ECM_m3h(column, PUBLIC_DEFS.mdIdx - 1)
            Dim mass2 As Single = WTAB_DATITEC2.CRSL_ECM_m3h(index_lessAirflow, PUBLIC_DEFS.mdIdx - 1)
            Dim InterPol As Single = (m3h - mass1) / (mass2 - mass1)
            Dim InterPol2 As Single = (1 - InterPol)
            CRSL_ECM_Speed_from_m3h = 0
            For SpeedLoop = CRSL_ECM_FullNumOfSpeeds To 1 Step -1
                Dim mass1Press As Single = WTAB_DATITEC2.CRSL_ECM_Pascal(column, SpeedLoop - 1, PUBLIC_DEFS.mdIdx - 1)
                Dim mass2Press As Single = WTAB_DATITEC2.CRSL_ECM_Pascal(index_lessAirflow, SpeedLoop - 1, PUBLIC_DEFS.mdIdx - 1)
                Dim massPress As Single = InterPol * mass2Press + InterPol2 * mass1Press
                If massPress >= FattPress And massPress > 0 Then
                    CRSL_ECM_Speed_from_m3h = SpeedLoop
                    Exit For
                End If
            Next
        Catch ex As Exception
            PUBLIC_DEFS.FANCOIL_SELECTION_ERROR_CODE = 54
            DoMsgBox(ex.ToString, 30000)
            CRSL_ECM_Speed_from_m3h = 0
        End Try
    End Function

    ''' <summary>
    ''' Computes airflow and motor watts for every CRS_ECM full-list speed from polynomial fan
    ''' curves rather than tables. Sizes 1 and 2 solve the quadratic directly; larger sizes search
    ''' the cubic. With the G3 filter for the tested user the loss depends on airflow, so the solve
    ''' repeats using the previous airflow for the loss; otherwise one pass per speed suffices.
    ''' </summary>
    Public Sub AirFlows_SLIM_ECM()
        Dim FanTyp As Int16 = inp(PUBLIC_DEFS.ActualPos).FanType
        Dim Speed_Number As Integer
        Dim FattPressIdx As Integer = inp(PUBLIC_DEFS.ActualPos).ExtPressIdx
        Dim FattPress As Single = PUBLIC_DEFS.FC(FanTyp).ExtPress(FattPressIdx) 'Pascal
        Dim AirFlowCalc As Single
        Dim n3 As Single
        Dim n2 As Single
        Dim n1 As Single
        Dim C As Single
        Dim Pa As Single
        Dim Norm2 As Single
        Dim Norm1 As Single
        Dim Norm0 As Single
        Dim PressDiff As Single = 0

        ' Clearing first matters because CRS_ECM_AirFlow(1) is read in the 11% test, including
        ' while speed 1 itself is being solved.
        For Speed_Number = 1 To CRS_ECM_FullNumOfSpeeds
            CRS_ECM_AirFlow(Speed_Number) = 0
        Next

        For Speed_Number = 1 To CRS_ECM_FullNumOfSpeeds
            AirFlowCalc = 0
            Dim Iteration As Integer = 0
            Dim PrevAirFlow As Single = -9999
            Do
                Iteration += 1
                Dim ScelError_Porta() As Single = {0, 0.0173, 0.01024, 0.007807, 0.005191}
                Dim ScelError_Porta2() As Single = {0, 0.00001355, 0.0000047539, 0.00000276, 0.00000122}
                Dim bbb As Single = ScelError_Porta(PUBLIC_DEFS.mdIdx)
                Dim ccc As Single = ScelError_Porta2(PUBLIC_DEFS.mdIdx)
                If IsUser("MELREMEX") AndAlso Is_Melremex_G3_Filter() Then
                    PressDiff = bbb * AirFlowCalc + ccc * AirFlowCalc * AirFlowCalc
                End If
                If PUBLIC_DEFS.mdIdx <= 2 Then
                    Norm2 = CRS_ECM_n2(Speed_Number, PUBLIC_DEFS.mdIdx, 1)
                    Norm1 = CRS_ECM_n(Speed_Number, PUBLIC_DEFS.mdIdx, 1)
                    Norm0 = CRS_ECM_C(Speed_Number, PUBLIC_DEFS.mdIdx, 1) - (FattPress + PressDiff)
                    ' Takes the root with the minus sign and falls back to the other when it is
                    ' not positive. A negative discriminant makes Sqrt return NaN, which the final
                    ' loop turns into 0.
                    AirFlowCalc = (-Norm1 - Math.Sqrt(Norm1 ^ 2 - 4 * Norm2 * Norm0)) / (2 * Norm2)
                    If AirFlowCalc <= 0 Then
                        AirFlowCalc = (-Norm1 + Math.Sqrt(Norm1 ^ 2 - 4 * Norm2 * Norm0)) / (2 * Norm2)
                    End If
                Else
                    n3 = CRS_ECM_n3(Speed_Number, PUBLIC_DEFS.mdIdx, 1)
                    n2 = CRS_ECM_n2(Speed_Number, PUBLIC_DEFS.mdIdx, 1)
                    n1 = CRS_ECM_n(Speed_Number, PUBLIC_DEFS.mdIdx, 1)
                    C = CRS_ECM_C(Speed_Number, PUBLIC_DEFS.mdIdx, 1)
                    Pa = CRS_ECM_Pa(Speed_Number, PUBLIC_DEFS.mdIdx, 1)
                    Norm2 = n2 / n3
                    Norm1 = n1 / n3
                    Norm0 = (C - Pa) / n3
                    Dim TargetPress As Single = FattPress + PressDiff
                    Dim MaxAirFlow As Single = 1622.4
                    Dim MinAirFlow As Single = 0
                    Dim StepAirFlow As Single = MaxAirFlow - MinAirFlow
                    AirFlowCalc = MinAirFlow
                    ' Decade search from 0: each decade steps forward by a tenth of the previous
                    ' step (162.24, 16.224 and so on) until the curve pressure n3*q^3 + n2*q^2 +
                    ' n1*q + C drops below the target, then steps back one, keeping the last point
                    ' still at or above it. After five decades the resolution is about 0.016 and
                    ' the reach about 1622.4.
                    For Decade As Integer = 1 To 5
                        StepAirFlow /= 10
                        For StepIdx As Integer = 1 To 10
                            AirFlowCalc += StepAirFlow
                            Dim Cubic As Single = -(AirFlowCalc * AirFlowCalc * AirFlowCalc + Norm2 * AirFlowCalc * AirFlowCalc + Norm1 * AirFlowCalc)
                            If -(Cubic * n3 - C) < TargetPress Then Exit For
                        Next
                        AirFlowCalc -= StepAirFlow
                    Next
                End If
                ' Very small airflows and any below 11% of speed 1 count as no flow; speed 1 is
                ' compared with its cleared value 0, so only the 0.1 floor applies to it. With
                ' speed 1 at 1000, later speeds under 110 become 0.
                If AirFlowCalc < 0.1 Then
                    AirFlowCalc = 0
                ElseIf AirFlowCalc < CRS_ECM_AirFlow(1) * 0.11 Then
                    AirFlowCalc = 0
                End If
                CRS_ECM_AirFlow(Speed_Number) = AirFlowCalc
                If AirFlowCalc > 0 Then
                    ' Coefficient set 2 gives motor watts at the solved airflow, with the same
                    ' quadratic or cubic split by size.
                    n2 = CRS_ECM_n2(Speed_Number, PUBLIC_DEFS.mdIdx, 2)
                    n1 = CRS_ECM_n(Speed_Number, PUBLIC_DEFS.mdIdx, 2)
                    C = CRS_ECM_C(Speed_Number, PUBLIC_DEFS.mdIdx, 2)
                    Dim MotorW As Single
                    If PUBLIC_DEFS.mdIdx <= 2 Then
                        MotorW = n2 * AirFlowCalc * AirFlowCalc + n1 * AirFlowCalc + C
                    Else
                        n3 = CRS_ECM_n3(Speed_Number, PUBLIC_DEFS.mdIdx, 2)
                        MotorW = n3 * AirFlowCalc * AirFlowCalc * AirFlowCalc + n2 * AirFlowCalc * AirFlowCalc + n1 * AirFlowCalc + C
                    End If
                    CRS_ECM_Motor_W(Speed_Number) = MotorW
                    n2 = CRS_ECM_n2(Speed_Number, PUBLIC_DEFS.mdIdx, 3)
                    n1 = CRS_ECM_n(Speed_Number, PUBLIC_DEFS.mdIdx, 3)
                    C = CRS_ECM_C(Speed_Number, PUBLIC_DEFS.mdIdx, 3)
                    n3 = CRS_ECM_n3(Speed_Number, PUBLIC_DEFS.mdIdx, 3)
                End If
                ' Exits after a single pass unless the tested user's G3 filter applies; then it
                ' stops after pass 11 or once the relative change is under 0.1%. NaN never
                ' satisfies the convergence test, so such a speed runs all eleven passes.
                If Not IsUser("MELREMEX") OrElse Not Is_Melremex_G3_Filter() OrElse Iteration > 10 OrElse (Not (AirFlowCalc < 0.01) AndAlso Math.Abs((PrevAirFlow - AirFlowCalc) / AirFlowCalc) * 100 < 0.1) Then
                    Exit Do
                End If
                PrevAirFlow = AirFlowCalc
            Loop
        Next Speed_Number

        ' NaN from a failed square root is replaced by 0 so later comparisons and sums see no
        ' flow.
        For Speed_Number = 1 To CRS_ECM_FullNumOfSpeeds
            If Single.IsNaN(CRS_ECM_AirFlow(Speed_Number)) Then
                CRS_ECM_AirFlow(Speed_Number) = 0
            End If
        Next
    End Sub

    ''' <summary>
    ''' Combines coil classes into a depth index for the MTL_ECM tables: the class of coil position
    ''' 2 gives 1 or 2, and with two coils the class of position 1 adds 1 for class 3 or 2 for class
    ''' 4, so classes 2 and 4 give 4. Other classes leave the default 1. Callers subtract 1 to index
    ''' WTAB_DATITEC2.
    ''' </summary>
    Public Function MTL_ECM_coil_dept() As Integer
        Dim Fantipo As Int16 = inp(PUBLIC_DEFS.ActualPos).FanType
        Dim NumOfCoils As Int16 = inp(PUBLIC_DEFS.ActualPos).NumOfCoils
        MTL_ECM_coil_dept = 1
        Dim CoilType As Integer = PUBLIC_DEFS.CoilType
        Dim Cod As Int16 = PUBLIC_DEFS.CoilClassInXLS(Fantipo, GiveXLS_COIL_IDX(Fantipo, 2, CoilType))
        If Cod = 1 Then MTL_ECM_coil_dept = 1
        If Cod = 2 Then MTL_ECM_coil_dept = 2

        If NumOfCoils = 2 Then
            Cod = PUBLIC_DEFS.CoilClassInXLS(Fantipo, GiveXLS_COIL_IDX(Fantipo, 1, CoilType))

            If Cod = 3 Then MTL_ECM_coil_dept += 1
            If Cod = 4 Then MTL_ECM_coil_dept += 2
        End If
    End Function
    ''' <summary>
    ''' MTL_ECM version of the per-speed bisection, with tables chosen by coil depth and results
    ''' stored in MTL_ECM_AirFlow and MTL_ECM_Motor_W. Its filter loss coefficients equal the Filter
    ''' = 1 terms of AirFlowMTO for sizes 1 to 5, MTL_ECM_n2 being the linear term and MTL_ECM_Pa
    ''' the quadratic.
    ''' </summary>
    Public Sub AirFlows_MTL_ECM()
        Dim coil_dept As Integer = MTL_ECM_coil_dept()
        Dim MTL_ECM_Pa() As Single = {0, 0.0000029191, 0.0000029191, 0.0000018397, 0.0000010836, 0.00000069717}
        Dim MTL_ECM_n2() As Single = {0, 0.018092, 0.018092, 0.012802, 0.010212, 0.0090602}

        Dim FattPressIdx As Integer = inp(PUBLIC_DEFS.ActualPos).ExtPressIdx
        Dim FattPress As Single = PUBLIC_DEFS.FC(25).ExtPress(FattPressIdx) 'Pascal
        Dim Speed_Number As Integer
        Try
            For Speed_Number = 1 To MTL_ECM_FullNumOfSpeeds
                MTL_ECM_AirFlow(Speed_Number) = 0
            Next

            For Speed_Number = 1 To MTL_ECM_FullNumOfSpeeds
                Dim SpeedIdx As Integer = Speed_Number

                Dim max_col As Integer = WTAB_DATITEC2.MTL_ECM_max_col(coil_dept - 1, PUBLIC_DEFS.mdIdx - 1)
                Dim mass1 As Single = WTAB_DATITEC2.MTL_ECM_m3h(coil_dept - 1, 0, PUBLIC_DEFS.mdIdx - 1)
                Dim mass2 As Single = WTAB_DATITEC2.MTL_ECM_m3h(coil_dept - 1, max_col, PUBLIC_DEFS.mdIdx - 1)
                Dim Pascal As Single
                Dim column As Integer
                For column = 0 To max_col
                    Pascal = WTAB_DATITEC2.MTL_ECM_Pascal(coil_dept - 1, column, SpeedIdx - 1, PUBLIC_DEFS.mdIdx - 1)
                    If Not Pascal = 0 Then
                        mass1 = WTAB_DATITEC2.MTL_ECM_m3h(coil_dept - 1, column, PUBLIC_DEFS.mdIdx - 1)
                        Exit For
                    End If
                Next column

                PUBLIC_DEFS.AirFlow = (mass1 + mass2) / 2
                Dim differiza As Single = (mass1 - mass2) / 4

                Dim index As Integer
                Dim comodo As Single
                Dim index_lessAirflow As Integer
                Dim InterPol As Single
                Dim InterPol2 As Single
                Dim massPress As Single
                For index = 1 To 40
                    comodo = FattPress
                    column = max_col
                    For i As Integer = 1 To max_col
                        If WTAB_DATITEC2.MTL_ECM_m3h(coil_dept - 1, i, PUBLIC_DEFS.mdIdx - 1) < PUBLIC_DEFS.AirFlow Then
                            column = i
                            Exit For
                        End If
                    Next
                    index_lessAirflow = column - 1
                    Dim massCol As Single = WTAB_DATITEC2.MTL_ECM_m3h(coil_dept - 1, column, PUBLIC_DEFS.mdIdx - 1)
                    Dim massLess As Single = WTAB_DATITEC2.MTL_ECM_m3h(coil_dept - 1, index_lessAirflow, PUBLIC_DEFS.mdIdx - 1)
                    InterPol = (PUBLIC_DEFS.AirFlow - massCol) / (massLess - massCol)
                    InterPol2 = (1 - InterPol)
                    Dim mass1Press As Single = WTAB_DATITEC2.MTL_ECM_Pascal(coil_dept - 1, column, SpeedIdx - 1, PUBLIC_DEFS.mdIdx - 1)
                    Dim mass2Press As Single = WTAB_DATITEC2.MTL_ECM_Pascal(coil_dept - 1, index_lessAirflow, SpeedIdx - 1, PUBLIC_DEFS.mdIdx - 1)
                    massPress = InterPol * mass2Press + InterPol2 * mass1Press

                    Dim ScelError_n2 As Single = MTL_ECM_n2(PUBLIC_DEFS.mdIdx)
                    Dim ScelError_Porta2_ As Single = MTL_ECM_Pa(PUBLIC_DEFS.mdIdx)
                    Dim PressDiff As Single
                    If IsUser("MELREMEX") AndAlso Is_Melremex_G3_Filter() Then
                        PressDiff = (ScelError_n2 * PUBLIC_DEFS.AirFlow) + (ScelError_Porta2_ * PUBLIC_DEFS.AirFlow * (PUBLIC_DEFS.AirFlow))
                        comodo = FattPress + PressDiff
                    End If
                    If comodo < massPress Then
                        PUBLIC_DEFS.AirFlow += differiza
                    Else
                        PUBLIC_DEFS.AirFlow -= differiza
                    End If
                    If differiza < 0.1 Then Exit For
                    differiza *= 0.5
                Next index
                If (PUBLIC_DEFS.AirFlow < (mass2 + 0.2)) And (comodo > massPress) Then
                    PUBLIC_DEFS.AirFlow = 0
                End If
                MTL_ECM_AirFlow(Speed_Number) = PUBLIC_DEFS.AirFlow

                Dim mass1Watt As Single = WTAB_DATITEC2.MTL_ECM_Watt(coil_dept - 1, column, SpeedIdx - 1, PUBLIC_DEFS.mdIdx - 1)
                Dim mass2Watt As Single = WTAB_DATITEC2.MTL_ECM_Watt(coil_dept - 1, index_lessAirflow, SpeedIdx - 1, PUBLIC_DEFS.mdIdx - 1)
                PUBLIC_DEFS.MotorWatt = InterPol * mass2Watt + InterPol2 * mass1Watt
                MTL_ECM_Motor_W(Speed_Number) = PUBLIC_DEFS.MotorWatt
            Next Speed_Number
        Catch ex As Exception

            PUBLIC_DEFS.FANCOIL_SELECTION_ERROR_CODE = 54
            DoMsgBox(ex.ToString, 30000)
        End Try
    End Sub
    ''' <summary>
    ''' Same lookup as CRSL_ECM_Speed_from_m3h on the coil-depth tables. When the required pressure
    ''' is under 1 Pa, speeds above 4 Pa are skipped, so only a speed delivering between 0 and 4 Pa
    ''' is returned: pressure 0 at index 17 and 2 at index 16 choose 16. A requested m3h above
    ''' column 1 makes the weight extrapolate toward column 0.
    ''' </summary>
    Public Function MTL_ECM_Speed_from_m3h() As Single
        Dim coil_dept As Integer = MTL_ECM_coil_dept()
        Dim m3h As Single = inp(PUBLIC_DEFS.ActualPos).m3h
        Dim ExtPressIdx As Integer = inp(PUBLIC_DEFS.ActualPos).ExtPressIdx
        Dim FanType As Integer = inp(PUBLIC_DEFS.ActualPos).FanType
        Dim FattPress As Single = PUBLIC_DEFS.FC(FanType).ExtPress(ExtPressIdx) 'Pascal
        Try
            Dim max_col As Integer = WTAB_DATITEC2.MTL_ECM_max_col(coil_dept - 1, PUBLIC_DEFS.mdIdx - 1)
            Dim column As Integer = max_col
            Dim SpeedLoop As Integer
            For i As Integer = 1 To max_col
                If WTAB_DATITEC2.MTL_ECM_m3h(coil_dept - 1, i, PUBLIC_DEFS.mdIdx - 1) < m3h Then
                    column = i
                    Exit For
                End If
            Next
            Dim mass1 As Single = WTAB_DATITEC2.MTL_ECM_m3h(coil_dept - 1, column, PUBLIC_DEFS.mdIdx - 1)
            Dim mass2 As Single = WTAB_DATITEC2.MTL_ECM_m3h(coil_dept - 1, column - 1, PUBLIC_DEFS.mdIdx - 1)
            Dim InterPol As Single = (m3h - mass1) / (mass2 - mass1)
            Dim InterPol2 As Single = (1 - InterPol)
            MTL_ECM_Speed_from_m3h = 0
            For SpeedLoop = (MTL_ECM_FullNumOfSpeeds) To 1 Step -1
                Dim mass1Press As Single = WTAB_DATITEC2.MTL_ECM_Pascal(coil_dept - 1, column, SpeedLoop - 1, PUBLIC_DEFS.mdIdx - 1)
                Dim mass2Press As Single = WTAB_DATITEC2.MTL_ECM_Pascal(coil_dept - 1, column - 1, SpeedLoop - 1, PUBLIC_DEFS.mdIdx - 1)
                Dim massPress As Single = InterPol * mass2Press + InterPol2 * mass1Press
                If (FattPress < 1) And (massPress > 4) Then Continue For
                If massPress >= FattPress And massPress > 0 Then
                    MTL_ECM_Speed_from_m3h = SpeedLoop
                    Exit For
                End If
            Next
        Catch ex As Exception
            PUBLIC_DEFS.FANCOIL_SELECTION_ERROR_CODE = 54
            DoMsgBox(ex.ToString, 30000)
            MTL_ECM_Speed_from_m3h = 0
        End Try
    End Function
End Module
