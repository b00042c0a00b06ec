' Drives the drop-down checklist that lets the user pick option bits for one product family (CFF,
' CVP, CCN or CRC) on this form. The Set_ChekList_Data_* methods fill each family's descriptions,
' group ids and bit codes. A CKCOMBO_LIST2_Fill_DescrOfVERSIONS_* method then points the shared
' CODE, GROUP, VERSIONS and DISABLE_Request_from* fields at that family's arrays and calls the
' common filler, which loads the list and syncs it with the code. CHK_COMBO_LIST2_Cross_Disables
' applies the exclusion rules held in the four DISABLE_Request_from arrays. The EsecuzName
' functions turn the CKCOMBO_INPUT bitmask back into joined descriptions, and CLICKSTOP is saved
' and restored around programmatic check changes.
Option Explicit On

Partial Class AskMobil
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Bitmask of selected options; CCN_MELREMEX_EsecuzName and CRC_MELREMEX_EsecuzName AND it with
    ''' each CodeOf entry to decide which descriptions to list.
    ''' </summary>
    Public Property CKCOMBO_INPUT() As Integer
        Get
            Return x_CHK_COMBO_INPUT
        End Get
        Set(ByVal value As Integer)
            x_CHK_COMBO_INPUT = value
        End Set
    End Property

#Region "DEF & DIM"

    ''' <summary>
    ''' Per-row group ids for the CRC checklist: -1 marks a heading row, which the filler shows as a
    ''' Comment item, and option rows under one heading share a positive id; filled by
    ''' Set_ChekList_Data_CRC.
    ''' </summary>
    Private GROUP_VERSION_CRC_Melremex(PUBLIC_DEFS.CRC_Melremex_NumOf) As Integer
    ''' <summary>
    ''' One bit per selectable CRC row, set in Set_ChekList_Data_CRC; an entry left at 0 can never
    ''' match CKCOMBO_INPUT, so that row is never named.
    ''' </summary>
    Private CRC_Melremex_CodeOf(PUBLIC_DEFS.CRC_Melremex_NumOf) As Short
    ''' <summary>
    ''' Exclusion rules: entry j holding i means that a checked row j disables row i. An entry of 0
    ''' never matches, because Cross_Disables starts i at 1.
    ''' </summary>
    Private CRC_Melremex_DISABLES(PUBLIC_DEFS.CRC_Melremex_NumOf) As Short
    Private CRC_Melremex_DISABLES2(PUBLIC_DEFS.CRC_Melremex_NumOf) As Short
    Private CRC_Melremex_DISABLES3(PUBLIC_DEFS.CRC_Melremex_NumOf) As Short
    Private CRC_Melremex_DISABLES4(PUBLIC_DEFS.CRC_Melremex_NumOf) As Short

    ''' <summary>
    ''' CVP rule arrays use indexes 0 to 4, the same range that the default branch of
    ''' Set_ChekList_Data_CVP writes.
    ''' </summary>
    Dim CVP_DISABLES(4) As Short
    Dim CVP_DISABLES2(4) As Short

    ''' <summary>
    ''' CFF is the only family whose variant hands over all four rule arrays; the others get
    ''' zero-filled arrays in slots 3 and 4.
    ''' </summary>
    Dim CFF_DISABLES(15) As Short
    Dim CFF_DISABLES2(15) As Short
    Dim CFF_DISABLES3(15) As Short
    Dim CFF_DISABLES4(15) As Short

    ''' <summary>
    ''' CCN arrays use indexes 0 to 11, the rows that Set_ChekList_Data_CCN assigns.
    ''' </summary>
    Dim GROUP_VERSION_CCN_Melremex(11) As Integer
    Dim CCN_Melremex_CodeOf(11) As Short
    Dim CCN_Melremex_DISABLES(11) As Short
    Dim CCN_Melremex_DISABLES2(11) As Short

    Dim combo_width As Short = 500
    Dim combo_width2 As Short = 250

    ''' <summary>
    ''' lst(idxEsecuz) is the plain list that the checklist can replace; several methods below
    ''' toggle its Visible flag.
    ''' </summary>
    Dim lst(22) As MyComboBox
    Dim lbl(22) As Label
    Dim Frame1(4) As GroupBox

    Dim tx1(3) As TextBox

    Dim QualifunNams(6) As String
    ''' <summary>
    ''' Starts at -1, the same value Cross_Disables sets while it works; that method sets it to 0
    ''' only around its own uncheck call.
    ''' </summary>
    Dim CLICKSTOP As Short = -1
    Dim toolTip As New ToolTip()

#End Region

    ''' <summary>
    ''' Wrapping New2 in SuspendLayout/ResumeLayout defers the layout changes it makes to a single
    ''' pass.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        Me.SuspendLayout()
        New2()
        Me.ResumeLayout()
    End Sub

#Region "CHK_COMBO_LIST2"

    ''' <summary>
    ''' Enables or disables checklist rows from the rules in DISABLE_Request_from*, reading VERSIONS
    ''' for the row text, so a Fill_DescrOfVERSIONS_* variant must have assigned these fields first.
    ''' Example: row 2 disables row 1 and row 3 disables row 2, with rows 2 and 3 checked. Pass one
    ''' disables row 1, then disables and unchecks row 2. Row 1 is now disabled with no checked
    ''' requester, and pass two reactivates it.
    ''' </summary>
    Private Sub CHK_COMBO_LIST2_Cross_Disables()
        Dim i As Integer
        Dim j As Integer
        Dim found As Boolean
        Dim Is_Disable_Requested As Boolean

        ' freeze event
        Dim backup_CLICKSTOP As Short = CLICKSTOP
        CLICKSTOP = -1

        With CKCOMBO_LIST2

            ' Abilita o Disabilita
            For i = 1 To .Items.Count - 1
                ' Row 0 is never a target, so rule arrays that are all zeros after a ReDim never
                ' disable anything.
                Is_Disable_Requested = False
                found = False
                For j = 1 To .Items.Count - 1
                    If i <> j Then

                        ' The four rule arrays are tested in turn; Exit For leaves only the j loop
                        ' at the first checked requester, with found already True.
                        If DISABLE_Request_from(j) = i Then
                            found = True
                            If .GetItemCheckState(j) = CheckState.Checked Then
                                Is_Disable_Requested = True
                                Exit For
                            End If
                        End If

                        If DISABLE_Request_from2(j) = i Then
                            found = True
                            If .GetItemCheckState(j) = CheckState.Checked Then
                                Is_Disable_Requested = True
                                Exit For
                            End If
                        End If

                        If DISABLE_Request_from3(j) = i Then
                            found = True
                            If .GetItemCheckState(j) = CheckState.Checked Then
                                Is_Disable_Requested = True
                                Exit For
                            End If
                        End If

                        If DISABLE_Request_from4(j) = i Then
                            found = True
                            If .GetItemCheckState(j) = CheckState.Checked Then
                                Is_Disable_Requested = True
                                Exit For
                            End If
                        End If

                    End If
                Next

                If Is_Disable_Requested Then
                    ' Unchecking a row disabled here can release rows it was disabling; rows
                    ' before i have already been visited, which is why the second pass follows.
                    If .Item(i) <> MyCheckedListBox.MyItemTypeEnum.Disabled Then
                        .Item(i) = MyCheckedListBox.MyItemTypeEnum.Disabled
                        If .GetItemCheckState(i) = CheckState.Checked Then
                            ' CLICKSTOP is 0 only for this programmatic uncheck and goes back to
                            ' the saved value right after.
                            CLICKSTOP = 0
                            .SetItemCheckState(i, CheckState.Unchecked)
                            CLICKSTOP = backup_CLICKSTOP
                        End If
                    End If
                Else
                    ' found guards reactivation, so a Disabled row that no rule targets keeps its
                    ' Disabled state.
                    If found AndAlso .Item(i) = MyCheckedListBox.MyItemTypeEnum.Disabled Then
                        .Item(i) = MyCheckedListBox.MyItemTypeEnum.Active
                    End If
                End If

            Next

            ' Re ABTILITA
            For i = 1 To .Items.Count - 1
                ' Re-evaluates only rows still Disabled, now against check states that pass one
                ' may have cleared.
                If .Item(i) = MyCheckedListBox.MyItemTypeEnum.Disabled Then
                    Is_Disable_Requested = False
                    found = False
                    For j = 1 To .Items.Count - 1
                        If i <> j Then

                            If DISABLE_Request_from(j) = i Then
                                found = True
                                If .GetItemCheckState(j) = CheckState.Checked Then
                                    Is_Disable_Requested = True
                                    Exit For
                                End If
                            End If

                            If DISABLE_Request_from2(j) = i Then
                                found = True
                                If .GetItemCheckState(j) = CheckState.Checked Then
                                    Is_Disable_Requested = True
                                    Exit For
                                End If
                            End If

                            If DISABLE_Request_from3(j) = i Then
                                found = True
                                If .GetItemCheckState(j) = CheckState.Checked Then
                                    Is_Disable_Requested = True
                                    Exit For
                                End If
                            End If

                            If DISABLE_Request_from4(j) = i Then
                                found = True
                                If .GetItemCheckState(j) = CheckState.Checked Then
                                    Is_Disable_Requested = True
                                    Exit For
                                End If
                            End If

                        End If
                    Next

                    If found AndAlso Not Is_Disable_Requested Then
                        .Item(i) = MyCheckedListBox.MyItemTypeEnum.Active
                        ' Also resets the row text from VERSIONS; pass one reactivates rows
                        ' without touching the text.
                        .Items(i) = VERSIONS(i)
                    End If

                End If
            Next

        End With

        ' Restores the caller's CLICKSTOP whatever it was on entry.
        CLICKSTOP = backup_CLICKSTOP

    End Sub

    ''' <summary>
    ''' Builds the summary label from checked rows that are neither Disabled nor Comment, joined by
    ''' "; ". For example, checked rows "A" and "B" give "A; B".
    ''' </summary>
    Private Sub CHK_COMBO_LIST2_LBL_Text()


        Dim DescrOfACCESSORIES As String = ""
        Dim i As Integer

        With CKCOMBO_LIST2
            For i = 0 To .Items.Count - 1
                If .Item(i) <> MyCheckedListBox.MyItemTypeEnum.Disabled AndAlso .Item(i) <> MyCheckedListBox.MyItemTypeEnum.Comment AndAlso .GetItemChecked(i) Then
                    If DescrOfACCESSORIES <> "" Then DescrOfACCESSORIES = DescrOfACCESSORIES & "; "
                    DescrOfACCESSORIES = DescrOfACCESSORIES & CKCOMBO_LIST2.Items(i)
                End If
            Next
        End With
        ' With no qualifying checked row, the label reads "Standard".
        If DescrOfACCESSORIES = "" Then DescrOfACCESSORIES = "Standard"
        CHECKED_COMBO_LABEL.Text = DescrOfACCESSORIES
        ' The plain list is hidden here only when idxEsecuz is above 0, unlike the filler, which
        ' hides it whenever it runs.
        If idxEsecuz > 0 Then lst(idxEsecuz).Visible = False

    End Sub

    ''' <summary>
    ''' Joins with " + " the CCN description of every bit set in CKCOMBO_INPUT. With codes 2^0 for
    ''' Filter_1 and 2^7 for LeftSide, an input of 129 gives those two descriptions, in index order.
    ''' </summary>
    Private Function CCN_MELREMEX_EsecuzName() As String
        Dim i As Integer, code_pars As String = ""

        For i = 0 To PUBLIC_DEFS.CCN_Melremex_NumOf
            If (CKCOMBO_INPUT And CCN_Melremex_CodeOf(i)) <> 0 Then
                If code_pars <> "" Then code_pars = code_pars & " + "
                code_pars = code_pars & PUBLIC_DEFS.DescrOfVERSIONS_CCN_Melremex(i)
            End If
        Next
        CCN_MELREMEX_EsecuzName = code_pars

    End Function

    ''' <summary>
    ''' Same join for CRC. An input of 10 (2^1 + 2^3) yields the Return_Bottom and Standard_Speed
    ''' descriptions; bit 2^5 is not assigned to any row in Set_ChekList_Data_CRC.
    ''' </summary>
    Private Function CRC_MELREMEX_EsecuzName() As String
        Dim i As Integer, code_pars As String = ""

        For i = 0 To PUBLIC_DEFS.CRC_Melremex_NumOf
            If (CKCOMBO_INPUT And CRC_Melremex_CodeOf(i)) <> 0 Then
                If code_pars <> "" Then code_pars = code_pars & " + "
                code_pars = code_pars & PUBLIC_DEFS.DescrOfVERSIONS_CRC_Melremex(i)
            End If
        Next
        CRC_MELREMEX_EsecuzName = code_pars

    End Function

    ''' <summary>
    ''' Common filler. It shows the checklist controls, loads the VERSIONS text, marks GROUP -1 rows
    ''' as Comment and the others as Active, then runs the family-specific check-state setters.
    ''' </summary>
    Private Sub CHK_COMBO_LIST2_Fill_DescrOfVERSIONS()

        Dim i As Integer

        CHECKED_COMBO_BTN_DROPDOWN.Visible = True
        CHECKED_COMBO_LABEL.Visible = True
        CHECKED_COMBO_PICT.Visible = True

        MTO_ACCESSORIES.Visible = False

        lst(idxEsecuz).Visible = False

        ' riempe lista
        With CKCOMBO_LIST2
            .Items.Clear()
            .Items.AddRange(VERSIONS)

            ' GROUP must be indexed in step with VERSIONS, since the loop runs to UBound(VERSIONS)
            ' and reads GROUP(i) for each row.
            For i = 0 To UBound(VERSIONS)
                If GROUP(i) = -1 Then
                    .Item(i) = MyCheckedListBox.MyItemTypeEnum.Comment 'OFF
                Else
                    .Item(i) = MyCheckedListBox.MyItemTypeEnum.Active  ' ON
                End If
            Next

        End With

        '   crc_melremex 
        If (IS_CRC() Or IS_CRC_ECM()) Then
            Set_CRC_MELREMEX_CheckState()
        End If

        If (IS_CVP() Or IS_CVP_ECM()) Then
            Set_CVP_CheckState()
        End If

        If IS_CFF_ECM() Then
            Set_CFF_CheckState()
        End If

        '   ccn tarne 
        If (IS_CCN() Or IS_CCN_ECM()) Then
            Set_CCN_MELREMEX_CheckState()
        End If

        ' Runs after the family setters, and is followed by
        ' CKCOMBO_LIST2_Set_Esecuz_Code_From_State, so the two calls go state-from-code first and
        ' then code-from-state.
        CKCOMBO_LIST2_Set_State_From_Esecuz_Code()

        ' set esecuz_code from State of the check boxes
        CKCOMBO_LIST2_Set_Esecuz_Code_From_State()

    End Sub

    ''' <summary>
    ''' Array assignment copies references, so DISABLE_Request_from* become aliases of the CFF
    ''' arrays, and later edits to either are seen by Cross_Disables.
    ''' </summary>
    Private Sub CKCOMBO_LIST2_Fill_DescrOfVERSIONS_CFF()
        CODE = PUBLIC_DEFS.CFF_CodeOf
        GROUP = PUBLIC_DEFS.GROUP_VERSION_CFF
        VERSIONS = PUBLIC_DEFS.DescrOfVERSIONS_CFF
        DISABLE_Request_from = CFF_DISABLES
        DISABLE_Request_from2 = CFF_DISABLES2
        DISABLE_Request_from3 = CFF_DISABLES3
        DISABLE_Request_from4 = CFF_DISABLES4

        CHK_COMBO_LIST2_Fill_DescrOfVERSIONS()
    End Sub

    Private Sub CKCOMBO_LIST2_Fill_DescrOfVERSIONS_CVP()
        CODE = PUBLIC_DEFS.CVP_CodeOf
        GROUP = PUBLIC_DEFS.GROUP_VERSION_CVP
        VERSIONS = PUBLIC_DEFS.DescrOfVERSIONS_CVP
        DISABLE_Request_from = CVP_DISABLES
        DISABLE_Request_from2 = CVP_DISABLES2
        ' ReDim gives new zero-filled arrays (indexes 0 to 12), so slots 3 and 4 add no rules for
        ' CVP.
        ReDim DISABLE_Request_from3(12)
        ReDim DISABLE_Request_from4(12)

        CHK_COMBO_LIST2_Fill_DescrOfVERSIONS()
    End Sub

    Private Sub CKCOMBO_LIST2_Fill_DescrOfVERSIONS_CCN_Melremex()
        CODE = CCN_Melremex_CodeOf
        GROUP = GROUP_VERSION_CCN_Melremex
        VERSIONS = PUBLIC_DEFS.DescrOfVERSIONS_CCN_Melremex
        DISABLE_Request_from = CCN_Melremex_DISABLES
        DISABLE_Request_from2 = CCN_Melremex_DISABLES2
        ' As for CVP, slots 3 and 4 are zero-filled and add no CCN rules.
        ReDim DISABLE_Request_from3(12)
        ReDim DISABLE_Request_from4(12)

        CHK_COMBO_LIST2_Fill_DescrOfVERSIONS()
    End Sub

    Private Sub CKCOMBO_LIST2_Fill_DescrOfVERSIONS_CRC_Melremex()
        CODE = CRC_Melremex_CodeOf
        GROUP = GROUP_VERSION_CRC_Melremex
        VERSIONS = PUBLIC_DEFS.DescrOfVERSIONS_CRC_Melremex
        DISABLE_Request_from = CRC_Melremex_DISABLES
        DISABLE_Request_from2 = CRC_Melremex_DISABLES2
        ReDim DISABLE_Request_from3(12)
        ' Slot 4 gets 14 elements and slot 3 gets 13; both are all zeros, so only their sizes
        ' differ.
        ReDim DISABLE_Request_from4(13)

        CHK_COMBO_LIST2_Fill_DescrOfVERSIONS()
    End Sub


#End Region

#Region "Set"

    ''' <summary>
    ''' Picks which selector is shown for the current product once data is loaded. The checklist
    ''' trio is shown for CVP, CFF_ECM and MELREMEX with CCN or CRC, and the plain list otherwise;
    ''' MTO_ACCESSORIES is then set up. With idxEsecuz below 0, every one of these controls is
    ''' hidden.
    ''' </summary>
    Private Sub PreSet_ChekList_Data_at_Load()
        If idxEsecuz >= 0 Then

            ' The drop-down checklist replaces the plain list for CVP and CFF_ECM, and for the
            ' MELREMEX user with CCN or CRC.
            If ((IS_CVP() Or IS_CVP_ECM() Or
                IS_CFF_ECM() Or
                (IsUser("MELREMEX") And (IS_CCN() Or IS_CRC() Or IS_CCN_ECM() Or IS_CRC_ECM())))) Then
                lst(idxEsecuz).Visible = False
                CHECKED_COMBO_BTN_DROPDOWN.Visible = True
                CHECKED_COMBO_LABEL.Visible = True
                CHECKED_COMBO_PICT.Visible = True
            Else
                CHECKED_COMBO_BTN_DROPDOWN.Visible = False
                CHECKED_COMBO_LABEL.Visible = False
                CHECKED_COMBO_PICT.Visible = False
                CKCOMBO_LIST2.Visible = False
                CKCOMBO_LIST2.BringToFront()
                lst(idxEsecuz).Visible = True
            End If

            ' prepare dropdown with no hscroll-bar
            CKCOMBO_LIST2.HorizontalScrollbar = False
            ' CheckOnClick toggles a row's check with one click instead of first selecting it.
            CKCOMBO_LIST2.CheckOnClick = True

            With MTO_ACCESSORIES
                If IS_MTL() Or IS_MTL_ECM() Then
                    .Visible = True
                    lst(idxEsecuz).Visible = False
                Else
                    .Visible = False
                    ' Outside MTL, the plain list is shown again unless the product is CVP,
                    ' CVP_ECM or CFF_ECM.
                    If Not (IS_CVP() Or IS_CVP_ECM() Or
                            IS_CFF_ECM()) Then lst(idxEsecuz).Visible = True
                End If
                ' Items(0) to Items(2) are overwritten in place, so the list must already hold at
                ' least three items; each text is copied one slot higher in DescrOfVERSION_MT.
                .Items(0) = s_2_4.FiltroG3
                .Items(1) = s_2_4.FiltroF6
                .Items(2) = s_2_4.Plenum
                DescrOfVERSION_MT(1) = CStr(.Items(0))
                DescrOfVERSION_MT(2) = CStr(.Items(1))
                DescrOfVERSION_MT(3) = CStr(.Items(2))

                If IsUser("MELREMEX") Then
                    ' MELREMEX gets a fourth item. Its description goes into slot 4, keeping the
                    ' same offset of one.
                    MTO_ACCESSORIES.Items.Add("RC")
                    MTO_ACCESSORIES.HorizontalScrollbar = False
                    MTO_ACCESSORIES.ColumnWidth = 124
                    DescrOfVERSION_MT(4) = "Right connection"
                End If
            End With


        Else
            ' With no valid idxEsecuz, every selector control handled here is hidden.
            CHECKED_COMBO_BTN_DROPDOWN.Visible = False
            CHECKED_COMBO_LABEL.Visible = False
            CHECKED_COMBO_PICT.Visible = False
            CKCOMBO_LIST2.Visible = False
            MTO_ACCESSORIES.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Fills the CCN group ids, bit codes and descriptions, then trims every description; ReDim
    ''' first replaces DescrOfVERSIONS_CCN_Melremex with a new array of CCN_Melremex_NumOf + 1
    ''' entries.
    ''' </summary>
    Private Sub Set_ChekList_Data_CCN()
        Dim i As Integer

        ReDim DescrOfVERSIONS_CCN_Melremex(CCN_Melremex_NumOf)

        ' Modificato per metterlo compatibile con il file mpfv
        '******************************************************************************************
        ' Set Code of and Descr of
        GROUP_VERSION_CCN_Melremex(CCN_Melremex_idxFilter) = -1 ' LBL
        ' Option rows share one id per heading: 100 filter, 101 height, 102 speed range, 103
        ' connection side.
        GROUP_VERSION_CCN_Melremex(CCN_Melremex_idxFilter_1) = 100 ' OPT
        GROUP_VERSION_CCN_Melremex(CCN_Melremex_idxFilter_2) = 100 ' OPT
        GROUP_VERSION_CCN_Melremex(CCN_Melremex_idxHeight) = -1
        GROUP_VERSION_CCN_Melremex(CCN_Melremex_idxHeight_1) = 101
        GROUP_VERSION_CCN_Melremex(CCN_Melremex_idxHeight_2) = 101
        GROUP_VERSION_CCN_Melremex(CCN_Melremex_idxSpeedRange) = -1
        GROUP_VERSION_CCN_Melremex(CCN_Melremex_idxSpeedRange_1) = 102
        GROUP_VERSION_CCN_Melremex(CCN_Melremex_idxSpeedRange_2) = 102
        GROUP_VERSION_CCN_Melremex(CCN_Melremex_idxCONNECTION) = -1
        GROUP_VERSION_CCN_Melremex(CCN_Melremex_idxLeftSide) = 103
        GROUP_VERSION_CCN_Melremex(CCN_Melremex_idxRightSide) = 103

        ' code
        CCN_Melremex_CodeOf(CCN_Melremex_idxFilter_1) = (2 ^ 0)
        ' Each option gets its own bit. 2 ^ n is a Double converted to Short, and the largest
        ' value, 2 ^ 8 = 256, fits.
        CCN_Melremex_CodeOf(CCN_Melremex_idxFilter_2) = (2 ^ 1)
        CCN_Melremex_CodeOf(CCN_Melremex_idxHeight_1) = (2 ^ 2)
        CCN_Melremex_CodeOf(CCN_Melremex_idxHeight_2) = (2 ^ 3)
        CCN_Melremex_CodeOf(CCN_Melremex_idxSpeedRange_1) = (2 ^ 4)
        CCN_Melremex_CodeOf(CCN_Melremex_idxSpeedRange_2) = (2 ^ 5)
        CCN_Melremex_CodeOf(CCN_Melremex_idxCONNECTION) = (2 ^ 6)
        CCN_Melremex_CodeOf(CCN_Melremex_idxLeftSide) = (2 ^ 7)
        CCN_Melremex_CodeOf(CCN_Melremex_idxRightSide) = (2 ^ 8)

        'descriptions
        DescrOfVERSIONS_CCN_Melremex(CCN_Melremex_idxFilter) = s_2_4.lbl_idxFilter
        DescrOfVERSIONS_CCN_Melremex(CCN_Melremex_idxFilter_1) = s_2_4.lst_idxFilter_1
        DescrOfVERSIONS_CCN_Melremex(CCN_Melremex_idxFilter_2) = s_2_4.lst_idxFilter_2
        DescrOfVERSIONS_CCN_Melremex(CCN_Melremex_idxHeight) = s_2_4.lbl_idxHeight
        DescrOfVERSIONS_CCN_Melremex(CCN_Melremex_idxHeight_1) = s_2_4.lst_idxHeight_1
        DescrOfVERSIONS_CCN_Melremex(CCN_Melremex_idxHeight_2) = s_2_4.lst_idxHeight_2
        DescrOfVERSIONS_CCN_Melremex(CCN_Melremex_idxSpeedRange) = s_2_4.lbl_idxSpeedRange
        DescrOfVERSIONS_CCN_Melremex(CCN_Melremex_idxSpeedRange_1) = s_2_4.lst_idxSpeedRange_1
        DescrOfVERSIONS_CCN_Melremex(CCN_Melremex_idxSpeedRange_2) = s_2_4.lst_idxSpeedRange_2
        DescrOfVERSIONS_CCN_Melremex(CCN_Melremex_idxCONNECTION) = s_2_4.lst_CONNECTION
        DescrOfVERSIONS_CCN_Melremex(CCN_Melremex_idxLeftSide) = s_2_4.lst_CONNECTION_1
        DescrOfVERSIONS_CCN_Melremex(CCN_Melremex_idxRightSide) = s_2_4.lst_CONNECTION_2

        ' Trims every entry from 0 to CCN_Melremex_NumOf, including any index not assigned above.
        For i = 0 To CCN_Melremex_NumOf
            DescrOfVERSIONS_CCN_Melremex(i) = Trim(DescrOfVERSIONS_CCN_Melremex(i))
        Next
    End Sub

    ''' <summary>
    ''' Same layout as the CCN setter for the CRC rows: heading rows get -1 and option groups get
    ''' 100 to 103. Bits 2^0 to 2^4 and 2^6 to 2^9 go to the nine option rows.
    ''' </summary>
    Private Sub Set_ChekList_Data_CRC()
        Dim i As Integer
        ' CRC_Melremex
        ' Modificato per metterlo compatibile con il file mpfv

        ' CRC melremex  
        '******************************************************************************************
        ' Set Code of and Descr of
        GROUP_VERSION_CRC_Melremex(idx_CRC_MELREMEX_RETURN_AIR_SIDE) = -1 ' LBL
        GROUP_VERSION_CRC_Melremex(idx_CRC_MELREMEX_Return_Front) = 100 ' OPT
        GROUP_VERSION_CRC_Melremex(idx_CRC_MELREMEX_Return_Bottom) = 100 ' OPT
        GROUP_VERSION_CRC_Melremex(idx_CRC_MELREMEX_Uncased) = 100 ' OPT
        GROUP_VERSION_CRC_Melremex(idx_CRC_MELREMEX_SPEED) = -1
        GROUP_VERSION_CRC_Melremex(idx_CRC_MELREMEX_Standard_Speed) = 101
        GROUP_VERSION_CRC_Melremex(idx_CRC_MELREMEX_Special_Speed) = 101
        GROUP_VERSION_CRC_Melremex(idx_CRC_MELREMEX_FILTER) = -1
        GROUP_VERSION_CRC_Melremex(idx_CRC_MELREMEX_Standard_filter) = 102
        GROUP_VERSION_CRC_Melremex(idx_CRC_MELREMEX_G3_filter) = 102
        GROUP_VERSION_CRC_Melremex(idx_CRC_MELREMEX_CONNECTION) = -1
        GROUP_VERSION_CRC_Melremex(idx_CRC_MELREMEX_LeftSide) = 103
        GROUP_VERSION_CRC_Melremex(idx_CRC_MELREMEX_RightSide) = 103

        ' code
        CRC_Melremex_CodeOf(idx_CRC_MELREMEX_Return_Front) = (2 ^ 0)
        ' The filter options start at 2^6, so CRC codes skip 2^5.
        CRC_Melremex_CodeOf(idx_CRC_MELREMEX_Return_Bottom) = (2 ^ 1)
        CRC_Melremex_CodeOf(idx_CRC_MELREMEX_Uncased) = (2 ^ 2)
        CRC_Melremex_CodeOf(idx_CRC_MELREMEX_Standard_Speed) = (2 ^ 3)
        CRC_Melremex_CodeOf(idx_CRC_MELREMEX_Special_Speed) = (2 ^ 4)
        CRC_Melremex_CodeOf(idx_CRC_MELREMEX_Standard_filter) = (2 ^ 6)
        CRC_Melremex_CodeOf(idx_CRC_MELREMEX_G3_filter) = (2 ^ 7)
        CRC_Melremex_CodeOf(idx_CRC_MELREMEX_LeftSide) = (2 ^ 8)
        CRC_Melremex_CodeOf(idx_CRC_MELREMEX_RightSide) = (2 ^ 9)

        ' CRC melremex description 
        DescrOfVERSIONS_CRC_Melremex(idx_CRC_MELREMEX_RETURN_AIR_SIDE) = s_2_4.lbl_CRC_MELREMEX_RETURN_AIR_SIDE
        DescrOfVERSIONS_CRC_Melremex(idx_CRC_MELREMEX_Return_Front) = s_2_4.lst_CRC_MELREMEX_Return_Front
        DescrOfVERSIONS_CRC_Melremex(idx_CRC_MELREMEX_Return_Bottom) = s_2_4.lst_CRC_MELREMEX_Return_Bottom
        DescrOfVERSIONS_CRC_Melremex(idx_CRC_MELREMEX_Uncased) = s_2_4.lst_CRC_MELREMEX_Uncased
        DescrOfVERSIONS_CRC_Melremex(idx_CRC_MELREMEX_SPEED) = s_2_4.lbl_CRC_MELREMEX_SPEED
        DescrOfVERSIONS_CRC_Melremex(idx_CRC_MELREMEX_Standard_Speed) = s_2_4.lst_CRC_MELREMEX_Standard_Speed
        DescrOfVERSIONS_CRC_Melremex(idx_CRC_MELREMEX_Special_Speed) = s_2_4.lst_CRC_MELREMEX_Special_Speed
        DescrOfVERSIONS_CRC_Melremex(idx_CRC_MELREMEX_FILTER) = s_2_4.lbl_CRC_MELREMEX_FILTER
        DescrOfVERSIONS_CRC_Melremex(idx_CRC_MELREMEX_Standard_filter) = s_2_4.lst_CRC_MELREMEX_Standard_filter
        DescrOfVERSIONS_CRC_Melremex(idx_CRC_MELREMEX_G3_filter) = s_2_4.lst_CRC_MELREMEX_G3_filter
        DescrOfVERSIONS_CRC_Melremex(idx_CRC_MELREMEX_CONNECTION) = s_2_4.lbl_CRC_MELREMEX_CONNECTIONS
        DescrOfVERSIONS_CRC_Melremex(idx_CRC_MELREMEX_LeftSide) = s_2_4.lst_CRC_MELREMEX_LeftSide
        DescrOfVERSIONS_CRC_Melremex(idx_CRC_MELREMEX_RightSide) = s_2_4.lst_CRC_MELREMEX_RightSide

        ' Trims every CRC description from 0 to CRC_Melremex_NumOf.
        For i = 0 To CRC_Melremex_NumOf
            DescrOfVERSIONS_CRC_Melremex(i) = Trim(DescrOfVERSIONS_CRC_Melremex(i))
        Next
    End Sub

    ''' <summary>
    ''' Fills the CVP descriptions with one of three layouts chosen by IsUser. The default branch
    ''' writes all five slots in a fixed order.
    ''' </summary>
    Private Sub Set_ChekList_Data_CVP()
        ' The DRAVIRIA branch writes only entries 0 to 3, so entry 4 keeps whatever it held
        ' before.
        If IsUser("DRAVIRIA") Then
            DescrOfVERSIONS_CVP(0) = s_2_4.remoteControl
            DescrOfVERSIONS_CVP(1) = s_2_4.MBelectronicBoard
            DescrOfVERSIONS_CVP(2) = s_2_4.TwoWayValve
            DescrOfVERSIONS_CVP(3) = s_2_4.ThreeWayValve
        ElseIf IsUser("CARRIER") Then
            ' The CARRIER branch places its four entries at the slots given by the CVP_indexof_*
            ' constants, not at fixed positions.
            DescrOfVERSIONS_CVP(CVP_indexof_ElectricHeater) = s_2_4.ElectricHeater
            DescrOfVERSIONS_CVP(CVP_indexof_RemoteControl) = s_2_4.remoteControl
            DescrOfVERSIONS_CVP(CVP_indexof_TwoWayValve) = s_2_4.TwoWayValve
            DescrOfVERSIONS_CVP(CVP_indexof_ThreeWayValve) = s_2_4.ThreeWayValve
        Else
            DescrOfVERSIONS_CVP(0) = s_2_4.ElectricHeater
            DescrOfVERSIONS_CVP(1) = s_2_4.remoteControl
            DescrOfVERSIONS_CVP(2) = s_2_4.MBelectronicBoard
            DescrOfVERSIONS_CVP(3) = s_2_4.TwoWayValve
            DescrOfVERSIONS_CVP(4) = s_2_4.ThreeWayValve
        End If
    End Sub

    ''' <summary>
    ''' CFF takes its whole description list from s_2_4 in one assignment rather than entry by
    ''' entry.
    ''' </summary>
    Private Sub Set_ChekList_Data_CFF()
        DescrOfVERSIONS_CFF = s_2_4.DescrOfVERSIONS_CFF
    End Sub
#End Region

End Class
