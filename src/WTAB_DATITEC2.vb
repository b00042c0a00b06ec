Imports System.Reflection

''' <summary>
''' Technical-data tables that Read_DATITEC loads from the workbook (fan curves, CFF_ECM factors,
''' price list by part code). Curve tables: column 0 is the highest airflow; they are allocated by
''' Read_DATITEC, whose data set their column counts.
''' </summary>
''' <remarks>
''' Sheet layouts read here. Each sheet has its descriptor cell (READ_WORKBOOK) with first row 1, so
''' sheet rows 1 and 2 (title, column heads) are skipped and data start at sheet row 3. Columns A, B,
''' ... are area columns 0, 1, ... An empty cell reads as 0. Areas are A..AD except where given.
''' * DatiTec, CRS_ECM, CRS-ECM-DBA, CRSL, CRSL2, CRSL_ECM, CRSL_ECM2, CRSO, CRSO2, MTO, MTO2,
'''   MTL_ECM, MTL_ECM2, FAIR_SK: two kinds of row, told apart by column A.
'''   - Speed row, A = FanType (a number): B size, C speed (SP index), D motor power W, E..G sound
'''     power dB(A) for DBA_PARAMETERS 1..3, H noise rating, I noise criteria, J/K throw cooling/
'''     heating m, L..Q AirFlow (m3/h shown in the grid), R..W AirFlowReal (m3/h through the coil),
'''     X..AC AirFlowRealHeating (m3/h, heating), each for XLS coil index 1..6 -> FC(A).SZ(B).SP(C).
'''   - Table row, A = a table name, then the indexes of the first value, then the values up to an
'''     empty cell:
'''     "ExtPress" FanType, column: external pressures Pa -> FC().ExtPress();
'''     "FattPressEstM3" FanType, size, column: airflow factors -> FC().SZ().FattPressEstM3();
'''     "CFF_FACTORS" size: Max_Speed (m/s), Fc_High_speed, Fc, C0..C5 -> CFF_FACTORS(size);
'''     any other name is a Public array or number of WTAB_DATITEC2, Speed_Functions or PUBLIC_DEFS
'''     with all its indexes (e.g. "CRC_STD_speed" 9, 1: 5, 3, 1; "dBA_CRSL_in" 1, 1, 0: 45, 47;
'''     "CRS_ECM_FullNumOfSpeeds": 19). The values run along the last index, or along the index
'''     written with a trailing "+" ("CRSO_m3h" 0+, 1, 2: m3h of columns 0, 1, ...). A row "name"
'''     "ReDim" b1, b2, ... allocates a table (upper bounds); it must precede the rows that fill it
'''     (CRSO_m3h, CRS_ECM_VOLT, ...).
''' * GEOM_DAT (A..P): A FanType, B size, C XLS coil index, D rows, E Geometria (5 = P2522,
'''   8 = P2525, 13/14 = P5440), F circuits, G tubes per row (25 mm pitch), H missing tubes,
'''   I finned length mm, J fin pitch mm, K fin pitch of a single heating coil mm (0 = J), L/M
'''   capacity divisor heating/cooling, N/O equivalent length heating/cooling -> batter(A, B, C);
'''   P coil class of the index (1 standard, 2 high power, 3/4 additional) -> CoilClassInXLS(A, C).
''' * CERTIF (A..I): A number of coils, B FanType, C function (1 heating, 2 cooling), D size, E coil
'''   type, F speed (SP index), G total W, H sensible W (motor heat not deducted), I water pressure
'''   drop kPa -> CERTIF_VALS.
''' * ListGen21 (A..C): A part code, B price -> SorteList_PRICES (C is a description, not read).
''' LISTINO_SAB_FR is not read.
''' </remarks>
Module WTAB_DATITEC2
    ''' <summary>CFF_ECM sensible-safety polynomial of one size (CALC_0.SAFETY_FACTOR_CFF_ECM); C(0..5).</summary>
    Public Structure CFF_FactorData
        Dim Max_Speed As Single
        Dim Fc_High_speed As Single
        Dim C() As Single
        Dim Fc As Single
    End Structure
    Public CFF_FACTORS(10) As CFF_FactorData ' (size)

    ' Part code -> price text
    Public SorteList_PRICES As New SortedList(Of String, String)

    ' CRSO and MTO: (column, speed-1, size-1); max_col (speed-1, size-1)
    Public CRSO_m3h(,,), CRSO_Pascal(,,), CRSO_Watt(,,) As Single
    Public CRSO_max_col(,) As Integer
    Public MT_m3h(,,), MT_Pascal(,,), MT_Watt(,,) As Single
    Public MT_max_col(,) As Integer
    ' CRSL and CRSL_ECM: m3h (column, size-1); Pascal, Watt (column, speed-1, size-1); max_col (size-1)
    Public CRSL_m3h(,) As Single
    Public CRSL_Pascal(,,), CRSL_Watt(,,) As Single
    Public CRSL_max_col() As Integer
    Public CRSL_ECM_m3h(,) As Single
    Public CRSL_ECM_Pascal(,,), CRSL_ECM_Watt(,,) As Single
    Public CRSL_ECM_max_col() As Integer
    ' MTL_ECM: m3h (depth-1, column, size-1); Pascal, Watt (depth-1, column, speed-1, size-1); max_col (depth-1, size-1)
    Public MTL_ECM_m3h(,,) As Single
    Public MTL_ECM_Pascal(,,,), MTL_ECM_Watt(,,,) As Single
    Public MTL_ECM_max_col(,) As Integer

    Public Sub Read_DATITEC()
        For Each s In {WorkSheets.DatiTec, WorkSheets.CRS_ECM, WorkSheets.CRS_ECM_DBA, WorkSheets.CRSL, WorkSheets.CRSL2,
                       WorkSheets.CRSL_ECM, WorkSheets.CRSL_ECM2, WorkSheets.CRSO, WorkSheets.CRSO2, WorkSheets.MTO,
                       WorkSheets.MTO2, WorkSheets.MTL_ECM, WorkSheets.MTL_ECM2, WorkSheets.FAIR_SK}
            For Each f In Rows(s)
                If IsNumeric(f(0)) Then SpeedRow(f) Else TableRow(f)
            Next
        Next
        For Each f In Rows(WorkSheets.GEOM_DAT)
            With batter(N(f, 0), N(f, 1), N(f, 2))
                .Rows = V(f, 3) : .Geometria = N(f, 4) : .Circuits = N(f, 5) : .Tubes = N(f, 6) : .TubiSaltati = N(f, 7)
                .FinLen = V(f, 8) : .PassoAlette = V(f, 9) : .PassoAlette2 = V(f, 10)
                .CoeffCaldo = V(f, 11) : .CoeffFreddo = V(f, 12) : .LungEquivCaldo = V(f, 13) : .LungEquivFreddo = V(f, 14)
            End With
            CoilClassInXLS(N(f, 0), N(f, 2)) = N(f, 15)
        Next
        For Each f In Rows(WorkSheets.CERTIF)
            With CERTIF_VALS(N(f, 0) - 1, N(f, 1) - 1, N(f, 2) - 1, N(f, 3), N(f, 4) - 1, N(f, 5) - 1)
                .kWTot = V(f, 6) : .kWSens = V(f, 7) : .kPa = V(f, 8)
            End With
        Next
        For Each f In Rows(WorkSheets.ListGen21)
            SorteList_PRICES(Trim(f(0))) = Trim(f(1))
        Next
    End Sub

    Private Sub SpeedRow(f As String())
        With FC(N(f, 0)).SZ(N(f, 1)).SP(N(f, 2))
            .MotorW = V(f, 3)
            For c = 1 To 3 : .dBa(c) = V(f, 3 + c) : Next
            .NoiseRating = V(f, 7) : .NoiseCriteria = V(f, 8) : .ThrowDistanceCooling = V(f, 9) : .ThrowDistanceHeating = V(f, 10)
            For c = 1 To 6
                .AirFlow(c) = V(f, 10 + c) : .AirFlowReal(c) = V(f, 16 + c) : .AirFlowRealHeating(c) = V(f, 22 + c)
            Next
        End With
    End Sub

    Private Sub TableRow(f As String())
        Dim k As Integer = 0, nm As String = Trim(f(0))
        Select Case nm
            Case "ExtPress"
                For Each x In Vals(f, 3) : FC(N(f, 1)).ExtPress(N(f, 2) + k) = Val(x) : k += 1 : Next
            Case "FattPressEstM3"
                For Each x In Vals(f, 4) : FC(N(f, 1)).SZ(N(f, 2)).FattPressEstM3(N(f, 3) + k) = Val(x) : k += 1 : Next
            Case "CFF_FACTORS"
                With CFF_FACTORS(N(f, 1))
                    .Max_Speed = V(f, 2) : .Fc_High_speed = V(f, 3) : .Fc = V(f, 4)
                    .C = {V(f, 5), V(f, 6), V(f, 7), V(f, 8), V(f, 9), V(f, 10)}
                End With
            Case Else
                ' A Public field of the modules that hold the calculation tables, found by name.
                Dim fi As FieldInfo = Nothing
                For Each t In {GetType(WTAB_DATITEC2), GetType(Speed_Functions), GetType(PUBLIC_DEFS)}
                    If fi Is Nothing Then fi = t.GetField(nm)
                Next
                If fi Is Nothing Then Throw New KeyNotFoundException("sab.xlsx: unknown table " & nm)
                If Not fi.FieldType.IsArray Then
                    fi.SetValue(Nothing, Convert.ChangeType(Val(f(1)), fi.FieldType))
                    Exit Sub
                End If
                Dim et As Type = fi.FieldType.GetElementType()
                If Trim(f(1)) = "ReDim" Then
                    fi.SetValue(Nothing, Array.CreateInstance(et, Vals(f, 2).Select(Function(b) CInt(Val(b)) + 1).ToArray()))
                    Exit Sub
                End If
                Dim a As Array = fi.GetValue(Nothing)
                Dim ix(a.Rank - 1) As Integer, run As Integer = a.Rank - 1
                For k = 0 To a.Rank - 1
                    ix(k) = N(f, 1 + k)
                    If Trim(f(1 + k)).EndsWith("+") Then run = k
                Next
                For Each x In Vals(f, 1 + a.Rank)
                    If et Is GetType(String) Then
                        a.SetValue(x, ix)
                    ElseIf et.IsEnum Then
                        a.SetValue([Enum].ToObject(et, CInt(Val(x))), ix)
                    Else
                        a.SetValue(Convert.ChangeType(Val(x), If(et Is GetType(Object), GetType(Single), et)), ix)
                    End If
                    ix(run) += 1
                Next
        End Select
    End Sub

    ' Data rows of a sheet: sheet row 3 on, rows with column A empty left out.
    Private Function Rows(s As WorkSheets) As IEnumerable(Of String())
        Return WORK_BOOK(s).Skip(2).Where(Function(f) Trim(f(0)) <> "")
    End Function
    ' Cells from column i up to the first empty one.
    Private Function Vals(f As String(), i As Integer) As IEnumerable(Of String)
        Return f.Skip(i).TakeWhile(Function(x) Trim(x) <> "")
    End Function
    Private Function V(f As String(), i As Integer) As Single
        Return CSng(Val(f(i)))
    End Function
    Private Function N(f As String(), i As Integer) As Integer
        Return CInt(Val(f(i)))
    End Function
End Module
