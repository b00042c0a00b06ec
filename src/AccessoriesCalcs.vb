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

    ' Pieces of accessory AccNum in the current position.
    Public Sub Set_Accessory_Pieces(ByVal AccNum As Integer, ByVal Pieces As Short)
        inp(ActualPos).AccSelected(AccNum) = Pieces
    End Sub

    Public Function Give_Acc_Pieces(ByVal AccNum As Integer) As Short
        Return inp(ActualPos).AccSelected(AccNum)
    End Function

    Public Function IsAccSelected(ByVal AccNum As Integer) As Boolean
        Return Give_Acc_Pieces(AccNum) > 0
    End Function

    ' Last accessory number the offer loops over: every slot for the sheet-based tables (pieces
    ' by sheet number), the listed rows for GARRINIX (through AcsoryRecno), else the AccLins
    ' records.
    Public Function GET_Num_Acc() As Integer
        If IS_NEW_ACC() OrElse IsUser("MELREMEX JALRAREL") Then Return UBound(inp(ActualPos).AccSelected)
        If IsUser("GARRINIX") Then Return AccGridNumOfItems
        Return NumAcc
    End Function

    ' A new position is a copy of the previous one (AskMoreGrid) and shares its accessory array:
    ' it gets its own copy of the pieces.
    Public Sub Set_Accessory_Pieces_for_New_Position()
        inp(ActualPos).AccSelected = inp(ActualPos).AccSelected.Clone()
    End Sub

    ' Fills the old-style accessory selection through the grid form's own fill, without showing it.
    Public Sub AccessoriesFillData()
        My.Forms.AccGrid.FillData()
    End Sub

    ' Fills the new-style accessory selection through the grid form's own fill, without showing it.
    Public Sub OPENXML_FillData_NEW()
        My.Forms.AccGrid_NEW.OPENXML_FillData_NEW()
    End Sub
End Module
