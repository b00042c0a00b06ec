' Collects operating data for two groups of rows in a dialog built from code: eighteen rows, each
' a caption, a value label and a third-column label, placed in four group boxes. One text box, t1,
' is moved over whichever value label is selected. Load fills the rows through FillData and
' LoadLs, turns the heading rows into full-width captions with OnlyOne, then lays out the frames
' and the form size in SizeOnTexts. Text typed in t1 is copied into the selected value label,
' whose TextChanged handler parses it into inp(ActualPos) through TakeOneVal and shows per-row and
' cross-row errors. Closing parses the rows again and, except after Escape, keeps the form open
' while any check message remains; GRow is the shared row cursor for all these steps, and
' CLICKSTOP blocks the handlers while code writes texts.
Option Explicit On
#Region "Imports Region"
Imports System.Windows.Forms
#End Region

Public Class AskOperData2
    ''' <summary>
    ''' Group boxes 1 to 4: SizeOnTexts puts row 0 in 1, the first group's rows in 2, the other rows
    ''' in 3 and the buttons in 4; element 0 is never created.
    ''' </summary>
    Private Frame1(4) As GroupBox
	''' <summary>
	''' Row captions for row indexes 0 to 17; each label's Tag holds its row index, which the shared
	''' click and text handlers read back.
	''' </summary>
	Private L1(17) As Label
	''' <summary>
	''' Value labels; the selected one is covered by t1 and receives its text.
	''' </summary>
	Private L2(17) As Label
	''' <summary>
	''' Third-column labels, filled from l3Txt or with "l/h".
	''' </summary>
	Private L3(17) As Label
	''' <summary>
	''' One error provider per row, for messages from OPERDATA_ChekOneVal, with the icon to the left
	''' of the value label.
	''' </summary>
	Private ErrProvd(17) As ErrorProvider
	''' <summary>
	''' A single provider for cross-row messages from ErrProvd2Message, with the icon to the right;
	''' it is cleared and rebuilt after each cross check.
	''' </summary>
	Private ErrProvd2 As ErrorProvider

	'--------------------------------------------------------------
	Private FirstRaffred As Short
	''' <summary>
	''' First and last row indexes of the two groups, found by FillData; they stay 0 when a group's
	''' heading index is 0. SizeOnTexts picks each row's frame from the first group's range and
	''' sizes the frames from the Last values.
	''' </summary>
	Private FirstRiscald As Short
	Private LastRaffred As Short
	Private LastRiscald As Short
	'--------------------------------------------------------------
	Private V_gap As Single
	''' <summary>
	''' Spacing in pixels between rows (V_gap) and between columns (H_gap), set to 6 and 8 on load.
	''' </summary>
	Private H_gap As Single
	''' <summary>
	''' -1 makes LABEL_CLICK, LABEL_TextChanged and t1_TextChanged return at once, and 0 lets them
	''' run; Load and ShowSel set it to -1 while they write texts themselves.
	''' </summary>
	Private CLICKSTOP As Short = -1 ' startup

	''' <summary>
	''' Last row index, used by layout and keyboard navigation; it is handed to
	''' Set_OPERDATA_IdxValues in FillData before anything reads it.
	''' </summary>
	Private gRows As Short

	''' <summary>
	''' Current row: the selected value row once loading is done, and the row that LoadLs, OnlyOne
	''' and ShowSel work on.
	''' </summary>
	Private GRow As Short
	''' <summary>
	''' Row selected before the current one; ShowSel clears its highlight and compares it with GRow
	''' to tell the direction of travel.
	''' </summary>
	Private pRow As Short

	Private Sub AskOperData_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Dim Idx As Short

		Me.SuspendLayout()

		CoilCalcMethod2.Visible = False
		CoilCalcMethod1.Visible = False

		FrameCoilCalcMethods.Visible = False

		' Every row starts hidden with a caption width of 321; later only the rows passed to
		' LoadLs become visible, and they copy row 0's widths.
		For Idx = 0 To 17
			L1(Idx).Visible = False
			L1(Idx).Width = 321
			L1(Idx).BackColor = System.Drawing.SystemColors.Control
			L2(Idx).Visible = False
			L3(Idx).Visible = False
			ErrProvd(Idx).Clear()
		Next Idx
		ErrProvd2.Clear()

		V_gap = 6
		H_gap = 8

		t1.Visible = False
		'-------------------------------------------------

		Call Clear_OPERDATA_IdxValues()
		Call PreSet_OPERDATA_IdxValues()
		'--------------------------------------------------------------------

		CLICKSTOP = -1

		' KeyPreview routes keys to the form's KeyDown and KeyPress even while t1 has focus.
		' PressedKey 31111 marks a user close that no button or key has claimed, which FormClosing
		' and _FormClosed both test for.
		Me.KeyPreview = True
		Parm.PressedKey = 31111

		L1(0).Top = V_gap
		L2(0).Top = V_gap
		L3(0).Top = V_gap

		' Row 0's geometry must be set before FillData, because LoadLs copies row 0's widths and
		' indents from L1(0).Left; with these values captions start at 16 + 8 = 24, value labels
		' at 24 + 321 + 8 = 353 and third-column labels at 353 + 113 + 8 = 474.
		L1(0).Left = 2 * H_gap
		L2(0).Left = L1(0).Left + L1(0).Width + H_gap
		L3(0).Left = L2(0).Left + L2(0).Width + H_gap

		Call FillData()

		' Heading rows lose their value and third-column labels and become as wide as the client
		' area; this runs after FillData because LoadLs would make those labels visible again.
		GRow = 0 : Call OnlyOne()
		GRow = idxRaffText : Call OnlyOne()
		If idxRAFFREDD > 0 Then GRow = idxRAFFREDD : Call OnlyOne()
		If idxRISCALD > 0 Then GRow = idxRISCALD : Call OnlyOne()

		'---------------------------------------------------
		Call SetFormIcon(Me)
		'------------------------------------------------------
		GRow = 2 : pRow = GRow
		' SizeOnTexts runs once all rows exist, because it stacks the rows and sizes the frames
		' and form from their final positions.
		Call SizeOnTexts()
		' Handlers are enabled only now, so the label texts set during FillData were neither
		' parsed nor checked.
		CLICKSTOP = 0
		Call ShowSel()
		' Focus ends on Cmd11 rather than on t1, which ShowSel had just focused.
		Cmd11.Select()

		Me.ResumeLayout()

	End Sub
	''' <summary>
	''' Places every row inside its frame, sets the tab order, then sizes the four frames and the
	''' form to fit.
	''' </summary>
	Private Sub SizeOnTexts()
		Dim idxFrame As Short
		Dim Wid As Single
		Dim TabIndex As Short
		Dim Idx As Short
		TabIndex = 0
		' Each heading row restarts at 2 * V_gap = 12 and every other row sits V_gap below the row
		' above, so the tops end up relative to the frame the row joins. Row 0 has to be one of
		' the heading indexes, since the else branch reads the row above. Only non-heading rows
		' get tab indexes, numbered from 0 in row order.
		For Idx = 0 To gRows
			If Idx = idxRaffText Then
				L1(Idx).Top = V_gap * 2
			ElseIf Idx = idxRAFFREDD Then 'label del Raffred
				L1(Idx).Top = V_gap * 2
			ElseIf Idx = idxRISCALD Then 'label del Risc
				L1(Idx).Top = V_gap * 2
			Else
				L1(Idx).Top = L1(Idx - 1).Top + L1(Idx - 1).Height + V_gap

				L2(Idx).TabIndex = TabIndex
				TabIndex = TabIndex + 1
			End If
			L2(Idx).Top = L1(Idx).Top
			L3(Idx).Top = L2(Idx).Top
		Next Idx
		Cmd11.TabIndex = TabIndex : TabIndex = TabIndex + 1
		Cmd12.TabIndex = TabIndex : TabIndex = TabIndex + 1
		Cmd14.TabIndex = TabIndex : TabIndex = TabIndex + 1

		' Row 0 goes to frame 1, rows from FirstRaffred to LastRaffred go to frame 2 and the rest
		' to frame 3; with no first group both bounds are 0, so every row after row 0 lands in
		' frame 3.
		For Idx = 0 To gRows
			If Idx = 0 Then
				idxFrame = 1
			ElseIf Idx >= FirstRaffred And Idx <= LastRaffred Then
				idxFrame = 2
			Else
				idxFrame = 3
			End If
			L1(Idx).Parent = Frame1(idxFrame)
			L2(Idx).Parent = Frame1(idxFrame)
			L3(Idx).Parent = Frame1(idxFrame)
		Next Idx

		' The frame width comes from the last row's three labels plus seven gaps, e.g. 321 + 113 +
		' 73 + 56 = 563 with the default label widths.
		Wid = L1(gRows).Width + L2(gRows).Width + L3(gRows).Width + 7 * H_gap
		For Idx = 1 To 4
			Frame1(Idx).Left = H_gap
			Frame1(Idx).Width = Wid
		Next Idx
		'
		'------------------------------------------------------------
		Frame1(1).Top = V_gap
		Frame1(1).Height = L1(idxRaffText).Top + L1(idxRaffText).Height + V_gap
		'------------------------------------------------------------
		Frame1(2).Visible = True
		Frame1(3).Visible = True

		' From here TabIndex is reused as the number of the frame that the next frame is stacked
		' under, so the frames below follow the last one that was shown.
		If idxRAFFREDD <= 0 Then
			Frame1(2).Visible = False
			TabIndex = 1
		Else
			Frame1(2).Top = Frame1(1).Top + Frame1(1).Height
			' Frame heights use the group's last row, whose top is already relative to the frame.
			Frame1(2).Height = L1(LastRaffred).Top + L1(LastRaffred).Height + V_gap
			TabIndex = 2
		End If
		If idxRISCALD <= 0 Then
			Frame1(3).Visible = False
			TabIndex = 2
		Else
			Frame1(3).Top = Frame1(TabIndex).Top + Frame1(TabIndex).Height
			Frame1(3).Height = L1(LastRiscald).Top + L1(LastRiscald).Height + V_gap
			TabIndex = 3
		End If
		Frame1(4).Top = Frame1(TabIndex).Top + Frame1(TabIndex).Height
		Frame1(4).Height = Cmd11.Height + V_gap * 2
		' The border and title sizes are added to the content size, so the client area holds the
		' frames plus a margin.
		Me.Width = (Wid + (Me.Width - Me.ClientRectangle.Width) + 2 * H_gap)
		Me.Height = (Frame1(4).Top + Frame1(4).Height) + (Me.Height - Me.ClientRectangle.Height) + V_gap
		'----------------------------------------------------------------------
		Cmd11.Parent = Frame1(4) : Cmd12.Parent = Frame1(4) : Cmd14.Parent = Frame1(4)
		' The buttons sit right-aligned in frame 4, Cmd11 rightmost with Cmd12 and then Cmd14 to
		' its left, H_gap apart; with a width of 563, Cmd11.Left is 563 - 8 - Cmd11.Width.
		Cmd11.Top = 1.75 * V_gap : Cmd14.Top = Cmd11.Top : Cmd12.Top = Cmd11.Top
		Cmd11.Left = Wid - H_gap - Cmd11.Width : Cmd12.Left = Cmd11.Left - Cmd12.Width - H_gap : Cmd14.Left = Cmd12.Left - Cmd14.Width - H_gap
		'----------------------------------------------------------------------
		FrameCoilCalcMethods.Parent = Frame1(4)
		FrameCoilCalcMethods.Top = Cmd11.Top : FrameCoilCalcMethods.Left = H_gap
		'----------------------------------------------------------------------
		L1(idxRaffText).Left = H_gap : L1(idxRaffText).Width = Me.ClientRectangle.Width - 4 * H_gap
		If idxRAFFREDD > 0 Then L1(idxRAFFREDD).Left = H_gap : L1(idxRAFFREDD).Width = Me.ClientRectangle.Width - 4 * H_gap
		If idxRISCALD > 0 Then L1(idxRISCALD).Left = H_gap : L1(idxRISCALD).Width = Me.ClientRectangle.Width - 4 * H_gap
	End Sub

	Private Sub Cmd14_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Cmd14.Click
		' Asks before leaving, with No as the default. Setting PressedKey to 4 before Close makes
		' FormClosing skip its own exit question and keeps _FormClosed from calling ExitProg;
		' FormClosing still parses and checks the values.
		If MsgBox("EXIT?", MsgBoxStyle.Critical + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2) = MsgBoxResult.Yes Then
			Parm.PressedKey = 4
			Me.Close()
			Call ExitProg()
		End If
	End Sub

	Public Sub New()
		MyBase.New()

		' This call is required by the Windows Form Designer.
		Call InitializeComponent()

		Me.SuspendLayout()

		Dim Idx As Short
		For Idx = 1 To 4
			Frame1(Idx) = New GroupBox
			Me.Controls.Add(Frame1(Idx))
			Frame1(Idx).BackColor = System.Drawing.SystemColors.Control
			Frame1(Idx).ForeColor = System.Drawing.SystemColors.ControlText
			Frame1(Idx).Name = "Frame1" & CStr(Idx)
			Frame1(Idx).Tag = Idx
			Frame1(Idx).Padding = New Padding(0)
			Frame1(Idx).TabStop = False
		Next Idx

		' Each label carries its row index in Tag, the only link the shared handlers have back to
		' the row; all three labels of a row share LABEL_CLICK, and only value labels raise
		' LABEL_TextChanged.
		For Idx = 0 To 17
			L1(Idx) = New Label
			Me.Controls.Add(L1(Idx))
			L1(Idx).Font = New System.Drawing.Font("Microsoft Sans Serif", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
			L1(Idx).ForeColor = System.Drawing.SystemColors.ControlText
			L1(Idx).Size = New System.Drawing.Size(321, 25)
			L1(Idx).Name = "L1" & CStr(Idx)
			L1(Idx).Tag = Idx
			AddHandler L1(Idx).Click, AddressOf Me.LABEL_CLICK

			L2(Idx) = New Label
			Me.Controls.Add(L2(Idx))
			L2(Idx).BackColor = System.Drawing.Color.White
			L2(Idx).BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
			L2(Idx).Font = New System.Drawing.Font("Microsoft Sans Serif", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
			L2(Idx).ForeColor = System.Drawing.SystemColors.ControlText
			L2(Idx).Name = "L2" & CStr(Idx)
			L2(Idx).Tag = Idx
			L2(Idx).Size = New System.Drawing.Size(113, 25)
			AddHandler L2(Idx).Click, AddressOf Me.LABEL_CLICK
			AddHandler L2(Idx).TextChanged, AddressOf Me.LABEL_TextChanged
			L3(Idx) = New Label
			Me.Controls.Add(L3(Idx))
			L3(Idx).BackColor = System.Drawing.SystemColors.Control
			L3(Idx).Font = New System.Drawing.Font("Microsoft Sans Serif", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
			L3(Idx).ForeColor = System.Drawing.SystemColors.ControlText
			L3(Idx).Name = "L3" & CStr(Idx)
			L3(Idx).Tag = Idx
			L3(Idx).Size = New System.Drawing.Size(73, 27)
			AddHandler L3(Idx).Click, AddressOf Me.LABEL_CLICK

			ErrProvd(Idx) = New ErrorProvider
			ErrProvd(Idx).ContainerControl = Me

			ErrProvd2 = New ErrorProvider
			ErrProvd2.ContainerControl = Me
		Next Idx

		Me.ResumeLayout()
	End Sub

	''' <summary>
	''' Parses one value label into the matching field of inp(ActualPos). The text goes through
	''' Utils.DecPoint and then Val, which reads the leading number and gives 0 for empty or
	''' non-numeric text. The first matching index wins and the method exits; an index that matches
	''' no field, such as a heading row, changes nothing.
	''' </summary>
	Private Sub TakeOneVal(ByVal index As Integer)
		If index = idxRaffTS Then inp(ActualPos).Raff.TS = Val(Utils.DecPoint(L2(idxRaffTS).Text)) : Exit Sub
		If index = idxUR1 Then inp(ActualPos).UR1 = Val(Utils.DecPoint(L2(idxUR1).Text)) : Exit Sub
		If index = idxTH Then inp(ActualPos).TH = Val(Utils.DecPoint(L2(idxTH).Text)) : Exit Sub

		If index = idxRaffTE Then inp(ActualPos).Raff.TE = Val(Utils.DecPoint(L2(idxRaffTE).Text)) : Exit Sub
		If index = idxRaffITU Then inp(ActualPos).Raff.ITU = Val(Utils.DecPoint(L2(idxRaffITU).Text)) : Exit Sub
		'========================================================================================================
		If index = idxRiscTS Then inp(ActualPos).Risc.TS = Val(Utils.DecPoint(L2(idxRiscTS).Text)) : Exit Sub
		If index = idxRiscTE Then inp(ActualPos).Risc.TE = Val(Utils.DecPoint(L2(idxRiscTE).Text)) : Exit Sub
		If index = idxRiscITU Then inp(ActualPos).Risc.ITU = Val(Utils.DecPoint(L2(idxRiscITU).Text)) : Exit Sub

		' The typed value goes to PRI and PR is derived from it, e.g. 100 gives 86; PS follows the
		' same rule from PSI below.
		If index = idxRaffPR Then
			inp(ActualPos).Raff.PRI = Val(Utils.DecPoint(L2(idxRaffPR).Text))
			inp(ActualPos).Raff.PR = inp(ActualPos).Raff.PRI * 0.86
			Exit Sub
		End If
		If index = idxRaffPS Then
			inp(ActualPos).Raff.PSI = Val(Utils.DecPoint(L2(idxRaffPS).Text))
			inp(ActualPos).Raff.PS = inp(ActualPos).Raff.PSI * 0.86
			Exit Sub
		End If

		' Both groups write the same m3h and dBA fields, so in the 1-to-17 loop of FormClosing the
		' later of the two rows sets the final value.
		If index = idxRaffM3h Then inp(ActualPos).m3h = Val(Utils.DecPoint(L2(idxRaffM3h).Text)) : Exit Sub
		If index = idxRaffDbA Then inp(ActualPos).dBA = Val(Utils.DecPoint(L2(idxRaffDbA).Text)) : Exit Sub
		' With Qw_lh the typed value is IQW and IQWI is one 3600th of it (7200 gives 2); otherwise
		' the typed value is IQWI and IQW is 3600 times it.
		If index = idxRaffIQW Then
			If Qw_lh Then
				inp(ActualPos).Raff.IQW = Val(Utils.DecPoint(L2(idxRaffIQW).Text))
				inp(ActualPos).Raff.IQWI = inp(ActualPos).Raff.IQW / 3600
			Else
				inp(ActualPos).Raff.IQWI = Val(Utils.DecPoint(L2(idxRaffIQW).Text))
				inp(ActualPos).Raff.IQW = inp(ActualPos).Raff.IQWI * 3600
			End If
			Exit Sub
		End If
		If index = idxRaffIDPW Then
			inp(ActualPos).Raff.IDPWI = Val(Utils.DecPoint(L2(idxRaffIDPW).Text))
			' IDPW is the typed value divided by 9.81, e.g. 19.62 gives 2.
			inp(ActualPos).Raff.IDPW = inp(ActualPos).Raff.IDPWI / 9.81
			Exit Sub
		End If
		'========================================================================================================

		If index = idxRiscPS Then
			' Second-group fields follow the same conversions as the first group's.
			inp(ActualPos).Risc.PSI = Val(Utils.DecPoint(L2(idxRiscPS).Text))
			inp(ActualPos).Risc.PS = inp(ActualPos).Risc.PSI * 0.86
			Exit Sub
		End If
		If index = idxRiscM3h Then inp(ActualPos).m3h = Val(Utils.DecPoint(L2(idxRiscM3h).Text)) : Exit Sub
		If index = idxRiscDbA Then inp(ActualPos).dBA = Val(Utils.DecPoint(L2(idxRiscDbA).Text)) : Exit Sub
		If index = idxRiscIQW Then
			If Qw_lh Then
				inp(ActualPos).Risc.IQW = Val(Utils.DecPoint(L2(idxRiscIQW).Text))
				inp(ActualPos).Risc.IQWI = inp(ActualPos).Risc.IQW / 3600
			Else
				inp(ActualPos).Risc.IQWI = Val(Utils.DecPoint(L2(idxRiscIQW).Text))
				inp(ActualPos).Risc.IQW = inp(ActualPos).Risc.IQWI * 3600
			End If
			Exit Sub
		End If
		If index = idxRiscIDPW Then
			inp(ActualPos).Risc.IDPWI = Val(Utils.DecPoint(L2(idxRiscIDPW).Text))
			inp(ActualPos).Risc.IDPW = inp(ActualPos).Risc.IDPWI / 9.81
			Exit Sub
		End If
		'========================================================================================================
	End Sub

	Private Sub FillData()
		' Rows come in a fixed order. TextIdx steps through l1Txt even when an index is 0
		' (row absent), so each text stays with its row.
		Call ReadOPERDATAstrings()

		' gRows is handed in here and afterwards serves as the last row index for layout and
		' navigation.
		Call Set_OPERDATA_IdxValues(gRows)

		FirstRaffred = 0
		FirstRiscald = 0
		LastRaffred = 0
		LastRiscald = 0
        GRow = 0
        Dim Tpos As Short
        Dim TextIdx As Short
        TextIdx = 0 : L1(GRow).Visible = True
		TextIdx = TextIdx + 1 : Tpos = idxRaffText : GRow = Tpos
		' The idxRaffText caption gets RaffText appended, and L1Msg keeps the same text per row
		' index; this row is not passed to LoadLs, so its value labels stay hidden.
		L1(GRow).Text = l1Txt(TextIdx) & "  " & RaffText
		L1Msg(Tpos) = l1Txt(TextIdx) & "  " & RaffText
		TextIdx = TextIdx + 1 : Tpos = idxRAFFREDD
		If Tpos <> 0 Then
			GRow = Tpos : Call LoadLs()
			L1(GRow).Text = l1Txt(TextIdx) : L1Msg(Tpos) = l1Txt(TextIdx)
		End If
		' GRow equals idxRAFFREDD here when that row exists, so FirstRaffred is the first group's
		' heading row.
		If idxRAFFREDD > 0 Then FirstRaffred = GRow
		TextIdx = TextIdx + 1 : Tpos = idxRaffPR
		If Tpos <> 0 Then
			GRow = Tpos : Call LoadLs()
			L1(GRow).Text = l1Txt(TextIdx) : L1Msg(Tpos) = l1Txt(TextIdx)
		End If
		TextIdx = TextIdx + 1 : Tpos = idxRaffPS
		If Tpos <> 0 Then
			GRow = Tpos : Call LoadLs()
			L1(GRow).Text = l1Txt(TextIdx) : L1Msg(Tpos) = l1Txt(TextIdx)
		End If
		TextIdx = TextIdx + 1 : Tpos = idxRaffM3h
		If Tpos <> 0 Then
			GRow = Tpos : Call LoadLs()
			L1(GRow).Text = l1Txt(TextIdx) : L1Msg(Tpos) = l1Txt(TextIdx)
		End If
		TextIdx = TextIdx + 1 : Tpos = idxRaffDbA
		If Tpos <> 0 Then
			GRow = Tpos : Call LoadLs()
			L1(GRow).Text = l1Txt(TextIdx) : L1Msg(Tpos) = l1Txt(TextIdx)
		End If

		TextIdx = TextIdx + 1 : Tpos = idxRaffTS
		If Tpos <> 0 Then
			GRow = Tpos : Call LoadLs()
			L1(GRow).Text = l1Txt(TextIdx) : L1Msg(Tpos) = l1Txt(TextIdx)
		End If
		TextIdx = TextIdx + 1 : Tpos = idxUR1
		If Tpos <> 0 Then
			GRow = Tpos : Call LoadLs()
			L1(GRow).Text = l1Txt(TextIdx) : L1Msg(Tpos) = l1Txt(TextIdx)
		End If
		TextIdx = TextIdx + 1 : Tpos = idxTH
		If Tpos <> 0 Then
			GRow = Tpos : Call LoadLs()
			L1(GRow).Text = l1Txt(TextIdx) : L1Msg(Tpos) = l1Txt(TextIdx)
		End If
		TextIdx = TextIdx + 1 : Tpos = idxRaffTE
		If Tpos <> 0 Then
			GRow = Tpos : Call LoadLs()
			L1(GRow).Text = l1Txt(TextIdx) : L1Msg(Tpos) = l1Txt(TextIdx)
		End If
		TextIdx = TextIdx + 1 : Tpos = idxRaffITU
		If Tpos <> 0 Then
			GRow = Tpos : Call LoadLs()
			L1(GRow).Text = l1Txt(TextIdx) : L1Msg(Tpos) = l1Txt(TextIdx)
		End If
		TextIdx = TextIdx + 1 : Tpos = idxRaffIQW
		If Tpos <> 0 Then
			GRow = Tpos : Call LoadLs()
			L1(GRow).Text = l1Txt(TextIdx) : L1Msg(Tpos) = l1Txt(TextIdx)
		End If
		TextIdx = TextIdx + 1 : Tpos = idxRaffIDPW
		If Tpos <> 0 Then
			GRow = Tpos : Call LoadLs()
			L1(GRow).Text = l1Txt(TextIdx) : L1Msg(Tpos) = l1Txt(TextIdx)
		End If
		' GRow still holds the last row that existed, so LastRaffred is the highest present
		' first-group row; if idxRaffIDPW is 0 it becomes idxRaffIQW, and so on back.
		If idxRAFFREDD > 0 Then LastRaffred = GRow

		TextIdx = TextIdx + 1 : Tpos = idxRISCALD
		If Tpos <> 0 Then
			GRow = Tpos : Call LoadLs()
			L1(GRow).Text = l1Txt(TextIdx) : L1Msg(Tpos) = l1Txt(TextIdx)
		End If
		If idxRISCALD > 0 Then FirstRiscald = GRow
		TextIdx = TextIdx + 1 : Tpos = idxRiscPS
		If Tpos <> 0 Then
			GRow = Tpos : Call LoadLs()
			L1(GRow).Text = l1Txt(TextIdx) : L1Msg(Tpos) = l1Txt(TextIdx)
		End If
		TextIdx = TextIdx + 1 : Tpos = idxRiscM3h
		If Tpos <> 0 Then
			GRow = Tpos : Call LoadLs()
			L1(GRow).Text = l1Txt(TextIdx) : L1Msg(Tpos) = l1Txt(TextIdx)
		End If
		TextIdx = TextIdx + 1 : Tpos = idxRiscDbA
		If Tpos <> 0 Then
			GRow = Tpos : Call LoadLs()
			L1(GRow).Text = l1Txt(TextIdx) : L1Msg(Tpos) = l1Txt(TextIdx)
		End If

		TextIdx = TextIdx + 1 : Tpos = idxRiscTS
		If Tpos <> 0 Then
			GRow = Tpos : Call LoadLs()
			L1(GRow).Text = l1Txt(TextIdx) : L1Msg(Tpos) = l1Txt(TextIdx)
		End If
		TextIdx = TextIdx + 1 : Tpos = idxRiscTE
		If Tpos <> 0 Then
			GRow = Tpos : Call LoadLs()
			L1(GRow).Text = l1Txt(TextIdx) : L1Msg(Tpos) = l1Txt(TextIdx)
		End If
		TextIdx = TextIdx + 1 : Tpos = idxRiscITU
		If Tpos <> 0 Then
			GRow = Tpos : Call LoadLs()
			L1(GRow).Text = l1Txt(TextIdx) : L1Msg(Tpos) = l1Txt(TextIdx)
		End If
		TextIdx = TextIdx + 1 : Tpos = idxRiscIQW
		If Tpos <> 0 Then
			GRow = Tpos : Call LoadLs()
			L1(GRow).Text = l1Txt(TextIdx) : L1Msg(Tpos) = l1Txt(TextIdx)
		End If
		TextIdx = TextIdx + 1 : Tpos = idxRiscIDPW
		If Tpos <> 0 Then
			GRow = Tpos : Call LoadLs()
			L1(GRow).Text = l1Txt(TextIdx) : L1Msg(Tpos) = l1Txt(TextIdx)
		End If
		If idxRISCALD > 0 Then LastRiscald = GRow
		'-------------------------------------------------------------------------

		TextIdx = 0

		' Third-column texts use their own counter starting at 1 and leave out the heading rows,
		' so l3Txt(1) belongs to idxRaffPR.
		TextIdx = TextIdx + 1
		If idxRaffPR <> 0 Then L3(idxRaffPR).Text = l3Txt(TextIdx)
		TextIdx = TextIdx + 1
		If idxRaffPS <> 0 Then L3(idxRaffPS).Text = l3Txt(TextIdx)
		TextIdx = TextIdx + 1
		If idxRaffM3h <> 0 Then L3(idxRaffM3h).Text = l3Txt(TextIdx)
		TextIdx = TextIdx + 1
		If idxRaffDbA <> 0 Then L3(idxRaffDbA).Text = l3Txt(TextIdx)
		TextIdx = TextIdx + 1
		If idxRaffTS <> 0 Then L3(idxRaffTS).Text = l3Txt(TextIdx)
		TextIdx = TextIdx + 1
		If idxUR1 <> 0 Then L3(idxUR1).Text = l3Txt(TextIdx)
		TextIdx = TextIdx + 1
		If idxTH <> 0 Then L3(idxTH).Text = l3Txt(TextIdx)
		TextIdx = TextIdx + 1
		If idxRaffTE <> 0 Then L3(idxRaffTE).Text = l3Txt(TextIdx)
		TextIdx = TextIdx + 1
		If idxRaffITU <> 0 Then L3(idxRaffITU).Text = l3Txt(TextIdx)
		'========================================================================================================
		If Qw_lh Then
			TextIdx = TextIdx + 1
			If idxRaffIQW <> 0 Then L3(idxRaffIQW).Text = "l/h"
		Else
			TextIdx = TextIdx + 1
			If idxRaffIQW <> 0 Then L3(idxRaffIQW).Text = l3Txt(TextIdx)
		End If
		TextIdx = TextIdx + 1
		If idxRaffIDPW <> 0 Then L3(idxRaffIDPW).Text = l3Txt(TextIdx)
		'========================================================================================================
		TextIdx = TextIdx + 1
		If idxRiscPS <> 0 Then L3(idxRiscPS).Text = l3Txt(TextIdx)
		TextIdx = TextIdx + 1
		If idxRiscM3h <> 0 Then L3(idxRiscM3h).Text = l3Txt(TextIdx)
		TextIdx = TextIdx + 1
		If idxRiscDbA <> 0 Then L3(idxRiscDbA).Text = l3Txt(TextIdx)
		TextIdx = TextIdx + 1
		If idxRiscTS <> 0 Then L3(idxRiscTS).Text = l3Txt(TextIdx)
		TextIdx = TextIdx + 1
		If idxRiscTE <> 0 Then L3(idxRiscTE).Text = l3Txt(TextIdx)
		TextIdx = TextIdx + 1
		If idxRiscITU <> 0 Then L3(idxRiscITU).Text = l3Txt(TextIdx)
		'========================================================================================================
		If Qw_lh Then
			TextIdx = TextIdx + 1
			If idxRiscIQW <> 0 Then L3(idxRiscIQW).Text = "l/h"

		Else
			TextIdx = TextIdx + 1
			If idxRiscIQW <> 0 Then L3(idxRiscIQW).Text = l3Txt(TextIdx)
		End If
		TextIdx = TextIdx + 1
		If idxRiscIDPW <> 0 Then L3(idxRiscIDPW).Text = l3Txt(TextIdx)

		Call Set_OPERDATA_NumericFields()
		'======================================================================================
		TextIdx = 0
		' Value labels are filled from l2Txt in the same row order as l3Txt; CLICKSTOP is -1
		' during load, so these changes are not parsed or checked.
		TextIdx = TextIdx + 1
		If idxRaffPR <> 0 Then L2(idxRaffPR).Text = l2Txt(TextIdx)
		TextIdx = TextIdx + 1
		If idxRaffPS <> 0 Then L2(idxRaffPS).Text = l2Txt(TextIdx)
		TextIdx = TextIdx + 1
		If idxRaffM3h <> 0 Then L2(idxRaffM3h).Text = l2Txt(TextIdx)
		TextIdx = TextIdx + 1
		If idxRaffDbA <> 0 Then L2(idxRaffDbA).Text = l2Txt(TextIdx)
		TextIdx = TextIdx + 1
		If idxRaffTS <> 0 Then L2(idxRaffTS).Text = l2Txt(TextIdx)
		TextIdx = TextIdx + 1
		If idxUR1 <> 0 Then L2(idxUR1).Text = l2Txt(TextIdx)
		TextIdx = TextIdx + 1
		If idxTH <> 0 Then L2(idxTH).Text = l2Txt(TextIdx)
		TextIdx = TextIdx + 1
		If idxRaffTE <> 0 Then L2(idxRaffTE).Text = l2Txt(TextIdx)
		TextIdx = TextIdx + 1
		If idxRaffITU <> 0 Then L2(idxRaffITU).Text = l2Txt(TextIdx)
		TextIdx = TextIdx + 1
		If idxRaffIQW <> 0 Then L2(idxRaffIQW).Text = l2Txt(TextIdx)
		TextIdx = TextIdx + 1
		If idxRaffIDPW <> 0 Then L2(idxRaffIDPW).Text = l2Txt(TextIdx)
		TextIdx = TextIdx + 1
		If idxRiscPS <> 0 Then L2(idxRiscPS).Text = l2Txt(TextIdx)
		TextIdx = TextIdx + 1
		If idxRiscM3h <> 0 Then L2(idxRiscM3h).Text = l2Txt(TextIdx)
		TextIdx = TextIdx + 1
		If idxRiscDbA <> 0 Then L2(idxRiscDbA).Text = l2Txt(TextIdx)
		TextIdx = TextIdx + 1
		If idxRiscTS <> 0 Then L2(idxRiscTS).Text = l2Txt(TextIdx)
		TextIdx = TextIdx + 1
		If idxRiscTE <> 0 Then L2(idxRiscTE).Text = l2Txt(TextIdx)
		TextIdx = TextIdx + 1
		If idxRiscITU <> 0 Then L2(idxRiscITU).Text = l2Txt(TextIdx)
		TextIdx = TextIdx + 1
		If idxRiscIQW <> 0 Then L2(idxRiscIQW).Text = l2Txt(TextIdx)
		TextIdx = TextIdx + 1
		If idxRiscIDPW <> 0 Then L2(idxRiscIDPW).Text = l2Txt(TextIdx)

		' These factors stay 1 unless UniMis is nonzero; then they take the same constants
		' TakeOneVal applies (3600, 9.81 and 0.86).
		F860 = 1.0#
		F10 = 1.0#
		F3600 = 1.0#
		If UniMis <> 0 Then F3600 = 3600.0# : F10 = 9.81 : F860 = 0.86

	End Sub

	''' <summary>
	''' Shows row GRow's three labels and lines them up with row 0: same widths, the caption
	''' indented H_gap from row 0's, and each following label H_gap to the right of the one before.
	''' The top taken from row GRow - 1 is provisional, because SizeOnTexts recalculates every row's
	''' top.
	''' </summary>
	Private Sub LoadLs()
		L1(GRow).Visible = True

		L1(GRow).Width = L1(0).Width
		L1(GRow).Left = L1(0).Left + H_gap
		L1(GRow).Top = L1(GRow - 1).Top + L1(GRow - 1).Height + V_gap

		L2(GRow).Visible = True
		L2(GRow).Width = L2(0).Width
		L2(GRow).Left = L1(GRow).Left + L1(GRow).Width + H_gap
		L2(GRow).Top = L1(GRow).Top

		L3(GRow).Visible = True
		L3(GRow).Width = L3(0).Width
		L3(GRow).Left = L2(GRow).Left + L2(GRow).Width + H_gap
		L3(GRow).Top = L2(GRow).Top

	End Sub

	Private Sub _FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		' A user close that no button or key has claimed reaches this point only after FormClosing
		' got a Yes, so the program is ended.
		If e.CloseReason = CloseReason.UserClosing And Parm.PressedKey = 31111 Then
			ExitProg()
		End If
	End Sub

	Private Sub AskOperData_FormClosing(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
		Dim Idx As Integer
		Dim err_message As String
		Dim Ms As String

        ' A user close with PressedKey still 31111 only asks the exit question; values are neither
        ' parsed nor checked.
        If e.CloseReason = CloseReason.UserClosing And Parm.PressedKey = 31111 Then
            If MsgBox("EXIT?", MsgBoxStyle.Critical + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2) <> MsgBoxResult.Yes Then e.Cancel = True
            Exit Sub
        End If

        err_message = "" : Ms = ""
		'-----------------------------------------------
		For Idx = 1 To 17
			' Rows 1 to 17 are parsed into inp(ActualPos) even on Escape, before the checks are
			' run or skipped.
			Call TakeOneVal(Idx)
		Next Idx

		' PressedKey 10 comes from Escape; any other key or button runs the checks first.
		If Parm.PressedKey <> 10 Then

            For Idx = 1 To 17
                ' Each row is checked from its caption and its value joined with "=".
                ErrProvdMessage(Idx) = OPERDATA_ChekOneVal(Idx, L1(Idx).Text & "=" & L2(Idx).Text)
            Next Idx
            ' The cross checks run after the per-row checks, and their results are read back from
            ' ErrProvd2Message.
            Call OPERDATACheckCrossVals()

            ErrProvd2.Clear()

            For Idx = 1 To 17
                ' Per-row messages appear to the left of the value label and cross messages to the
                ' right, and both are collected into err_message, one per line.
                Ms = ErrProvdMessage(Idx)
                If Ms = "" Then
                    ErrProvd(Idx).Clear()
                Else
                    ErrProvd(Idx).SetIconAlignment(L2(Idx), System.Windows.Forms.ErrorIconAlignment.MiddleLeft)
                    ErrProvd(Idx).SetError(L2(Idx), Ms)
                    err_message = err_message + Ms + vbCr
                End If
                Ms = ErrProvd2Message(Idx)

                If Not (Ms = "") Then _
                    ErrProvd2.SetIconAlignment(L2(Idx), System.Windows.Forms.ErrorIconAlignment.MiddleRight) : _
                    ErrProvd2.SetError(L2(Idx), Ms) : _
                    err_message = err_message + Ms + vbCr

            Next Idx

			' When IsDLL_TEST is set, the icons still show but the form closes without the message
			' box.
			If Not IsDLL_TEST Then
				If err_message <> "" Then
					MsgBox(err_message)
					e.Cancel = True

				End If
			End If
		End If

	End Sub

	Private Sub LABEL_CLICK(ByVal sender As Object, ByVal e As System.EventArgs)
		' Clicking any label of a row selects that row; rows 0 and 1 are ignored, and ShowSel
		' steps over the heading rows.
		If CLICKSTOP <> 0 Then Exit Sub
		Dim Idx As Integer
		Idx = CType(sender, Label).Tag

		If Idx > 1 Then
			GRow = Idx
			Call ShowSel()
		End If
	End Sub


    ''' <summary>
    ''' The two buttons differ only in the step code they pass to SetReqNextStep: 1 here and 2 for
    ''' Cmd12.
    ''' </summary>
    Private Sub Cmd11_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Cmd11.Click
        Call SetReqNextStep(1, Me)

    End Sub

	Private Sub Cmd12_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Cmd12.Click
        Call SetReqNextStep(2, Me)
    End Sub

	Private Sub LABEL_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
		' Runs when t1's text is copied into a value label: it parses that row, shows or clears
		' its own error, then reruns the cross checks. The cross icons are cleared and rebuilt for
		' all 17 rows each time, because a change in one row can add or remove messages on other
		' rows.
		If CLICKSTOP <> 0 Then Exit Sub
		Dim idx As Integer
		Dim ms As String
        Dim ll As Label
        ll = sender

        idx = ll.Tag
        Call TakeOneVal(idx)
        ms = OPERDATA_ChekOneVal(idx, L1(idx).Text & "=" & L2(idx).Text)

        If ms = "" Then
            ErrProvd(idx).Clear()
        Else
            ErrProvd(idx).SetIconAlignment(ll, System.Windows.Forms.ErrorIconAlignment.MiddleLeft)

            ErrProvd(idx).SetError(ll, ms)


        End If
        Call OPERDATACheckCrossVals()


        ErrProvd2.Clear()
		For idx = 1 To 17
			ms = ErrProvd2Message(idx)
            If Not (ms = "") Then

                ErrProvd2.SetIconAlignment(L2(idx), System.Windows.Forms.ErrorIconAlignment.MiddleRight)
                ErrProvd2.SetError(L2(idx), ms)
            End If
		Next idx

	End Sub

	''' <summary>
	''' Turns row GRow into a heading: the value and third-column labels are hidden and the caption
	''' is as wide as the client area.
	''' </summary>
	Private Sub OnlyOne()
		L2(GRow).Visible = False
		L3(GRow).Visible = False
		L1(GRow).Width = Me.ClientRectangle.Width
	End Sub


	Private Sub t1_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles t1.TextChanged
		' Mirrors each edit into the selected value label, which sets off LABEL_TextChanged. It is
		' skipped while ShowSel loads t1 from that label, so loading never writes back; errors
		' raised during the copy, including errors in the handlers it sets off, are passed over.
		If CLICKSTOP <> 0 Then Exit Sub
		On Error Resume Next

		L2(GRow).Text = t1.Text
	End Sub

	Private Sub T1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles t1.Enter
		' Selects the whole text on entry, so typing replaces the value.
		t1.SelectionStart = 0 : t1.SelectionLength = Len(t1.Text)
	End Sub

	Private Sub AskOperData_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000

		' Key code 16 is the Shift key pressed alone and is ignored, so Shift+Tab arrives as one
		' key.
		If KeyCode = 16 Then
			Exit Sub
		Else
			' Enter closes with PressedKey 4, so FormClosing runs the checks and may keep the form
			' open.
			If KeyCode = 13 Then
				Parm.PressedKey = 4
				Me.Close()
				Exit Sub
			End If

			' Escape sets PressedKey 10, so FormClosing parses the values but skips the checks.
			If KeyCode = 27 Then eventArgs.Handled = True : Parm.PressedKey = 10 : Me.Close() : Exit Sub

			' Down or Tab moves to the next row and wraps from gRows to row 2; Up or Shift+Tab
			' moves back and wraps from 2 to gRows. With gRows 17, Down on row 17 selects row 2,
			' so the keys' own arithmetic keeps the target between 2 and gRows.
			If KeyCode = System.Windows.Forms.Keys.Down Or (KeyCode = System.Windows.Forms.Keys.Tab And Not eventArgs.Shift) Then

				eventArgs.Handled = True
				eventArgs.SuppressKeyPress = True
				If GRow < gRows Then GRow = GRow + 1 : Call ShowSel() Else GRow = 2 : Call ShowSel()
			ElseIf KeyCode = System.Windows.Forms.Keys.Up Or (KeyCode = System.Windows.Forms.Keys.Tab And eventArgs.Shift) Then

				eventArgs.SuppressKeyPress = True
				eventArgs.Handled = True

				If GRow > 2 Then GRow = GRow - 1 : Call ShowSel() Else GRow = gRows : Call ShowSel()
			End If
		End If
	End Sub

	Private Sub AskOperData_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
		' A Tab character becomes 0 and is marked handled, so it never reaches t1 as text; the row
		' move itself happens in KeyDown.
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 9 Then KeyAscii = 0
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then eventArgs.Handled = True
	End Sub
	''' <summary>
	''' Moves the edit box t1 onto row GRow's value label and highlights that row's caption.
	''' </summary>
	Private Sub ShowSel()
		CLICKSTOP = -1
		' A heading row is stepped over in the direction of travel: coming from a smaller row it
		' moves one down, and from a larger row one up. For example, pRow 5 and GRow 6 =
		' idxRISCALD gives row 7.
		If GRow = idxRAFFREDD Or GRow = idxRISCALD Then
			If pRow < GRow Then GRow = GRow + 1
			If pRow > GRow Then GRow = GRow - 1
		End If
		t1.Visible = True
		' Unless Utils.IsUser matches the named user, the previous caption goes back to the form
		' colour and the new one gets the highlight colour.
		If Not Utils.IsUser("CYRODOR") Then
			L1(pRow).BackColor = BackColor
			L1(GRow).BackColor = System.Drawing.ColorTranslator.FromOle(16773360)
		End If
		' t1 joins the value label's frame, so the label's frame-relative bounds place it exactly
		' over the label.
		t1.Parent = L2(GRow).Parent
		t1.SetBounds(L2(GRow).Left, L2(GRow).Top, L2(GRow).Width, L2(GRow).Height)
		t1.MaxLength = 11
		t1.Text = L2(GRow).Text : t1.BringToFront() : t1.Focus() : t1.SelectAll()
		' pRow is updated last, so the next call can clear this highlight and compare directions.
		CLICKSTOP = 0 : pRow = GRow
	End Sub

	''' <summary>
	''' Centres the form on the screen that holds it on every layout pass and changes only its
	''' location. For example, a 1920-pixel-wide screen at X 0 and a 600-pixel-wide form give x =
	''' 960 - 300 = 660.
	''' </summary>
	Private Sub MyForm_Layout(ByVal sender As Object, ByVal e As System.Windows.Forms.LayoutEventArgs) Handles Me.Layout
		Dim rec As System.Drawing.Rectangle = Screen.GetBounds(Me)

		Dim x As Double = rec.X + rec.Width / 2 - Me.Width / 2
		Dim y As Double = rec.Y + rec.Height / 2 - Me.Height / 2


		Me.SetBounds(
			CType((x), Integer), CType(y, Integer), Me.Width, Me.Height, _
							 BoundsSpecified.Location)

	End Sub
End Class
