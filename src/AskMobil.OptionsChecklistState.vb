' Keeps two checked option lists in step with the current record inp(ActualPos). CKCOMBO_LIST2's
' checked items are packed into the bitmask CKCOMBO_INPUT by OR-ing CODE(i), and MTO_ACCESSORIES'
' fixed items map to Filter, Plenum and Connection_Side. Loading goes from record to list through
' the Set_*_CheckState methods, and user clicks go from list to record through the ItemCheck
' handlers and the Save_* methods. Items sharing a GROUP value act as one-of choices, and groups
' numbered 100 or more keep at least one item checked. The handlers act only while the shared
' CLICKSTOP is 0, and they and CKCOMBO_LIST2_Set_State_From_Esecuz_Code set it to -1 while
' changing check states, so the ItemCheck events this raises are ignored.
Partial Class AskMobil
    Inherits System.Windows.Forms.Form

    Private Sub Set_ChekList_Data_at_Load()
        Set_ChekList_Data_CCN()
        Set_ChekList_Data_CRC()
        Set_ChekList_Data_CVP()
        Set_ChekList_Data_CFF()
        ' These three assignments run after the four Set_ChekList_Data_* calls. They store the
        ' G3-filter index in the return-front slot of CRC_Melremex_DISABLES2, and the TOUCH and
        ' ECO indexes in the IV slots of CFF_DISABLES and CFF_DISABLES2.
        CRC_Melremex_DISABLES2(idx_CRC_MELREMEX_Return_Front) = idx_CRC_MELREMEX_G3_filter
        CFF_DISABLES(CFF_indexof_IV) = CFF_indexof_Command_TOUCH
        CFF_DISABLES2(CFF_indexof_IV) = CFF_indexof_Command_ECO

        ' The version descriptions and the speed-range rules are applied for CRC and CCN units
        ' only when the user is MELREMEX. The CVP descriptions below are filled for any user.
        If IsUser("MELREMEX") Then
            If IS_CRC() Or IS_CRC_ECM() Then
                CKCOMBO_LIST2_Fill_DescrOfVERSIONS_CRC_Melremex()
                CKCOMBO_LIST2_Set_SpeedRange_Melremex_at_Loasd()
            End If
            If IS_CCN() Or IS_CCN_ECM() Then
                CKCOMBO_LIST2_Fill_DescrOfVERSIONS_CCN_Melremex()
                CKCOMBO_LIST2_Set_SpeedRange_Melremex_at_Loasd()
            End If
        End If
        If IS_CVP() Or IS_CVP_ECM() Then
            CKCOMBO_LIST2_Fill_DescrOfVERSIONS_CVP()
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds CKCOMBO_INPUT from what the list shows now. Disabled and Comment items add no bits.
    ''' For example, checked active items with CODE 1 and 4 give a mask of 5. When idxEsecuz is
    ''' negative, the method returns early and the mask keeps its old value.
    ''' </summary>
    Private Sub CKCOMBO_LIST2_Set_Esecuz_Code_From_State()
        If idxEsecuz < 0 Then Exit Sub

        CKCOMBO_INPUT = 0
        Dim chk = CKCOMBO_LIST2
        Dim i As Integer
        For i = 0 To chk.Items.Count - 1
            If chk.Item(i) <> MyCheckedListBox.MyItemTypeEnum.Disabled AndAlso chk.Item(i) <> MyCheckedListBox.MyItemTypeEnum.Comment Then
                If chk.GetItemCheckState(i) = CheckState.Checked Then
                    CKCOMBO_INPUT = CKCOMBO_INPUT Or CODE(i)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Hides all five option controls and then shows only lst(idxEsecuz). Unlike its neighbours, it
    ''' does not test idxEsecuz &lt; 0, so idxEsecuz must already be a valid index into lst.
    ''' </summary>
    Private Sub SetEsecuzVisible()
        MTO_ACCESSORIES.Visible = False
        CHECKED_COMBO_BTN_DROPDOWN.Visible = False
        CHECKED_COMBO_LABEL.Visible = False
        CHECKED_COMBO_PICT.Visible = False
        CKCOMBO_LIST2.Visible = False

        lst(idxEsecuz).Visible = True
    End Sub

    ''' <summary>
    ''' Mirrors the record into MTO_ACCESSORIES. Filter 1 checks item 0, Filter 2 checks item 1, and
    ''' any other value clears both, so at most one of the two is checked. SetItemCheckState raises
    ''' ItemCheck, so MTO_ACCESSORIES_ItemCheck runs for each change unless CLICKSTOP is nonzero.
    ''' </summary>
    Private Sub Set_MTO_ACCESSORIES_State()
        With MTO_ACCESSORIES
            Select Case inp(ActualPos).Filter
                Case 1
                    .SetItemCheckState(0, CheckState.Checked)
                    .SetItemCheckState(1, CheckState.Unchecked)
                Case 2
                    .SetItemCheckState(0, CheckState.Unchecked)
                    .SetItemCheckState(1, CheckState.Checked)
                Case Else
                    .SetItemCheckState(0, CheckState.Unchecked)
                    .SetItemCheckState(1, CheckState.Unchecked)
            End Select

            Select Case inp(ActualPos).Plenum
                Case 1
                    .SetItemCheckState(2, CheckState.Checked)
                Case Else
                    .SetItemCheckState(2, CheckState.Unchecked)
            End Select

            ' Item 3, the right-side connection, is touched only for the MELREMEX user.
            ' Connection_Side 1 checks it.
            If IsUser("MELREMEX") Then
                Select Case inp(ActualPos).Connection_Side
                    Case 1
                        .SetItemCheckState(3, CheckState.Checked)
                    Case Else
                        .SetItemCheckState(3, CheckState.Unchecked)
                End Select
            End If
        End With
    End Sub

    ''' <summary>
    ''' For plain CCN/CRC units both speed items stay selectable. For the ECM variants, SpeedRange
    ''' is forced to 0, the standard item is checked and both speed items are marked Disabled, so
    ''' the user cannot change the choice.
    ''' </summary>
    Private Sub CKCOMBO_LIST2_Set_SpeedRange_Melremex_at_Loasd()
        With CKCOMBO_LIST2
            If (IS_CCN() Or IS_CCN_ECM()) Then
                If (IS_CCN()) Then
                    .Item(CCN_Melremex_idxSpeedRange_1) = MyCheckedListBox.MyItemTypeEnum.Active
                    .Item(CCN_Melremex_idxSpeedRange_2) = MyCheckedListBox.MyItemTypeEnum.Active
                Else
                    inp(ActualPos).SpeedRange = 0
                    .SetItemCheckState(CCN_Melremex_idxSpeedRange_1, CheckState.Checked)
                    .SetItemCheckState(CCN_Melremex_idxSpeedRange_2, CheckState.Unchecked)
                    .Item(CCN_Melremex_idxSpeedRange_1) = MyCheckedListBox.MyItemTypeEnum.Disabled
                    .Item(CCN_Melremex_idxSpeedRange_2) = MyCheckedListBox.MyItemTypeEnum.Disabled
                End If
                ' The order is mask from list, then record from mask, then list from mask.
                ' Disabled items add no bits, so for ECM units Save_CCN_ESECUZ_MELREMEX finds no
                ' special-speed bit and keeps SpeedRange 0. The reapply step then unchecks the
                ' disabled speed items, unless the group rule re-checks the first item of their
                ' group.
                CKCOMBO_LIST2_Set_Esecuz_Code_From_State()
                Save_CCN_ESECUZ_MELREMEX()
                CKCOMBO_LIST2_Set_State_From_Esecuz_Code()
            ElseIf (IS_CRC() Or IS_CRC_ECM()) Then
                If (IS_CRC()) Then
                    .Item(idx_CRC_MELREMEX_Special_Speed) = MyCheckedListBox.MyItemTypeEnum.Active
                    .Item(idx_CRC_MELREMEX_Standard_Speed) = MyCheckedListBox.MyItemTypeEnum.Active
                Else
                    inp(ActualPos).SpeedRange = 0
                    .SetItemCheckState(idx_CRC_MELREMEX_Standard_Speed, CheckState.Checked)
                    .SetItemCheckState(idx_CRC_MELREMEX_Special_Speed, CheckState.Unchecked)
                    .Item(idx_CRC_MELREMEX_Special_Speed) = MyCheckedListBox.MyItemTypeEnum.Disabled
                    .Item(idx_CRC_MELREMEX_Standard_Speed) = MyCheckedListBox.MyItemTypeEnum.Disabled
                End If
                CKCOMBO_LIST2_Set_Esecuz_Code_From_State()
                Save_CRC_ESECUZ_MELREMEX()
                CKCOMBO_LIST2_Set_State_From_Esecuz_Code()
            End If
            SetResaMaxModel()
            SetModelsByCoil()
        End With
    End Sub

    ''' <summary>
    ''' Pushes CKCOMBO_INPUT back onto the list. Each item whose CODE bit is in the mask is checked
    ''' and every other item is unchecked. Groups numbered 100 or more that end up empty get their
    ''' first item checked. CLICKSTOP is saved and set to -1, so these changes do not re-enter
    ''' CHK_COMBO_LIST2_ItemCheck. The value is restored at the end.
    ''' </summary>
    Private Sub CKCOMBO_LIST2_Set_State_From_Esecuz_Code()
        If idxEsecuz < 0 Then Exit Sub
        ' Both early exits happen before CLICKSTOP is changed, so nothing needs restoring on these
        ' paths.
        If CODE Is Nothing Then Exit Sub

        Dim q As Short = CLICKSTOP
        CLICKSTOP = -1

        Dim i As Integer
        With CKCOMBO_LIST2

            For i = 0 To .Items.Count - 1
                If ((CKCOMBO_INPUT And CODE(i)) <> 0) Then
                    .SetItemCheckState(i, CheckState.Checked)
                Else
                    .SetItemCheckState(i, CheckState.Unchecked)
                End If
            Next

            ' These arrays describe runs of adjacent items with equal GROUP values. jA holds the
            ' first index of a run, jX its group value and jC its checked count. Index 0 is unused
            ' and grp starts at 1, so at most 10 runs fit. A group value that appears in two
            ' separate places counts as two runs.
            Dim jA(10) As Integer
            Dim jB(10) As Integer

            Dim jX(10) As Integer
            Dim jC(10) As Integer

            Dim grp As Integer

            grp = 1
            jA(grp) = 0
            jX(grp) = GROUP(0)
            jC(grp) = 0
            ' Example: GROUP = {100,100,5,5,101} with only item 2 checked gives three runs, {0-1,
            ' 100, 0 checked}, {2-3, 5, 1} and {4, 101, 0}. The loop below therefore checks items
            ' 0 and 4.
            For i = 1 To .Items.Count - 1

                If GROUP(i) <> GROUP(i - 1) Then
                    grp = grp + 1
                    jC(grp) = 0

                    jA(grp) = i
                    jX(grp) = GROUP(i)
                End If

                jB(grp) = i

                If .GetItemCheckState(i) = CheckState.Checked Then
                    jC(grp) += 1
                End If

            Next
            ' The forced check also applies to Disabled items. CKCOMBO_INPUT is not updated here,
            ' so the forced item enters the mask only when the mask is next rebuilt from the list.
            For i = 1 To grp
                If (jX(i) >= 100) Then
                    If (jC(i) < 1) Then
                        .SetItemCheckState(jA(i), CheckState.Checked)
                    End If
                End If
            Next
        End With

        ' Both refreshes run while CLICKSTOP is still -1, so any check changes they make are also
        ' ignored by the handler.
        CHK_COMBO_LIST2_Cross_Disables()
        CHK_COMBO_LIST2_LBL_Text()

        CLICKSTOP = q
    End Sub

    ''' <summary>
    ''' Maps the six motor fan types to their motor-less counterparts (11→6, 13→5, 10→1, 9→4, 24→23,
    ''' 14→7). Every other FanType is returned as it is. The record is read but not written.
    ''' </summary>
    Private Function MELREMEX_Give_Fantype_NO_Motor() As Integer
        Dim ft As Integer

        Select Case inp(ActualPos).FanType
            Case (11) : ft = 6
            Case (13) : ft = 5
            Case (10) : ft = 1
            Case (9) : ft = 4
            Case (24) : ft = 23
            Case (14) : ft = 7
            Case Else : ft = inp(ActualPos).FanType
        End Select
        Return (ft)
    End Function

    ''' <summary>
    ''' With MotorType 1, this reverses MELREMEX_Give_Fantype_NO_Motor. For example, FanType 13
    ''' gives 5 there and 5 gives back 13 here. Nothing is written to the record.
    ''' </summary>
    Private Function MELREMEX_Give_Fantype_from_Motor() As Integer
        Dim ft As Integer
        Dim ftn As Integer

        ftn = inp(ActualPos).MotorType
        ft = inp(ActualPos).FanType

        ' MotorType 1 converts to the motor variant and 0 converts back, using the same six pairs
        ' as MELREMEX_Give_Fantype_NO_Motor. With any other MotorType, the fan type is returned
        ' unchanged.
        If ftn = 1 Then
            If (ft = 6) Then Return (11)
            If (ft = 5) Then Return (13)
            If (ft = 1) Then Return (10)
            If (ft = 4) Then Return (9)
            If (ft = 23) Then Return (24)
            If (ft = 7) Then Return (14)
        End If
        If ftn = 0 Then
            If (ft = 11) Then Return (6)
            If (ft = 13) Then Return (5)
            If (ft = 10) Then Return (1)
            If (ft = 9) Then Return (4)
            If (ft = 24) Then Return (23)
            If (ft = 14) Then Return (7)
        End If
        Return (ft)
    End Function

    ''' <summary>
    ''' The three return-air bits are tested in order bottom, front, uncased, so if several are set
    ''' the last one wins. If none is set, Melremex_RETURN_AIR_SIDE keeps its previous value.
    ''' </summary>
    Private Sub Save_CRC_ESECUZ_MELREMEX()
        If ((CKCOMBO_INPUT And CRC_Melremex_CodeOf(idx_CRC_MELREMEX_Return_Bottom)) <> 0) Then Melremex_RETURN_AIR_SIDE = 2
        If ((CKCOMBO_INPUT And CRC_Melremex_CodeOf(idx_CRC_MELREMEX_Return_Front)) <> 0) Then Melremex_RETURN_AIR_SIDE = 1
        If ((CKCOMBO_INPUT And CRC_Melremex_CodeOf(idx_CRC_MELREMEX_Uncased)) <> 0) Then Melremex_RETURN_AIR_SIDE = 3

        ' The side codes are swapped into Esecuz: front (1) becomes Esecuz 2 and bottom (2)
        ' becomes Esecuz 1, while uncased stays 3. Set_CRC_MELREMEX_CheckState reads Esecuz with
        ' this same encoding.
        If (Melremex_RETURN_AIR_SIDE = 1) Then inp(ActualPos).Esecuz = 2
        If (Melremex_RETURN_AIR_SIDE = 2) Then inp(ActualPos).Esecuz = 1
        If (Melremex_RETURN_AIR_SIDE = 3) Then inp(ActualPos).Esecuz = 3

        If ((CKCOMBO_INPUT And CRC_Melremex_CodeOf(idx_CRC_MELREMEX_Special_Speed)) <> 0) Then Melremex_Special_Speed = True Else Melremex_Special_Speed = False
        inp(ActualPos).SpeedRange = 0 : If (Melremex_Special_Speed = True) Then inp(ActualPos).SpeedRange = 1

        ' Melremex_Without_Filter changes here only when the standard-filter bit is set. Otherwise
        ' it keeps its earlier value.
        If ((CKCOMBO_INPUT And CRC_Melremex_CodeOf(idx_CRC_MELREMEX_Standard_filter)) <> 0) Then
            Melremex_G3_Filter = False : Melremex_Without_Filter = False
        End If
        If ((CKCOMBO_INPUT And CRC_Melremex_CodeOf(idx_CRC_MELREMEX_G3_filter)) <> 0) Then
            Melremex_G3_Filter = True
        Else
            Melremex_G3_Filter = False
        End If
        ' Filter is 3 when G3 is set, otherwise 1 when without-filter is set, otherwise 2. For
        ' example, the standard-filter bit alone clears both flags and gives Filter 2. Within this
        ' method Melremex_Without_Filter is only ever set to False.
        inp(ActualPos).Filter = 2 : If (Melremex_Without_Filter = True) Then inp(ActualPos).Filter = 1
        If (Melremex_G3_Filter = True) Then inp(ActualPos).Filter = 3

        ' Only the left-side bit is tested, so any mask without it yields Connection_Side 1 (right
        ' side).
        If ((CKCOMBO_INPUT And CRC_Melremex_CodeOf(idx_CRC_MELREMEX_LeftSide)) <> 0) Then
            inp(ActualPos).Connection_Side = 0
        Else
            inp(ActualPos).Connection_Side = 1
        End If

        InsSpeeds()
        SetExtPress()
    End Sub

    ''' <summary>
    ''' CCN options come in two-item pairs, and the bit of the second item of each pair decides the
    ''' flag. This gives Height, SpeedRange and Filter values of 0 or 1, which differs from the CRC
    ''' Filter scheme of 1/2/3. Esecuz is not written here.
    ''' </summary>
    Private Sub Save_CCN_ESECUZ_MELREMEX()
        If ((CKCOMBO_INPUT And CCN_Melremex_CodeOf(CCN_Melremex_idxHeight_2)) <> 0) Then Melremex_Special_Height = True Else Melremex_Special_Height = False

        If ((CKCOMBO_INPUT And CCN_Melremex_CodeOf(CCN_Melremex_idxFilter_2)) <> 0) Then Melremex_G3_Filter = True Else Melremex_G3_Filter = False
        If ((CKCOMBO_INPUT And CCN_Melremex_CodeOf(CCN_Melremex_idxSpeedRange_2)) <> 0) Then Melremex_Special_Speed = True Else Melremex_Special_Speed = False

        inp(ActualPos).Height = 0 : If Melremex_Special_Height = True Then inp(ActualPos).Height = 1

        inp(ActualPos).SpeedRange = 0 : If Melremex_Special_Speed = True Then inp(ActualPos).SpeedRange = 1

        inp(ActualPos).Filter = 0 : If Melremex_G3_Filter = True Then inp(ActualPos).Filter = 1

        If ((CKCOMBO_INPUT And CCN_Melremex_CodeOf(CCN_Melremex_idxLeftSide)) <> 0) Then
            inp(ActualPos).Connection_Side = 0
        Else
            inp(ActualPos).Connection_Side = 1
        End If
    End Sub


    ''' <summary>
    ''' Inverse of Save_CCN_ESECUZ_MELREMEX. In each pair, a field equal to 1 checks the second item
    ''' and any other value checks the first; that item's code is ORed into a mask rebuilt from 0.
    ''' Passing 1 to SetItemCheckState means CheckState.Checked. Example: Filter 0, Height 0,
    ''' SpeedRange 1 and Connection_Side 1 select Filter_1, Height_1, SpeedRange_2 and RightSide.
    ''' </summary>
    Private Sub Set_CCN_MELREMEX_CheckState()
        Dim chk = CKCOMBO_LIST2
        Dim iVal As Integer

        CKCOMBO_INPUT = 0
        ' A CRC-style Filter of 2 is rewritten to 0 in the record itself, so it selects the
        ' Filter_1 item.
        If inp(ActualPos).Filter = 2 Then inp(ActualPos).Filter = 0
        iVal = If(inp(ActualPos).Filter = 1, CCN_Melremex_idxFilter_2, CCN_Melremex_idxFilter_1) : chk.SetItemCheckState(iVal, 1) : CKCOMBO_INPUT = CKCOMBO_INPUT Or CCN_Melremex_CodeOf(iVal)
        iVal = If(inp(ActualPos).Height = 1, CCN_Melremex_idxHeight_2, CCN_Melremex_idxHeight_1) : chk.SetItemCheckState(iVal, 1) : CKCOMBO_INPUT = CKCOMBO_INPUT Or CCN_Melremex_CodeOf(iVal)
        iVal = If(inp(ActualPos).SpeedRange = 1, CCN_Melremex_idxSpeedRange_2, CCN_Melremex_idxSpeedRange_1) : chk.SetItemCheckState(iVal, 1) : CKCOMBO_INPUT = CKCOMBO_INPUT Or CCN_Melremex_CodeOf(iVal)
        iVal = If(inp(ActualPos).Connection_Side = 1, CCN_Melremex_idxRightSide, CCN_Melremex_idxLeftSide) : chk.SetItemCheckState(iVal, 1) : CKCOMBO_INPUT = CKCOMBO_INPUT Or CCN_Melremex_CodeOf(iVal)


    End Sub

    ''' <summary>
    ''' Inverse of Save_CRC_ESECUZ_MELREMEX. Esecuz 1, 2 and 3 select the bottom, front and uncased
    ''' items. Filter 2 and 3 select the standard and G3 filters, SpeedRange 0 and 1 select the
    ''' standard and special speeds, and Connection_Side 0 and 1 select the left and right sides.
    ''' The mask is rebuilt from 0 with each selected code.
    ''' </summary>
    Private Sub Set_CRC_MELREMEX_CheckState()
        Dim iVal As Integer

        CKCOMBO_INPUT = 0

        With CKCOMBO_LIST2
            Select Case inp(ActualPos).Esecuz
                Case 1
                    iVal = idx_CRC_MELREMEX_Return_Bottom
                Case 2
                    iVal = idx_CRC_MELREMEX_Return_Front
                Case 3
                    iVal = idx_CRC_MELREMEX_Uncased
            End Select
            .SetItemCheckState(iVal, 1) : CKCOMBO_INPUT = CKCOMBO_INPUT Or CRC_Melremex_CodeOf(iVal)

            ' For Filter 1 no filter item is chosen. iVal still holds the return-air index, so the
            ' following line re-checks that item and ORs in a bit that is already present, which
            ' changes nothing.
            Select Case inp(ActualPos).Filter
                Case 1
                    'Ok
                Case 2
                    iVal = idx_CRC_MELREMEX_Standard_filter
                Case 3
                    iVal = idx_CRC_MELREMEX_G3_filter
            End Select
            .SetItemCheckState(iVal, 1) : CKCOMBO_INPUT = CKCOMBO_INPUT Or CRC_Melremex_CodeOf(iVal)

            Select Case inp(ActualPos).SpeedRange
                Case 0
                    iVal = idx_CRC_MELREMEX_Standard_Speed
                Case 1
                    iVal = idx_CRC_MELREMEX_Special_Speed
            End Select
            .SetItemCheckState(iVal, 1) : CKCOMBO_INPUT = CKCOMBO_INPUT Or CRC_Melremex_CodeOf(iVal)

            Select Case inp(ActualPos).Connection_Side
                Case 0
                    iVal = idx_CRC_MELREMEX_LeftSide
                Case 1
                    iVal = idx_CRC_MELREMEX_RightSide
            End Select
            .SetItemCheckState(iVal, 1) : CKCOMBO_INPUT = CKCOMBO_INPUT Or CRC_Melremex_CodeOf(iVal)
        End With
    End Sub

    ''' <summary>
    ''' The CVP and CFF families keep the whole bitmask in Esecuz, with no per-field translation.
    ''' </summary>
    Private Sub Save_CVP_ESECUZ()
        inp(ActualPos).Esecuz = CKCOMBO_INPUT
    End Sub

    Private Sub Save_CFF_ESECUZ()
        inp(ActualPos).Esecuz = CKCOMBO_INPUT
    End Sub

    ''' <summary>
    ''' Loads the mask from Esecuz and checks each item whose bit is set. CVP_NumOf is included as
    ''' the last index. Items whose bit is clear are left as they are rather than unchecked.
    ''' </summary>
    Private Sub Set_CVP_CheckState()
        Dim i As Short

        CKCOMBO_INPUT = inp(ActualPos).Esecuz
        With CKCOMBO_LIST2
            For i = 0 To CVP_NumOf
                If ((CKCOMBO_INPUT And CVP_CodeOf(i)) <> 0) Then
                    .SetItemCheckState(i, CheckState.Checked)
                End If
            Next
        End With
    End Sub

    ''' <summary>
    ''' Same scheme as Set_CVP_CheckState, over items 0 to CFF_NumOf with CFF_CodeOf.
    ''' </summary>
    Private Sub Set_CFF_CheckState()
        Dim i As Short

        CKCOMBO_INPUT = inp(ActualPos).Esecuz
        With CKCOMBO_LIST2
            For i = 0 To CFF_NumOf
                If ((CKCOMBO_INPUT And CFF_CodeOf(i)) <> 0) Then
                    .SetItemCheckState(i, CheckState.Checked)
                End If
            Next
        End With
    End Sub

    ''' <summary>
    ''' ItemCheck fires before the state changes, so the clicked item's new state is read from
    ''' e.NewValue and the other items are read from the control. Setting e.NewValue vetoes or
    ''' alters the click. CLICKSTOP = -1 keeps the SetItemCheckState calls below from re-entering
    ''' this handler.
    ''' </summary>
    Private Sub CHK_COMBO_LIST2_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles CKCOMBO_LIST2.ItemCheck
        If CLICKSTOP <> 0 Then Exit Sub
        CLICKSTOP = -1


        With CKCOMBO_LIST2
            Dim iChecked As Integer
            Dim i As Integer
            Dim OriginalGroup As Integer
            Dim firstItemOfGroup As Integer
            Dim OriginalGroupCount As Integer

            Dim lastItemOfGroup As Integer
            Dim itemCheckState As Integer

            If (e.NewValue = CheckState.Checked) Then
                ' A click that would check a Disabled or Comment item is cancelled by restoring
                ' its current state. Checking an active item unchecks every other item with the
                ' same GROUP value.
                If (.Item(e.Index) = MyCheckedListBox.MyItemTypeEnum.Disabled Or .Item(e.Index) = MyCheckedListBox.MyItemTypeEnum.Comment) Then
                    e.NewValue = .GetItemCheckState(e.Index)
                    ' Each early exit must put CLICKSTOP back to 0, otherwise every later click
                    ' would be ignored.
                    CLICKSTOP = 0
                    Exit Sub
                Else
                    For i = 0 To .Items.Count - 1
                        If i <> e.Index Then
                            With CKCOMBO_LIST2
                                If Me.GROUP(i) = Me.GROUP(e.Index) Then
                                    If (.GetItemCheckState(i) = CheckState.Checked) Then
                                        .SetItemCheckState(i, CheckState.Unchecked)
                                    End If
                                End If
                            End With
                        End If
                    Next
                End If
            Else
                ' Comment items cannot be unchecked either, but Disabled items can.
                If (.Item(e.Index) = MyCheckedListBox.MyItemTypeEnum.Comment) Then
                    CLICKSTOP = 0
                    Exit Sub
                End If
            End If

            ' Counts the group's checked items after the click, using e.NewValue for the clicked
            ' item. It also records the first and last index that carry this group value.
            firstItemOfGroup = -1
            OriginalGroup = Me.GROUP(e.Index)
            OriginalGroupCount = 0

            For i = 0 To .Items.Count - 1

                If (Me.GROUP(i) = OriginalGroup) Then
                    If firstItemOfGroup < 0 Then firstItemOfGroup = i

                    lastItemOfGroup = i

                    If (i = e.Index) Then
                        iChecked = e.NewValue
                    Else
                        iChecked = .GetItemCheckState(i)
                    End If
                    If (iChecked = 1) Then OriginalGroupCount = OriginalGroupCount + 1
                End If
            Next

            ' A group numbered 100 or more may not become empty. Unchecking its last active item
            ' is refused by forcing e.NewValue back to Checked. If a Disabled item was unchecked,
            ' the first non-disabled item between the group's first and last index is checked
            ' instead. That range covers only this group when its items sit next to each other.
            If (OriginalGroup >= 100) Then
                If (OriginalGroupCount < 1) Then
                    If (.Item(e.Index) = MyCheckedListBox.MyItemTypeEnum.Disabled) Then
                        For itemCheckState = firstItemOfGroup To lastItemOfGroup
                            If .Item(itemCheckState) <> MyCheckedListBox.MyItemTypeEnum.Disabled Then
                                .SetItemCheckState(itemCheckState, CheckState.Checked)
                                Exit For
                            End If
                        Next
                    Else
                        e.NewValue = CheckState.Checked
                    End If
                End If
            End If

            ' The mask is rebuilt with the pending value of the clicked item, because the control
            ' does not show it yet. Disabled and Comment items are skipped, as in
            ' CKCOMBO_LIST2_Set_Esecuz_Code_From_State.
            CKCOMBO_INPUT = 0
            For i = 0 To .Items.Count - 1
                If i = e.Index Then
                    itemCheckState = e.NewValue
                Else
                    itemCheckState = .GetItemCheckState(i)
                End If
                If (.Item(i) <> MyCheckedListBox.MyItemTypeEnum.Disabled AndAlso .Item(i) <> MyCheckedListBox.MyItemTypeEnum.Comment AndAlso itemCheckState = 1) Then
                    CKCOMBO_INPUT = CKCOMBO_INPUT Or CODE(i)
                End If
            Next
        End With

        ' The mask is written to the record by unit family. CCN and CRC units are handled only for
        ' MELREMEX, CVP units for any user, and CFF units only in the ECM variant.
        If IsUser("MELREMEX") Then
            If IS_CCN() Or IS_CCN_ECM() Then
                Save_CCN_ESECUZ_MELREMEX()
            ElseIf IS_CRC() Or IS_CRC_ECM() Then
                Save_CRC_ESECUZ_MELREMEX()
            End If
        End If
        If IS_CVP() Or IS_CVP_ECM() Then Save_CVP_ESECUZ()
        If IS_CFF_ECM() Then Save_CFF_ESECUZ()

        SetResaMaxModel()
        SetModelsByCoil()
        CLICKSTOP = 0
    End Sub

    ''' <summary>
    ''' Items 0 (without filter) and 1 (F6 filter) are mutually exclusive, item 2 sets Plenum and
    ''' item 3 sets Connection_Side. Current states are read first and the clicked item's entry is
    ''' replaced by e.NewValue. Filter is then recomputed on every click, including plenum and
    ''' connection clicks.
    ''' </summary>
    Private Sub MTO_ACCESSORIES_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles MTO_ACCESSORIES.ItemCheck
        If CLICKSTOP <> 0 Then Exit Sub
        CLICKSTOP = -1
        Dim iVal As Integer

        With MTO_ACCESSORIES
            Dim IS_without_filter_CHECKED_old As CheckState
            Dim IS_F6FILTER_CHECKED_old As CheckState
            Dim IS_F6plenum_CHECKED As CheckState
            Dim IS_RIGHT_SIDE_CONNECTION_CHECKED As CheckState

            Dim idxItemDaDisab As Integer

            Const idx_without_filter As Integer = 0
            Const idx_F6FILTER As Integer = 1
            Const idx_F6plenum As Integer = 2
            Const idx_Right_Side_Connection As Integer = 3

            idxItemDaDisab = -1
            IS_without_filter_CHECKED_old = .GetItemCheckState(idx_without_filter)
            IS_F6FILTER_CHECKED_old = .GetItemCheckState(idx_F6FILTER)
            IS_F6plenum_CHECKED = .GetItemCheckState(idx_F6plenum)
            If IsUser("MELREMEX") Then
                IS_RIGHT_SIDE_CONNECTION_CHECKED = .GetItemCheckState(idx_Right_Side_Connection)
            End If


            ' Checking one filter item makes the other count as unchecked in the Filter
            ' calculation. idxItemDaDisab names the item that is unchecked on screen further down.
            If e.Index = idx_without_filter Then
                idxItemDaDisab = idx_F6FILTER
                IS_without_filter_CHECKED_old = e.NewValue
                If e.NewValue = CheckState.Checked Then
                    IS_F6FILTER_CHECKED_old = CheckState.Unchecked
                End If
            ElseIf e.Index = idx_F6FILTER Then
                idxItemDaDisab = idx_without_filter
                IS_F6FILTER_CHECKED_old = e.NewValue
                ' On MTL ECM units the F6 filter is refused with a message. On plain MTL units it
                ' needs a Yes to the confirmation, and No reverts the click. Both refusals reset
                ' CLICKSTOP before exiting.
                If IS_MTL_ECM() Then
                    If IS_F6FILTER_CHECKED_old = CheckState.Checked Then
                        MsgBox("F6 filter not available for this unit")
                        e.NewValue = CheckState.Unchecked
                        CLICKSTOP = 0
                        Exit Sub
                    End If
                Else
                    If IS_MTL() Then
                        If (IS_F6FILTER_CHECKED_old = CheckState.Checked) Then
                            If vbNo = MsgBox(s_2_4.FilterMesg1 & vbCr & s_2_4.FilterMesg2, _
                        MsgBoxStyle.Critical Or MsgBoxStyle.Question Or MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2) Then
                                e.NewValue = CheckState.Unchecked
                                CLICKSTOP = 0
                                Exit Sub
                            End If
                        End If
                    End If
                End If
                IS_F6FILTER_CHECKED_old = e.NewValue
                If e.NewValue = CheckState.Checked Then IS_without_filter_CHECKED_old = CheckState.Unchecked
            ElseIf e.Index = idx_Right_Side_Connection Then
                ' Checked means right side (1) and unchecked means left side (0), the same
                ' encoding Save_CRC_ESECUZ_MELREMEX uses.
                iVal = If(e.NewValue = CheckState.Checked, 1, 0) : inp(ActualPos).Connection_Side = CShort(iVal)
                SetResaMaxModel()
                SetModelsByCoil()
            Else
                iVal = If(e.NewValue = CheckState.Checked, 1, 0) : inp(ActualPos).Plenum = CShort(iVal)
            End If

            ' Unchecks the other filter item on screen. The ItemCheck event this raises is ignored
            ' because CLICKSTOP is -1.
            If idxItemDaDisab >= 0 Then
                If e.NewValue = CheckState.Checked AndAlso .GetItemCheckState(idxItemDaDisab) = CheckState.Checked Then
                    .SetItemCheckState(idxItemDaDisab, CheckState.Unchecked)
                End If
            End If
            With inp(ActualPos)

                ' Example: checking F6 while without-filter is checked first sets without-filter's
                ' state to Unchecked, so Filter becomes 2 and item 0 is cleared above.
                ' Set_MTO_ACCESSORIES_State reads back Filter 1/2/other with the same meaning.
                If IS_without_filter_CHECKED_old = CheckState.Checked Then
                    iVal = 1 : .Filter = CShort(iVal)
                ElseIf IS_F6FILTER_CHECKED_old = CheckState.Checked Then
                    iVal = 2 : .Filter = CShort(iVal)
                Else
                    iVal = 0 : .Filter = CShort(iVal)
                End If

            End With
        End With

        CLICKSTOP = 0
    End Sub

    ''' <summary>
    ''' Selection changes also re-apply the cross-disables and the caption text, just as after
    ''' CKCOMBO_LIST2_Set_State_From_Esecuz_Code.
    ''' </summary>
    Private Sub CHK_COMBO_LIST2_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CKCOMBO_LIST2.SelectedIndexChanged
        CHK_COMBO_LIST2_Cross_Disables()
        CHK_COMBO_LIST2_LBL_Text()
    End Sub

    Private Sub CHK_COMBO_BTN_DROPDOWN_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CHECKED_COMBO_BTN_DROPDOWN.Click, CHECKED_COMBO_LABEL.Click
        ' When CHECKED_COMBO_LISTLostFocus is true, the click takes the hide branch and clears the
        ' flag, so only the next click opens the list. Opening brings the list to the front,
        ' focuses it and resizes it.
        If CKCOMBO_LIST2.Visible Or CHECKED_COMBO_LISTLostFocus Then
            CKCOMBO_LIST2.Visible = False
            CHECKED_COMBO_LISTLostFocus = False
        Else
            CKCOMBO_LIST2.Visible = True
            CKCOMBO_LIST2.BringToFront()
            CKCOMBO_LIST2.Focus()
            CKCOMBO_LIST2_Height_Set()
        End If
    End Sub

End Class
