' Accessory selection of the current position: the lists that the accessory grids fill and the
' pieces of each accessory (kept with the position's unit data).
Module AccessoriesCalcs
    Public AccGridNumOfItems As Short                       ' rows listed by the accessory grid
    Public AcsoryRecno(1000) As Integer                     ' accessory number of each row (1-based)
    Public AcsorySIGLA(1000) As String                      ' type code of each row (1-based)
    Public Why_Not_Included(1000) As String                 ' by accessory number: "OK" when listed

    ' Clears the accessory selection of the current position.
    Public Sub Initialize_AccSelected()
        Initialize_AccSelected2(inp(ActualPos))
    End Sub

    ' Clears the accessory selection of a position read from an older project file.
    Public Sub Initialize_AccSelected2(ByRef Unit As InpDatEachUnit)
        ReDim Unit.AccSelected(1000)
    End Sub

    Public Sub Initialize_AccSelected3(ByRef Unit As InpDatEachUnit)
        Initialize_AccSelected2(Unit)
    End Sub

    ' Gives a position read from a project file its full accessory slots.
    Public Sub SET_LENGTH_AccSelected(ByRef Unit As InpDatEachUnit)
        ReDim Preserve Unit.AccSelected(1000)
    End Sub

    Public Sub Set_Accessory_Pieces(ByVal AccNum As Integer, ByVal Pieces As Short)
        Throw New NotImplementedException()
    End Sub

    Public Function Give_Acc_Pieces(ByVal AccNum As Integer) As Short
        Throw New NotImplementedException()
    End Function

    Public Function IsAccSelected(ByVal AccNum As Integer) As Boolean
        Throw New NotImplementedException()
    End Function

    Public Function GET_Num_Acc() As Integer
        Throw New NotImplementedException()
    End Function

    Public Sub Set_Accessory_Pieces_for_New_Position()
        Throw New NotImplementedException()
    End Sub

    ' Fills the old-style accessory selection without showing a grid (MainProg.ASKACSORIES).
    Public Sub AccessoriesFillData()
        Throw New NotImplementedException()
    End Sub

    ' Fills the new-style accessory selection through the grid form's own fill, without showing it.
    Public Sub OPENXML_FillData_NEW()
        My.Forms.AccGrid_NEW.OPENXML_FillData_NEW()
    End Sub
End Module
