' Fills and keeps in step the option lists of the AskMobil form for the current input record
' inp(ActualPos). These lists cover execution version, quality function, external pressure, coil
' option and models by coil, and each one is chosen from the product-family tests and IsUser
' checks. Each routine loads the items, clamps the record's stored 1-based index into the list's
' range, and writes the result back, so the list and the record agree. SetEsecuz decides whether
' FillEsecuz must rebuild the execution list, and the Give_* routines later turn the current
' selections into shared name strings. The buttons pass navigation to SetReqNextStep, and Exit
' sets PressedKey so that closing the form ends the program.
Imports SLDocument = SpreadsheetLight.SLDocument
Imports VB = Microsoft.VisualBasic
Partial Friend Class AskMobil
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' For users other than MELREMEX, fixes the execution choice on the fourth list entry and
	''' stores it in the current record; MELREMEX users keep the existing selection.
	''' </summary>
	Private Sub Set_CRS_Parms()
		Dim CrsB As Boolean
		Dim CrsEsecuz As Short
		Dim CrsCoilsNum As Short
		Dim CrsMotorType As Short
		Dim CrsAirDat As Short
		Dim CrsExtPr As Short
		Dim CrsPowrDat As Short
		Dim CrsAirflow As Single
		Dim CrsMaxResa As Single
		If Not IsUser("MELREMEX")
			lst(idxEsecuz).Enabled = True
			' Index 3 needs at least four items. FillEsecuz adds exactly four for CRS lines when
			' the user is not MELREMEX. The list ends disabled, so the user cannot change this
			' choice.
			lst(idxEsecuz).SelectedIndex = 3
			' Esecuz is 1-based while SelectedIndex is 0-based, so index 3 stores Esecuz 4.
			inp(ActualPos).Esecuz = lst(idxEsecuz).SelectedIndex + 1
			lst(idxEsecuz).Enabled = False
		End If
	End Sub
	
	''' <summary>
	''' Brings the record's 1-based QualiFun into a range the list can show, mirrors it into the
	''' list and the RaffText caption, and sets IsAirRh/IsAirTh from the air-data choice.
	''' </summary>
	Private Sub ChkQualiFun()
		Dim w As Short
		
		' Runs before the index is set below, so that index applies to the items Fill_QualiFun
		' leaves in the list.
		Fill_QualiFun()
		
		' The valid range is 1..6, and any other value, including 0 on a new record, becomes 3.
		If inp(ActualPos).QualiFun < 1 Or inp(ActualPos).QualiFun > 6 Then inp(ActualPos).QualiFun = 3 'relative humidity qualifun
		' With two coils only 3 and 4 are kept: 1 or 2 becomes 3, and 5 or 6 also becomes 3, so
		' for example QualiFun 6 turns into 3.
		If inp(ActualPos).NumOfCoils = 2 Then
			If inp(ActualPos).QualiFun <= 2 Then inp(ActualPos).QualiFun = 3 'relative humidity qualifun
			If inp(ActualPos).QualiFun >= 5 Then inp(ActualPos).QualiFun = 3
		End If
		If idxQualiFun >= 0 Then
			If lst(idxQualiFun).Enabled Then
				lst(idxQualiFun).SelectedIndex = inp(ActualPos).QualiFun - 1
			Else
				' A disabled list is briefly enabled so that SelectedIndex can be set, then
				' disabled again; the same pattern appears in the other routines.
				lst(idxQualiFun).Enabled = True
				lst(idxQualiFun).SelectedIndex = inp(ActualPos).QualiFun - 1
				lst(idxQualiFun).Enabled = False
			End If
		End If
		' QualifunNams is indexed by the 1-based QualiFun, so value 3 reads entry 3.
		RaffText = QualifunNams(inp(ActualPos).QualiFun)
		' QualiFun 1 clears both air flags and locks the air-data and power lists.
		If inp(ActualPos).QualiFun = 1 Then
			IsAirRh = 0
			IsAirTh = 0
			If idxAirDat > 0 Then lst(idxAirDat).Enabled = False
			If idxPowerDat > 0 Then lst(idxPowerDat).Enabled = False 'don't show power and dens windows because the dens and power are MTL fix and no ask is necessary
		Else
			If idxAirDat > 0 Then lst(idxAirDat).Enabled = True
			If idxPowerDat > 0 Then lst(idxPowerDat).Enabled = True
			' AirDat only takes 1 or 2; anything else falls back to 1.
			If inp(ActualPos).AirDat < 1 Or inp(ActualPos).AirDat > 2 Then inp(ActualPos).AirDat = 1
			' The stored AirDat only seeds a list that has no selection; otherwise the list's
			' choice wins and the next line copies it back into the record.
			If lst(idxAirDat).SelectedIndex < 0 Then lst(idxAirDat).SelectedIndex = inp(ActualPos).AirDat - 1
			inp(ActualPos).AirDat = lst(idxAirDat).SelectedIndex + 1
			' AirDat 1 sets IsAirRh and AirDat 2 sets IsAirTh, so exactly one flag is true in this
			' branch.
			IsAirRh = (inp(ActualPos).AirDat = 1)
			IsAirTh = (inp(ActualPos).AirDat = 2)
		End If
		
	End Sub
	
	''' <summary>
	''' Rebuilds the execution list from the description table that matches the product family and
	''' user, then clamps the record's Esecuz to the new item count and selects it.
	''' </summary>
	Private Sub FillEsecuz()
		Dim i As Short
        Dim s As String
        Dim idxOfFirstEnabled, idxOfLastEnabled As Integer
		
		
		If idxEsecuz < 0 Then Exit Sub
		With inp(ActualPos)
            ' Clear runs before every branch, so the empty ATLAS_PROGRAM_VERSION branch leaves no
            ' items and the clamp below selects nothing.
            lst(idxEsecuz).Items.Clear()
            If IS_SK() Then
                For i = 1 To NumOfMobilInputSK
                    lst(idxEsecuz).Items.Add(SkDescrOfVERSIONS(i))
                Next i
            ElseIf IS_SKECM() Then
                lst(idxEsecuz).Enabled = True
                For i = 1 To NumOfMobilInputSK_ECM
                    lst(idxEsecuz).Items.Add(Sk_ECM_DescrOfVERSIONS(i))
                Next i
            ElseIf IS_SKJECM() Then
                GiveDescrOfVersions()
                lst(idxEsecuz).Enabled = True
                For i = 1 To NumOfMobilInputSKJ_ECM
                    lst(idxEsecuz).Items.Add(SKJ_ECM_DescrOfVERSIONS(i))
                Next
            ElseIf IS_CRSO() Or IS_CRS_ECM() Or IS_CRSL() Or IS_CRSL_ECM() Then
                If IsUser("MELREMEX") Then
                    lst(idxEsecuz).Items.AddRange(DescrOfVERSIONS_CRS_MELREMEX)
                Else
                    ' The same CRS description is added four times, which gives Set_CRS_Parms an
                    ' index 3 to select.
                    For i = 1 To 4
                        lst(idxEsecuz).Items.Add(DescrOfVERSION_CRS)
                    Next
                End If
            ElseIf IS_MTL() Or IS_MTL_ECM() Then
                For i = 1 To 4
                    lst(idxEsecuz).Items.Add(DescrOfVERSION_CRS)
                Next
            ElseIf ATLAS_PROGRAM_VERSION Then
            Else
                If (IS_CCN() Or IS_CCN_ECM()) And IsUser("FAIR") Then
                    For i = 1 To 2
                        lst(idxEsecuz).Items.Add(DescrOfVERSIONS_CCN_FAIR(i))
                    Next
                ElseIf IS_CFR() Or IS_CFF_ECM() Then
                    For i = 1 To 3
                        lst(idxEsecuz).Items.Add(DescrOfVERSIONS_CFR_CFRECM(i))
                    Next
                ElseIf IS_CRR_ECM() Then
                    For i = 1 To 2
                        lst(idxEsecuz).Items.Add(DescrOfVERSIONS_CRRECM(i))
                    Next
                Else
                    For i = 1 To NumOfMobilInput
                        s = DescrOfVERSIONS(i)
                        ' MTA users on CRC_ECM see "-I" appended to every description.
                        If IsUser("MTA") AndAlso IS_CRC_ECM() Then
                            s = s & "-I"
                        End If
                        lst(idxEsecuz).Items.Add(s)
                    Next
                End If
            End If
            ' An Esecuz of 0, or one past the item count, falls back to the first item. For
            ' example, Esecuz 5 with 3 items gives index 0 and Esecuz 1. With an empty list the
            ' last index is -1, so Esecuz becomes 1 and the guard below skips selecting.
            idxOfFirstEnabled = .Esecuz - 1
            idxOfLastEnabled = lst(idxEsecuz).Items.Count - 1
            If idxOfFirstEnabled < 0 Or idxOfFirstEnabled > idxOfLastEnabled Then idxOfFirstEnabled = 0
            .Esecuz = idxOfFirstEnabled + 1
            If idxOfLastEnabled >= 0 Then lst(idxEsecuz).SelectedIndex = .Esecuz - 1

            ' For SK families a previously chosen description overrides the index wherever that
            ' text still appears, so the version survives a refill that moves positions; if
            ' several items match, the last one wins.
            If (IS_SK() Or IS_SKECM() Or IS_SKJECM()) AndAlso Previous_ESECUZ_Descr <> "" Then
                For i = 0 To lst(idxEsecuz).Items.Count - 1
                    If Previous_ESECUZ_Descr = lst(idxEsecuz).Items(i).ToString() Then
                        lst(idxEsecuz).SelectedIndex = i
                        .Esecuz = i + 1
                    End If
                Next
            End If


		End With
	End Sub
	
	
	''' <summary>
	''' Decides whether the execution list must be refilled, then reapplies the record's Esecuz to
	''' it, moving out-of-range values to the first item.
	''' </summary>
	Private Sub SetEsecuz()
        Dim i, First_Enabled As Short
        Dim IsEnabled As Boolean

        If idxEsecuz < 0 Then Exit Sub
        ' MELREMEX CCN and CRC versions are left exactly as they are.
        If (IS_CCN() Or IS_CRC() Or IS_CCN_ECM() Or IS_CRC_ECM()) And IsUser("MELREMEX") Then
            Exit Sub
        End If

        With inp(ActualPos)
            ' CVP, CVP_ECM and CFF_ECM skip both the refill and the selection by jumping to the
            ' end label.
            If IS_CVP() Or IS_CVP_ECM() Or IS_CFF_ECM() Then GoTo EventExitSub
            i = idxEsecuz
            If lst(i).Items.Count = 0 Then
                FillEsecuz()
            Else
                If IsUser("MTA FAIR") Then
                    FillEsecuz()
                ElseIf IS_SK() Or IS_SKECM() Or IS_SKJECM() Or IS_CFR() Or IS_CFF_ECM() Or IS_CRR_ECM() Or ATLAS_PROGRAM_VERSION Then
                    FillEsecuz()
                ElseIf IS_CRSO() Or IS_CRS_ECM() Or IS_CRSL() Or IS_CRSL_ECM() Then
                    ' A CRS-family list whose first item already equals DescrOfVERSION_CRS is kept
                    ' as it is, so a selection made earlier survives; every other non-empty list
                    ' is refilled.
                    If Not lst(i).Items(0) = DescrOfVERSION_CRS Then FillEsecuz()
                Else
                    FillEsecuz()
                End If
            End If
            ' The clamp is repeated here because a CRS list kept without a refill never went
            ' through the clamp in FillEsecuz.
            First_Enabled = .Esecuz - 1
            If First_Enabled < 0 Or First_Enabled >= lst(i).Items.Count Then
                First_Enabled = 0
                .Esecuz = First_Enabled + 1
            End If
            ' With no items the record still holds Esecuz 1, but nothing is selected.
            If lst(i).Items.Count = 0 Then Exit Sub
            If lst(i).Enabled Then
                lst(i).SelectedIndex = First_Enabled
            Else
                lst(i).Enabled = True
                lst(i).SelectedIndex = First_Enabled
                lst(i).Enabled = False
            End If
EventExitSub:
        End With

    End Sub

    ''' <summary>
    ''' Shows the external pressure either as a free-text box or as a list, and keeps the record's
    ''' ExtPressIdx consistent with what is shown.
    ''' </summary>
    Private Sub SetExtPress()
        Dim i As Short
        Dim enabledItemIdx, newIdx As Short
        Dim Fan, NumOfExtPress As Short
        Dim Esec As Integer

        ' Unlike the execution list, index 0 also counts as having no pressure list here, and the
        ' record value is reset to 0.
        If idxExtPress <= 0 Then
            inp(ActualPos).ExtPressIdx = 0
            Exit Sub
        End If

        Fan = inp(ActualPos).FanType
        Esec = inp(ActualPos).Esecuz

        If EXT_PRESS_BY_TEXT_BOX() Then
            ExtPressVal.Visible = True
            ' In text-box mode ExtPressIdx is shown directly, formatted as a whole number.
            ExtPressVal.Text = Format(inp(ActualPos).ExtPressIdx, "0")
            ExtPressVal.Enabled = True
            lst(idxExtPress).Visible = False
            If IsUser("MELREMEX") AndAlso (IS_CRC() Or IS_CRC_ECM()) Then
                ' For MELREMEX CRC only return-air side 3 keeps the box editable. Every other side
                ' forces 0 and locks the box.
                If Melremex_RETURN_AIR_SIDE = 3 Then
                    ExtPressVal.Enabled = True
                Else
                    ExtPressVal.Enabled = True
                    ExtPressVal.Text = "0"
                    inp(ActualPos).ExtPressIdx = 0
                    ExtPressVal.Enabled = False

                End If
            End If

        Else
            ExtPressVal.Visible = False
            lst(idxExtPress).Visible = True
            ' These families get the list locked on its first item, "0", with ExtPressIdx 0.
            If IS_CVP() Or IS_CVP_ECM() Or IS_CFF_ECM() Or IS_CRR_ECM() Or IS_CRR() Or IS_CFR() Or IS_CCN() Or IS_CCN_ECM() Or IS_SK() Or IS_SKECM() Or IS_SKJECM() Then
                lst(idxExtPress).Enabled = True
                If lst(idxExtPress).Items.Count > 0 Then
                    lst(idxExtPress).SelectedIndex = 0
                    inp(ActualPos).ExtPressIdx = 0
                End If
                lst(idxExtPress).Enabled = False
            ElseIf (IS_CRT() Or IS_CRTECM() Or IS_CRC() Or IS_CRC_ECM()) AndAlso Exec(Esec).STDCode.StartsWith("M") Then
                lst(idxExtPress).Enabled = True
                If lst(idxExtPress).Items.Count > 0 Then
                    lst(idxExtPress).SelectedIndex = 0
                    inp(ActualPos).ExtPressIdx = 0
                End If
                lst(idxExtPress).Enabled = False
            Else
                lst(idxExtPress).Enabled = True
                ' The current selection is saved before Clear discards it.
                enabledItemIdx = lst(idxExtPress).SelectedIndex
                lst(idxExtPress).Items.Clear()
                ' NumberOfExternalPressures is read right after this call to size the list.
                Give_NumberOfExternalPressures()
                NumOfExtPress = NumberOfExternalPressures
                If inp(ActualPos).ExtPressIdx < 0 Then inp(ActualPos).ExtPressIdx = 0


                lst(idxExtPress).Items.Add("0") ' is always at the first position cause as index at the first position = 0 => when no external press are not added is all ok
                For i = 1 To NumOfExtPress
                    ' Item i holds the fan's ExtPress(i), so a list index matches the table entry,
                    ' and index 0 stays the "0" entry.
                    lst(idxExtPress).Items.Add(Format(FC(Fan).ExtPress(i)))
                Next

                ' The previous list selection wins, and the stored ExtPressIdx is used only when
                ' nothing was selected. For example, no selection with ExtPressIdx 2 and 3
                ' pressures selects the item showing ExtPress(2).
                If enabledItemIdx < 0 Then enabledItemIdx = inp(ActualPos).ExtPressIdx
                ' An index beyond the rebuilt list, such as 5 with 4 items, resets both the list
                ' and the record to 0.
                If enabledItemIdx >= lst(idxExtPress).Items.Count Then
                    enabledItemIdx = 0
                    inp(ActualPos).ExtPressIdx = 0
                End If

                If lst(idxExtPress).Enabled Then
                    lst(idxExtPress).SelectedIndex = enabledItemIdx
                Else
                    lst(idxExtPress).Enabled = True
                    lst(idxExtPress).SelectedIndex = enabledItemIdx
                    lst(idxExtPress).Enabled = False
                End If
            End If
        End If


    End Sub

    ''' <summary>
    ''' Rebuilds the coil-option list from the selected ResaMaxModel text, and the ModelsByCoil list
    ''' from this size's models, using dots to mark models without a coil type.
    ''' </summary>
    Private Sub SetModelsByCoil()
        Dim i, first_enabled, last_enabled As Integer
        Dim s As String
        Dim NewIdx, OldIdx As Integer
        Dim CoilOptionsWithWord() As String

        ' The count is reset first, so CoilOption_Items reads as empty whenever no coil list is
        ' built.
        CoilOption_Items_Count = 0


        If idxCoilOption > 0 Then
            lst(idxCoilOption).Enabled = False
            If OnlyOneSize() Or DPW_CHART Then
                lst(idxCoilOption).Items.Clear()
                GiveThisSizeModels(inp(ActualPos).ResaMaxModel)
                ' Item 0 is the all-coils entry, so CoilOption 0 means all coils.
                s = s36.CoilOption & ": " & s36.AllCoilsOption
                If IsDLL_TEST Then
                    s = "(" & s36.AllCoilsOption & ": not available for this program version)"
                End If
                lst(idxCoilOption).Items.Add(s)
                If lst(idxResaMaxModel).Items.Count > 0 Then
                    ' The selected model text is split on runs of three spaces, and each part
                    ' becomes one option. For example, "A   B" adds "A" and "B", giving 3 items in
                    ' total.
                    CoilOptionsWithWord = lst(idxResaMaxModel).SelectedItem.ToString.Replace("   ", "?").Split("?")
                    lst(idxCoilOption).Items.AddRange(CoilOptionsWithWord) 'this items are with SNUMBERS
                    ' The list is enabled only when there are at least two real options; with a
                    ' single option CoilOption is forced to 0.
                    If lst(idxCoilOption).Items.Count > 2 Then
                        last_enabled = lst(idxCoilOption).Items.Count - 1
                        NewIdx = inp(ActualPos).CoilOption
                        If NewIdx <> 0 And (NewIdx<first_enabled Or NewIdx > last_enabled) Then NewIdx = first_enabled
                        lst(idxCoilOption).Enabled = True
                        lst(idxCoilOption).SelectedIndex = NewIdx
                    Else
                        inp(ActualPos).CoilOption = 0
                    End If
                    CoilOption_Items_Count = lst(idxCoilOption).Items.Count
                    ' Copies the items into CoilOption_Items, which must hold at least Count
                    ' entries.
                    For i = 0 To CoilOption_Items_Count - 1
                        CoilOption_Items(i) = lst(idxCoilOption).Items(i)
                    Next
                    If IsDLL_TEST Then
                        ' In DLL test mode the all-coils entry is not left selected; the first
                        ' real option is chosen instead.
                        If lst(idxCoilOption).SelectedIndex <= 0 Then lst(idxCoilOption).SelectedIndex = 1 : inp(ActualPos).CoilOption = 1
                    End If
                Else
                    inp(ActualPos).CoilOption = 0
                End If
            End If
        End If

        If ModelsByCoil.Visible Then
            NewIdx = ModelsByCoil.SelectedIndex
            ' No selection is treated as item 0, "ALL".
            If NewIdx = -1 Then NewIdx = 0
            ModelsByCoil.Items.Clear()
            GiveThisSizeModels(inp(ActualPos).ResaMaxModel)
            ModelsByCoil.Items.Add("ALL")
            first_enabled = 0
            last_enabled = 0
            For i = 1 To ThisSizeNumberOfModels
                ' Models with coil type 0 appear as "....." placeholders, and first_enabled and
                ' last_enabled track the range of real models.
                If (ThisSizeCoilTypes(i) > 0) Then
                    s = ThisSizeModels(i)
                    last_enabled = i
                    If first_enabled = 0 Then first_enabled = i
                Else
                    s = "....."
                End If
                ModelsByCoil.Items.Add(s)
            Next

            ' A previous index outside the real range moves to the first real model, while 0
            ' ("ALL") is kept. For example, with real models 2..4 an old index of 1 becomes 2.
            If NewIdx<>0 and (NewIdx<first_enabled Or NewIdx > last_enabled) Then NewIdx = first_enabled
            ModelsByCoil.SelectedIndex = NewIdx
        End If

    End Sub


	
	''' <summary>
	''' Clicking the form hides the CKCOMBO_LIST2 dropdown and clears its lost-focus flag.
	''' </summary>
	Private Sub AskMobil_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Click
		CKCOMBO_LIST2.Visible = False
		CHECKED_COMBO_LISTLostFocus = False
	End Sub
	
	''' <summary>
	''' Performs the same reset as AskMobil_Click.
	''' </summary>
	Private Sub lbl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
		CKCOMBO_LIST2.Visible = False
		CHECKED_COMBO_LISTLostFocus = False
	End Sub
	
	''' <summary>
	''' Sets SelectedEsecuzName using the first rule that matches in the order below. WELNOTIA
	''' ZENVORO users get an empty name, FAIR SK lists use the item text, several families use their
	''' own name builders, and the rest use the selected list item.
	''' </summary>
	Private Sub Give_SelectedEsecuzName()
		Dim ESECUZ_Idx, Current_Esecuz As Short
		
		ESECUZ_Idx = idxEsecuz
		Current_Esecuz = inp(ActualPos).Esecuz
		
		If IsUser("WELNOTIA ZENVORO") Then
			SelectedEsecuzName = ""
			Exit Sub
		End If
		
		If IsUser("FAIR") And (IS_SK() Or IS_SKECM()) Then
			SelectedEsecuzName = lst(ESECUZ_Idx).Items(lst(ESECUZ_Idx).SelectedIndex)
            Exit Sub
        End If
        If IS_MTL() Or IS_MTL_ECM() Then
            SelectedEsecuzName = MTO_EsecuzName()
            Exit Sub
        End If
        If IS_CVP() Or IS_CVP_ECM() Then
            SelectedEsecuzName = CVP_EsecuzName()
            Exit Sub
        End If
        If IS_CFF_ECM() Then
            SelectedEsecuzName = CFF_EsecuzName()
            Exit Sub
        End If
        If IS_SK() Or IS_SKECM() Or IS_SKJECM() Then
            ' Trailing spaces are trimmed from the SK version name.
            SelectedEsecuzName = RTrim(GET_SK_VERSION_NAME(-1))
            Exit Sub
        End If
        If IsUser("MELREMEX") Then
            If IS_CCN() Or IS_CCN_ECM() Then
                SelectedEsecuzName = CCN_MELREMEX_EsecuzName()
            ElseIf IS_CRC() Or IS_CRC_ECM() Then
                SelectedEsecuzName = CRC_MELREMEX_EsecuzName()
            ElseIf (IS_CRSO() Or IS_CRS_ECM() Or IS_CRSL() Or IS_CRSL_ECM()) Then
                ' For MELREMEX CRS the name is taken after decoding, and the record's Esecuz is
                ' then reset to 1.
                Decode_Esec_CRS_MELREMEX()
                SelectedEsecuzName = lst(ESECUZ_Idx).Items(lst(ESECUZ_Idx).SelectedIndex)
                inp(ActualPos).Esecuz = 1
            End If
        Else
            If ESECUZ_Idx >= 0 Then
                ' A selection of -1, or one past the last item, yields an empty name instead of
                ' reading an item.
                If lst(ESECUZ_Idx).SelectedIndex < 0 Or lst(ESECUZ_Idx).SelectedIndex > lst(ESECUZ_Idx).Items.Count - 1 Then
                    SelectedEsecuzName = ""
                    Exit Sub
                End If
                SelectedEsecuzName = lst(ESECUZ_Idx).Items(lst(ESECUZ_Idx).SelectedIndex)
            End If
        End If

    End Sub
	
	Private Sub Give_Selected_NumOfCoils_Name()
		Dim NUMOFCOILS_Idx, NumOfCoils As Short
		
		' Copies the selected number-of-coils item text into Selected_NumOfCoils_Name, or an empty
		' string when the form has no such list.
		If idxNumOfCoils >= 0 Then
            Selected_NumOfCoils_Name = lst(idxNumOfCoils).Items(lst(idxNumOfCoils).SelectedIndex)
        Else
            Selected_NumOfCoils_Name = ""
        End If
    End Sub
	Private Sub Give_SelectedMotorTypeName()
		Dim MotorType_Idx As Short
		Dim SelIdx As Integer
		
		
		MotorType_Idx = idxMotorType
		
		If MotorType_Idx > 0 Then
			SelIdx = lst(MotorType_Idx).SelectedIndex
			' The name joins the label caption and the item, for example "Motor" and "X" give
			' "Motor: X". With no selection the previous name stays unchanged.
			If SelIdx >= 0 Then SelectedMotorTypeName = lbl(MotorType_Idx).Text + ": " + lst(MotorType_Idx).Items(SelIdx)
		End If
	End Sub
	
	Private Sub _FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		' Me.Close from Cmd_EXIT reports UserClosing, so together with PressedKey 31111 it ends
		' the program; a close without that marker only closes the form.
		If e.CloseReason = CloseReason.UserClosing And Parm.PressedKey = 31111 Then
			ExitProg()
		End If
	End Sub
	
	Private Sub CmdNext_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdNext.Click
		' Code 1 requests the next step for this form.
		SetReqNextStep((1), Me)
	End Sub
	
	Private Sub CmdBack_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdBack.Click
		' Code 2 requests the previous step.
		SetReqNextStep((2), Me)
	End Sub
	
	Private Sub Cmd_EXIT_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Cmd_EXIT.Click
		' The marker has to be set before Close, because Close raises FormClosed, which checks it.
		Parm.PressedKey = 31111
		Me.Close()
	End Sub
	
End Class
