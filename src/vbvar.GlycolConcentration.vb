' Converts a short index into a glycol concentration value in steps of five.
Partial Module vbvar
#Region "Private Functions"
    Private Function GlycolConc_from_Index(ByVal GlycolConcIdx As Short) As Single
        Dim local_value As Single
        ' Indices 0 to 9 give 5 to 50, while index 10 restarts at 10 and index 20 gives 60.
        If (GlycolConcIdx > 9) Then
            local_value = 5 * GlycolConcIdx - 40
        Else
            local_value = 5 * GlycolConcIdx + 5
        End If
        Return local_value
    End Function
#End Region
End Module
