' Gathers one fan-coil selection position's inputs on a form built at runtime, then writes the
' chosen values into inp(ActualPos) when the form closes. New2 creates the Frame1 group boxes and
' the indexed lbl and lst arrays, and maps tx1 onto the fixed text boxes; Load, SizeOnTexts and
' the handlers all index those arrays, so New2 has to run first. Every combo box shares one set of
' handlers, which recover the row index from Tag. CLICKSTOP gates whether edits reach AtChange, so
' loading does not trigger recalculation. Parm.PressedKey decides whether closing asks for
' confirmation or commits the inputs.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Partial Friend Class AskMobil
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Has two paths. While PressedKey still holds the 31111 that Load set, a user close asks EXIT?
    ''' and cancels unless Yes, and nothing is committed. Any other close, such as Enter setting
    ''' PressedKey to 4, commits the form's selections into inp(ActualPos).
    ''' </summary>
    Private Sub AskMobil_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Cancel the Closing event from closing the form.
        Dim j As Short
        If e.CloseReason = CloseReason.UserClosing And Parm.PressedKey = 31111 Then

            ' DefaultButton2 makes No the default answer, so pressing Enter on the prompt keeps
            ' the form open.
            If VB.MsgBox("EXIT?", MsgBoxStyle.Critical + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2) <> vbYes Then
                e.Cancel = True
                Exit Sub
            End If
        Else
            'Determine NumOfCoils
            j = idxFanType
            ' Reads the fan type text from the combo's current selection.
            SelectedFanTypeName = lst(j).Items(lst(j).SelectedIndex)

            Give_SelectedEsecuzName()
            Give_Selected_NumOfCoils_Name()
            Give_SelectedMotorTypeName()

            ' FirstTime2T and FirstTime4T are cleared after use, so each set of defaults fills TE
            ' and ITU only once, and later values are not overwritten on a later close.
            If inp(ActualPos).NumOfCoils = 1 Then

                If FirstTime2T Then
                    inp(ActualPos).Risc.TE = DefaultRiscTE2T
                    inp(ActualPos).Risc.ITU = DefaultRiscTU2T
                    FirstTime2T = False
                End If
            Else

                If FirstTime4T Then
                    inp(ActualPos).Risc.TE = DefaultRiscTE4T
                    inp(ActualPos).Risc.ITU = DefaultRiscTU4T
                    FirstTime4T = False
                End If
            End If

            ' The ATLAS defaults are applied only on entry into the ATLAS family. Clearing
            ' WAS_ATLAS when another family is selected lets them apply again if ATLAS is chosen
            ' later.
            If IS_ATLAS() Or IS_ATLAS_ECM() Then
                If Not WAS_ATLAS Then
                    inp(ActualPos).Risc.TE = DefaultRiscTE_ATLAS
                    inp(ActualPos).Risc.ITU = DefaultRiscTU_ATLAS
                    inp(ActualPos).Risc.TS = DefaultRiscTS_ATLAS
                    WAS_ATLAS = True
                End If
            Else
                WAS_ATLAS = False
            End If

            ' Keeps ITU below TE. For example, TE 45 and ITU 50 give ITU 35. An ITU equal to TE is
            ' left as it is.
            If inp(ActualPos).Risc.ITU > inp(ActualPos).Risc.TE Then
                inp(ActualPos).Risc.ITU = inp(ActualPos).Risc.TE - 10
            End If

            ' When DatAzzer is 1, every Raff and Risc temperature, pressure, flow and
            ' pressure-drop field is reset to zero, along with UR1 and TH.
            If DatAzzer = 1 Then
                inp(ActualPos).Raff.PRI = 0
                inp(ActualPos).Raff.PSI = 0
                inp(ActualPos).Raff.TS = 0
                inp(ActualPos).UR1 = 0
                inp(ActualPos).TH = 0
                inp(ActualPos).Raff.TE = 0
                inp(ActualPos).Raff.ITU = 0
                inp(ActualPos).Raff.IQWI = 0
                inp(ActualPos).Raff.IDPWI = 0

                inp(ActualPos).Risc.PSI = 0
                inp(ActualPos).Risc.TS = 0
                inp(ActualPos).Risc.TE = 0
                inp(ActualPos).Risc.ITU = 0
                inp(ActualPos).Risc.IQWI = 0
                inp(ActualPos).Risc.IDPWI = 0

                inp(ActualPos).Raff.PR = 0
                inp(ActualPos).Raff.PS = 0
                inp(ActualPos).Raff.IQW = 0
                inp(ActualPos).Raff.IDPW = 0

                inp(ActualPos).Risc.PS = 0
                inp(ActualPos).Risc.IQW = 0
                inp(ActualPos).Risc.IDPW = 0
            End If

            If IsNewPosRequested Then

                ' Accessory pieces are set only when the position being added is the last one and
                ' is not the first.
                If ActualPos = InOff.NumOfPositions And ActualPos <> 1 Then
                    Set_Accessory_Pieces_for_New_Position()

                End If
                IsNewPosRequested = False
            End If

            ' CoilOption starts at 0 and keeps that value unless one of the branches below assigns
            ' the selected index.
            inp(ActualPos).CoilOption = 0

            If idxCoilOption > 0 Then

                If DPW_CHART Then

                    inp(ActualPos).CoilOption = lst(idxCoilOption).SelectedIndex
                End If

                If inp(ActualPos).ResaMax = -1 Then

                    inp(ActualPos).CoilOption = lst(idxCoilOption).SelectedIndex
                End If

                ' When ResaMax is -3, index 0 is promoted to 1, so CoilOption is never 0 in that
                ' case.
                If inp(ActualPos).ResaMax = -3 Then

                    inp(ActualPos).CoilOption = lst(idxCoilOption).SelectedIndex
                    If inp(ActualPos).CoilOption = 0 Then
                        inp(ActualPos).CoilOption = 1
                    End If
                End If

            Else

                ' With no coil option row, the ModelsByCoil list supplies the option, but only
                ' while it is visible and ResaMax is -1.
                If ModelsByCoil.Visible Then

                    If inp(ActualPos).ResaMax = -1 Then
                        inp(ActualPos).CoilOption = CShort(ModelsByCoil.SelectedIndex)
                    End If
                End If
            End If

            ' These families force the external pressure index to 0. For every other family, a
            ' positive external pressure index rules out a maximum noise level, as the message
            ' below states.
            If IS_CVP() Or IS_CVP_ECM() Or IS_CRR_ECM() Or IS_CRR() Or IS_CFR() Or IS_CFF_ECM() Or IS_CCN() Or IS_CCN_ECM() Or IS_SK() Or IS_SKECM() Or IS_SKJECM() Then
                inp(ActualPos).ExtPressIdx = 0

            ElseIf inp(ActualPos).ExtPressIdx > 0 Then

                If idxMaxNoiseLevel > 0 Then

                    If inp(ActualPos).dBa_Dat = 0 Then
                        'Ok
                    Else

                        ' The noise combo is reset only when it is enabled, but dBa_Dat is cleared
                        ' either way.
                        If lst(idxMaxNoiseLevel).Enabled Then

                            lst(idxMaxNoiseLevel).SelectedIndex = 0

                        End If
                        inp(ActualPos).dBa_Dat = 0
                        Dim msg As String
                        msg = lbl(idxMaxNoiseLevel).Text & vbCr & "not available with" & vbCr & lbl(idxExtPress).Text
                        MsgBox(msg)
                    End If
                End If
            End If

            ' SK family selections also save their version before the form closes.
            If IS_SK() Or IS_SKECM() Or IS_SKJECM() Then
                SAVE_SK_VERSION()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The three text boxes pass their own row index (0, 1 or 2) to AtChange.
    ''' </summary>
    Private Sub text0_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text0.TextChanged
        AtChange(0)
    End Sub
    Private Sub text1_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text1.TextChanged
        AtChange(1)
    End Sub
    Private Sub text2_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text2.TextChanged
        AtChange(2)
    End Sub
    ''' <summary>
    ''' Selecting all text on entry makes typing replace the old value.
    ''' </summary>
    Private Sub text0_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text0.Enter
        Text0.SelectAll()
    End Sub
    Private Sub text1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text1.Enter
        Text1.SelectAll()
    End Sub
    Private Sub text2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text2.Enter
        Text2.SelectAll()
    End Sub
    ''' <summary>
    ''' Index comes from the Tag that New2 stored. Only the fan type combo changes height: 36 while
    ''' its list is open (LST_DropDown) and 20 once it closes.
    ''' </summary>
    Private Sub LST_DropDownClosed(ByVal eventSender As System.Object, ByVal e As System.EventArgs)
        Dim Index As Short = CShort(CType(eventSender, MyComboBox).Tag)

        If Index = idxFanType Then
            With lst(Index)
                .ItemHeight = 20
            End With
        End If

    End Sub
	Private Sub LST_DropDown(ByVal eventSender As System.Object, ByVal e As System.EventArgs)
		Dim Index As Short = CShort(CType(eventSender, MyComboBox).Tag)

        If Index = idxFanType Then
			With lst(Index)
				.ItemHeight = 36
			End With
		End If

	End Sub

	''' <summary>
	''' Records the selection state before AtChange runs. A change to the coil count first saves the
	''' current Esecuz text, which is left empty when that list has no items or no selection.
	''' </summary>
	Private Sub LST_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal e As System.EventArgs)
		Dim Index As Short = CShort(CType(eventSender, MyComboBox).Tag)
        If Index = idxNumOfCoils Then
            Previous_ESECUZ_Descr = ""
            If idxEsecuz > 0 Then
                If lst(idxEsecuz).Items.Count > 0 Then
                    If lst(idxEsecuz).SelectedIndex >= 0 Then
                        Previous_ESECUZ_Descr = lst(idxEsecuz).Items(lst(idxEsecuz).SelectedIndex).ToString
                    End If
                End If
            End If
        End If
        If Index = idxFanType Then
            Actual_FanType_SelectedIndex = lst(Index).SelectedIndex
        End If
        If Index = idxResaMax Then
            Actual_ResaMax_SelectedIndex = lst(Index).SelectedIndex
        End If
        If Index = idxSpeed Then
            Actual_Speed_SelectedIndex = lst(Index).SelectedIndex
        End If

        ' During loading CLICKSTOP is nonzero, so filling the lists does not trigger AtChange.
        If CLICKSTOP = 0 Then
			AtChange(Index)
		End If
	End Sub
	''' <summary>
	''' Enter sets PressedKey to 4 before closing, so FormClosing takes the commit path with no
	''' prompt.
	''' </summary>
	Private Sub AskMobil_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
		Dim KeyCode As Short = CShort(eventArgs.KeyCode)
		Dim Shift As Short = CShort(eventArgs.KeyData \ &H10000)
        If KeyCode = System.Windows.Forms.Keys.Enter Then
			eventArgs.Handled = True

            Parm.PressedKey = 4
            Me.Close()
        End If

    End Sub
	''' <summary>
	''' Frames use indexes 1 to 4, while labels and combos use 0 to NumberOfInputs. Each control's
	''' Tag holds its index, so the shared handlers know which row raised an event.
	''' </summary>
	Sub New2()
		Dim i As Short

		For i = 1 To 4
			Frame1(i) = New System.Windows.Forms.GroupBox
			Controls.Add(Frame1(i))
			Frame1(i).BackColor = System.Drawing.SystemColors.Control
			Frame1(i).ForeColor = System.Drawing.SystemColors.ControlText
			Frame1(i).Name = "Frame1" & CStr(i)
			Frame1(i).Tag = i
			Frame1(i).Padding = New System.Windows.Forms.Padding(0)
			Frame1(i).TabStop = False
			' Clicks on frames, labels and combos all go to lbl_Click.
			AddHandler Frame1(i).Click, New System.EventHandler(AddressOf lbl_Click)
		Next


		For i = 0 To NumberOfInputs
			lbl(i) = New System.Windows.Forms.Label
			Controls.Add(lbl(i))
            lbl(i).Font = New Font("Microsoft Sans Serif", 15.0!, FontStyle.Bold, GraphicsUnit.Pixel, CType(0, Byte))
            lbl(i).ForeColor = SystemColors.ControlText
			lbl(i).Size = New Size(321, 24)
			lbl(i).Name = "Label" & CStr(i)
			lbl(i).Tag = i
			AddHandler lbl(i).Click, New System.EventHandler(AddressOf lbl_Click)
		Next

		For i = 0 To NumberOfInputs
			lst(i) = New MyComboBox
			lst(i).BackColor = System.Drawing.Color.White
			lst(i).ForeColor = System.Drawing.Color.Black
            ' DropDownList lets the user pick only listed items, with no free text.
            lst(i).DropDownStyle = ComboBoxStyle.DropDownList
            lst(i).Font = New Font("Microsoft Sans Serif", 15.0!, FontStyle.Bold, GraphicsUnit.Pixel, CType(0, Byte))
            lst(i).Name = "lst" & CStr(i)
			lst(i).Size = New System.Drawing.Size(CInt(combo_width), 24)
			lst(i).Tag = i
            lst(i).IntegralHeight = False
            Controls.Add(lst(i))
			AddHandler lst(i).SelectedIndexChanged, New System.EventHandler(AddressOf LST_SelectedIndexChanged)
			AddHandler lst(i).MeasureItem, New System.Windows.Forms.MeasureItemEventHandler(AddressOf LST_MeasureItem)
            AddHandler lst(i).DrawItem, New System.Windows.Forms.DrawItemEventHandler(AddressOf LST_DrawItem)
            AddHandler lst(i).DropDownClosed, New System.EventHandler(AddressOf LST_DropDownClosed)
            AddHandler lst(i).DropDown, New System.EventHandler(AddressOf LST_DropDown)
            AddHandler lst(i).Click, New System.EventHandler(AddressOf lbl_Click)
        Next
		' tx1 reuses the row indexes 0 to 3. SizeOnTexts uses tx1 at idxPosizNam and idxNumUnit,
		' so those rows must fall within 0 to 3.
		tx1(0) = Text0
		tx1(1) = Text1
		tx1(2) = Text2
		tx1(3) = ExtPressVal

		For i = 0 To 3
			tx1(i).BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Next
	End Sub
    ''' <summary>
    ''' Mirrors the check box into the Qw_lh flag.
    ''' </summary>
    Private Sub Chk_Qw_lh_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Qw_lh.CheckedChanged
        If Chk_Qw_lh.Checked = True Then
            Qw_lh = True
        Else
            Qw_lh = False
        End If
    End Sub
    ''' <summary>
    ''' Mirrors the check box into the No_Certif_Data flag.
    ''' </summary>
    Private Sub Chk_No_Certif_Data_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_No_Certif_Data.CheckedChanged
        If Chk_No_Certif_Data.Checked = True Then
            No_Certif_Data = True
        Else
            No_Certif_Data = False
        End If
    End Sub
    ''' <summary>
    ''' Order matters here. The flags are reset, every input row from 1 is hidden and emptied, and
    ''' LoadData and FixData_atLoad_or_atChangPos run with CLICKSTOP raised. Events are re-enabled
    ''' only after layout resumes.
    ''' </summary>
    Private Sub AskMobil_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Dim i As Short, P As System.Drawing.Point
        Try
            Qw_lh = False
            No_Certif_Data = False
            AccesoriesSelection = False

            ' Arms the confirmation prompt in FormClosing until something changes PressedKey.
            Parm.PressedKey = 31111
            SuspendLayout()
            CLICKSTOP = True
            'hide all
            For i = 0 To 3
                tx1(i).Visible = False
            Next
            For i = 1 To NumberOfInputs
                lst(i).Visible = False
                lst(i).Items.Clear()
            Next
            For i = 1 To NumberOfInputs
                lbl(i).Visible = False
            Next
            DatAzzer = 2
            LoadData()
            ' CLICKSTOP is raised again after each call, so it stays nonzero whatever that call
            ' left in it.
            CLICKSTOP = True
            FixData_atLoad_or_atChangPos()
            CLICKSTOP = True
            SetFormIcon(Me)
            P.X = 100
            P.Y = 100
            ' Centres the form vertically in the working area of the screen holding point
            ' (100,100). A 1040-pixel area and a 700-pixel form give Top 170.
            Me.Top = (Screen.GetWorkingArea(P).Height - Me.Height) / 2
            CLICKSTOP = False
            ResumeLayout()
            ' Focus returns to the last edited row: its combo if usable, otherwise its text box
            ' for rows up to 2. With no last edit, focus goes to CmdNext.
            If LastModified > 0 Then
                If lst(LastModified).Enabled And lst(LastModified).Visible Then
                    lst(LastModified).Select()
                ElseIf LastModified <= 2 Then
                    If tx1(LastModified).Enabled And tx1(LastModified).Visible Then
                        tx1(LastModified).Select()
                    End If
                End If
            Else
                CmdNext.Select()
            End If
            If IS_SKECM() Or IS_SKJECM() Then
                lst(idxEsecuz).Enabled = True
            End If

        Catch ex As Exception
            ' Any failure during load is recorded as error code 54, and the exception text is
            ' shown.
            FANCOIL_SELECTION_ERROR_CODE = 54
            Dim s As String = ex.ToString
            DoMsgBox(s, 30000)
        End Try
	End Sub

	''' <summary>
	''' Sizes the list to show every item without scrolling. Five items of height 20 give 104.
	''' </summary>
	Private Sub CKCOMBO_LIST2_Height_Set()
        CKCOMBO_LIST2.Height = CKCOMBO_LIST2.Items.Count * CKCOMBO_LIST2.GetItemHeight(0) + 4
    End Sub
	''' <summary>
	''' Places each input control to the right of its label and numbers tab stops in row order. It
	''' then stacks the four frames, sizes the form around them and right-aligns the buttons in the
	''' last frame.
	''' </summary>
	Private Sub SizeOnTexts()
		Dim i As Short, port As Single
		Dim X As Short

		X = 0
		For i = 0 To LastInput
			' The noise level row uses the narrower combo_width2 and widens its label by the
			' difference. With a previous label of 200, combo_width 300 and combo_width2 150, the
			' label becomes 350, so both rows end at 500.
			If i = idxMaxNoiseLevel Then
				lbl(i).Width = lbl(i - 1).Width + combo_width - combo_width2
				lst(i).Width = CInt(combo_width2)
				lst(i).DropDownWidth = CInt(combo_width2)
			ElseIf i >= idxNumOfCoils Then 
                lst(i).DropDownWidth = lst(i).Width 
			End If
			' The idxPowerDat0 row gets no placement and no tab stop.
			If i <> idxPowerDat0 Then
				If i = idxPosizNam Or i = idxNumUnit Then
					tx1(i).Left = lbl(i).Left + lbl(i).Width
					tx1(i).TabIndex = X
					X = X + 1
				Else
					lst(i).Left = lbl(i).Left + lbl(i).Width
					lst(i).TabIndex = X
					X = X + 1
				End If
			End If


			' ExtPressVal takes the tab stop after its row. It is later laid exactly over that
			' row's combo.
			If i = idxExtPress Then
				ExtPressVal.Left = lbl(i).Left + lbl(i).Width
				ExtPressVal.TabIndex = X
				X = X + 1
			End If

			' The checked-combo parts and MTO_ACCESSORIES take consecutive tab stops right after
			' the Esecuz row.
			If i = idxEsecuz Then
				CHECKED_COMBO_BTN_DROPDOWN.TabIndex = X
				X = X + 1
				CHECKED_COMBO_LABEL.TabIndex = X
				X = X + 1
				CHECKED_COMBO_PICT.TabIndex = X
				X = X + 1
				CKCOMBO_LIST2.TabIndex = X
				X = X + 1
				MTO_ACCESSORIES.TabIndex = X
				X = X + 1
			End If

		Next i

		CmdNext.TabIndex = X
		X = X + 1
		Cmd_EXIT.TabIndex = X
		X = X + 1
		CmdBack.TabIndex = X
		X = X + 1
        CmdAccessories.TabIndex = X
        X = X + 1
        ' CmdAccessories is visible only for one specific user and never in DLL test mode.
        If IsDLL_TEST Then
            CmdAccessories.Visible = False
        Else
            If IsUser("MELREMEX") Then
                CmdAccessories.Visible = True
            Else
                CmdAccessories.Visible = False
            End If
        End If

        If idxExtPress > 0 Then
            With ExtPressVal
                .Parent = lst(idxExtPress).Parent
                .Left = lst(idxExtPress).Left
                .Top = lst(idxExtPress).Top
                .Height = lst(idxExtPress).Height
                .Width = lst(idxExtPress).Width
            End With
        End If
		' Frame width comes from row 3's label plus combo, with a gap on each side.
		port = lbl(3).Width + lst(3).Width + 2 * H_gap


		For i = 1 To 4
			Frame1(i).Left = CInt(H_gap)
			Frame1(i).Width = CInt(port)
		Next

        ' Each frame's height runs to the bottom of its last label plus two vertical gaps, and the
        ' next frame starts where the previous one ends.
        If IsDLL_TEST Then
            Frame1(1).Visible = False
            Frame1(1).Top = V_gap
            Frame1(1).Height = 0
        Else
            '** 20230714 Pelnedor_hidden_options_v1 START
            If IsUser("DRAVIRIA CARRIER MILAZO TALTAVIO ZENROBEX WELNOTIA ZENVORO CYBETEC SYTANIX GARRINIX CYRODOR") OrElse ATLAS_PROGRAM_VERSION Then
                '** 20230714 Pelnedor_hidden_options_v1 STOP

                lbl(idxPosizsList).Visible = False
                lst(idxPosizsList).Visible = False

                lbl(idxNumUnit).Visible = False
                tx1(idxNumUnit).Visible = False

                ' When the position list and unit count are hidden for these users or the ATLAS
                ' program, the name field allows 40 characters. Frame 1 then ends at the name row.
                tx1(idxPosizNam).MaxLength = 40

                Frame1(1).Top = V_gap
                Frame1(1).Height = lbl(idxPosizNam).Top + lbl(idxPosizNam).Height + 2 * V_gap
            Else
                Frame1(1).Top = V_gap
                Frame1(1).Height = lbl(idxNumUnit).Top + lbl(idxNumUnit).Height + 2 * V_gap
            End If
        End If

        Frame1(2).Top = Frame1(1).Top + Frame1(1).Height
		' Frame 2 ends at the coil option row if it exists, otherwise at the ResaMax model row.
		If idxCoilOption > 0 Then
			i = idxCoilOption
		Else
			i = idxResaMaxModel
		End If
		Frame1(2).Height = lbl(i).Top + lbl(i).Height + 2 * V_gap

		Frame1(3).Top = Frame1(2).Top + Frame1(2).Height
		Frame1(3).Height = lbl(LastInput).Top + lbl(LastInput).Height + 2 * V_gap

		Frame1(4).Top = Frame1(3).Top + Frame1(3).Height
		Frame1(4).Height = CmdNext.Height + V_gap * 4

		' The picture and MTO_ACCESSORIES are placed over the Esecuz combo.
		If idxEsecuz >= 0 Then
			With CHECKED_COMBO_PICT
				.Parent = lst(idxEsecuz).Parent
				.Left = lst(idxEsecuz).Left
				.Top = lst(idxEsecuz).Top
				.Height = lst(idxEsecuz).Height
				.Width = lst(idxEsecuz).Width
			End With

			With CKCOMBO_LIST2
				' The frame's offset is added because this list is not moved into the frame. That
				' keeps it directly beneath the picture.
				.Left = CHECKED_COMBO_PICT.Left + CHECKED_COMBO_PICT.Parent.Left
				.Width = CHECKED_COMBO_PICT.Width - 20
				.Top = CHECKED_COMBO_PICT.Top + CHECKED_COMBO_PICT.Height + CHECKED_COMBO_PICT.Parent.Top
				CKCOMBO_LIST2_Height_Set()
				.ScrollAlwaysVisible = False
			End With
			With MTO_ACCESSORIES
				.Parent = lst(idxEsecuz).Parent
				.Left = lst(idxEsecuz).Left
				.Top = lst(idxEsecuz).Top
				.Height = lst(idxEsecuz).Height
				.Width = lst(idxEsecuz).Width
			End With

		End If


		' Adds the window's non-client size to the content, so the client area fits the frames
		' exactly.
		Me.Width = CInt(port + (Me.Width - Me.ClientRectangle.Width) + 2 * H_gap)
		Me.Height = CInt(Frame1(4).Top + Frame1(4).Height + (Me.Height - Me.ClientRectangle.Height) + V_gap)

		CmdNext.Parent = Frame1(4)
        CmdAccessories.Parent = Frame1(4)
        CmdBack.Parent = Frame1(4)
		Cmd_EXIT.Parent = Frame1(4)

		CmdNext.Top = CInt(2.5 * V_gap)
		Cmd_EXIT.Top = CmdNext.Top
		CmdBack.Top = CmdNext.Top
		CmdAccessories.Top = CmdNext.Top

		' Buttons line up from the right in the order Next, Back, Exit, Accessories, each H_gap
		' apart. With port 600, H_gap 10 and a 100-wide CmdNext, CmdNext.Left is 490.
		CmdNext.Left = CInt(port - H_gap - CmdNext.Width)
		CmdBack.Left = CInt(CmdNext.Left - CmdBack.Width - H_gap)
        Cmd_EXIT.Left = CInt(CmdBack.Left - Cmd_EXIT.Width - H_gap)
        CmdAccessories.Left = CInt(Cmd_EXIT.Left - CmdAccessories.Width - H_gap)
    End Sub
	''' <summary>
	''' Checks the typed pressure against a limit per family, where a later matching check overrides
	''' an earlier one. The value is clamped to the limit or to zero before AtChange runs.
	''' </summary>
	Private Sub ExtPressVal_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExtPressVal.TextChanged
		Dim Limit_P_Ext As Single
        If CLICKSTOP = 0 Then

            If IS_MTL() Then
                Limit_P_Ext = 400
            End If
            If IS_MTL_ECM() Then
                Limit_P_Ext = 120 'mmH2O
            End If
            If IS_CRSL_ECM() Then
                Limit_P_Ext = 80 'mmH2O
            End If
            If IsUser("MELREMEX") Then
                If IS_CRC() Or IS_CRC_ECM() Then
                    Limit_P_Ext = 50 'mmH2O
                End If
            End If

            ' DecP's result is converted to Single before the comparison.
            Dim Val_single As Single = CSng(DecP(ExtPressVal.Text))

            ' Allows 0.1 of tolerance. With a limit of 120, 120.05 passes and 150 becomes "120".
            ' Setting Text raises this handler again with the corrected value.
            If Val_single > Limit_P_Ext + 0.1 Then
                MsgBox(lbl(idxExtPress).Text & ":  MAX = " & CStr(Limit_P_Ext) & " !")
                ExtPressVal.Text = Format(Limit_P_Ext, "0")
            ElseIf Val_single < 0 Then
                MsgBox(lbl(idxExtPress).Text & " < 0 !")
                ExtPressVal.Text = "0"
            End If

            AtChange(idxExtPress)

        End If
    End Sub
	''' <summary>
	''' Gives list items whose text, padded with " - ", is wider than the combo's client area less 4
	''' pixels a height of 40. This lets long descriptions use more room.
	''' </summary>
	Private Sub LST_MeasureItem(ByVal sender As Object, ByVal e As System.Windows.Forms.MeasureItemEventArgs)
        
		If sender.Tag = idxFanType Then
            Const maxRows As Short = 3
        End If

        If sender.Tag = idxResaMax Then
            Const maxRows As Short = 3
        End If
        If sender.Tag = idxSpeed Then
            Const maxRows As Short = 3
        End If

        Dim Largest As Short

		'find which combobox is the one requesting to be resized
		Dim cboTarget As MyComboBox = CType(sender, MyComboBox)
		'find out which string in the Items collection is the longest
        Dim lngText As String
        Dim objSize As New SizeF(0, 0)
        lngText = CStr(sender.Items(e.Index))
        Largest = cboTarget.ClientRectangle.Width
        'add extra characters, to compensate for rounding
        lngText &= " - "
        objSize = e.Graphics.MeasureString(lngText, cboTarget.Font)
		If objSize.Width > cboTarget.ClientRectangle.Width - 4 Then
			e.ItemHeight = 40
		Else
			e.ItemHeight = NumberOfInputs
		End If
		' Stores the measured height against this item's index on the combo.
		cboTarget.ItemHeight(CShort(e.Index)) = e.ItemHeight
	End Sub

End Class
