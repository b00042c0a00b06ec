''' <summary>
''' Technical-data tables that Read_DATITEC loads from the workbook (fan curves, CFF_ECM factors,
''' price list by part code). Curve tables: column 0 is the highest airflow; they are allocated by
''' Read_DATITEC, whose data set their column counts.
''' </summary>
Module WTAB_DATITEC2
    ''' <summary>CFF_ECM sensible-safety polynomial of one size (CALC_0.SAFETY_FACTOR_CFF_ECM); C(0..5).</summary>
    Public Structure CFF_FactorData
        Dim Max_Speed As Single
        Dim Fc_High_speed As Single
        Dim C() As Single
        Dim Fc As Single
    End Structure
    Public CFF_FACTORS() As CFF_FactorData ' (size)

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
        Throw New NotImplementedException()
    End Sub
End Module
