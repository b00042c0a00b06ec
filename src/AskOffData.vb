' Edits the header fields and print options of an offer held in InOff in a dialog, then writes
' them back when the dialog closes and turns the discount text into the multiplier Sconto. The
' constructor creates fixed rows of controls. Load calls FillData, which places the rows that
' apply to the current user through LoadLs and LoadLs2 and records each field's row in an idx
' field; SizeOnTexts then fits the frames and the form. ShowSel moves a single text box, t1, over
' the selected value label, and t1's edits are copied into that label, where FormClosed reads
' them. GRow is shared by all of this, first as the row counter while rows are built and then as
' the selected row, and CLICKSTOP suppresses event handlers while ShowSel and Load rearrange
' controls.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Friend Class AskOffData
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Width the row captions take while rows are built, read from the template label on the first
    ''' Load only, because Load widens L1(0) itself after FillData.
    ''' </summary>
    Private L1_width As Single
    ''' <summary>
    ''' Index 0 is the template row. FillData builds at most 13 further rows (MELREMEX gains the order
    ''' number row but loses the conditions row), which fills these arrays exactly.
    ''' </summary>
    Private L1(13) As Label
    Private L2(13) As Label
	''' <summary>
	''' Checkboxes of the print-option rows; only those at indices from idxStampoIntestaz up are
	''' ever made visible.
	''' </summary>
	Private L3(13) As CheckBox


	''' <summary>
	''' Spacing between rows and columns, set in Load before FillData lays out any row.
	''' </summary>
	Private V_gap As Single
	Private H_gap As Single
	''' <summary>
	''' Last row in Frame1 (text fields) and in Frame2 (checkboxes); LoadLs2 restarts at the top of
	''' Frame2 after Last_Frame1_Row, and SizeOnTexts sizes each frame to its last row.
	''' </summary>
	Private Last_Frame1_Row As Short
    Private Last_Frame2_Row As Short

    ''' <summary>
    ''' -1 while ShowSel or Load is moving controls, 0 otherwise; t1_TextChanged and LABEL_CLICK do
    ''' nothing unless it is 0.
    ''' </summary>
    Private CLICKSTOP As Short = -1
	''' <summary>
	''' Final GRow after FillData, the number of rows built, used by SizeOnTexts for the tab order.
	''' </summary>
	Private gRows As Short
    ''' <summary>
    ''' GRow is the row counter while FillData builds rows and afterwards the selected row; pRow is
    ''' the row highlighted last, so ShowSel can restore its colour.
    ''' </summary>
    Private GRow, pRow As Short
	Private w As Single

    ''' <summary>
    ''' Row of each text field as FillData placed it, or -1 when the field is left out; optional
    ''' fields are read back on close only when their index is above 0.
    ''' </summary>
    Private idxDat As Short
    Private idxCustomer As Short
    Private idxAgente As Short
    Private idxJob As Short
    Private idxNumOff As Short
    Private idxOrderNum As Short
    Private idxScontoInp As Short

    ''' <summary>
    ''' Row of each checkbox option, with the same -1 convention; idxStampoIntestaz is also the
    ''' first checkbox row, so every row below it is a text row.
    ''' </summary>
    Private idxStampoIntestaz As Short
    Private idxStampoDescr As Short
    Private idxPrintDatiTec As Short
    Private idxStampoPrez As Short
    Private idxStampoPrezNet As Short
    Private idxStampoCondiz As Short
    Private idxStampoDISE As Short


    ''' <summary>
    ''' Enter and Escape close with different PressedKey codes; Down/Tab and Up/Shift+Tab move among
    ''' text rows 1 to idxStampoIntestaz - 1, wrapping at both ends, so with six text rows Down on
    ''' row 6 goes to row 1. KeyPreview, set in Load, lets the form see these keys first.
    ''' </summary>
    Private Sub AskOffData_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000


        If KeyCode = System.Windows.Forms.Keys.Enter Then
            eventArgs.Handled = True
            ' Replacing the 31111 set in Load keeps FormClosing from asking for confirmation and
            ' _FormClosed from calling ExitProg.
            Parm.PressedKey = 4
            Me.Close()

        ElseIf KeyCode = System.Windows.Forms.Keys.Escape Then
            eventArgs.Handled = True
            Parm.PressedKey = 10
            Me.Close()

        ElseIf KeyCode = System.Windows.Forms.Keys.Down Or (KeyCode = System.Windows.Forms.Keys.Tab And Not eventArgs.Shift) Then
            eventArgs.Handled = True
            If GRow < idxStampoIntestaz - 1 Then
                GRow = GRow + 1
                ShowSel()
            Else
                GRow = 1
                ShowSel()
            End If

        ElseIf KeyCode = System.Windows.Forms.Keys.Up Or (KeyCode = System.Windows.Forms.Keys.Tab And eventArgs.Shift) Then
            eventArgs.Handled = True
            If GRow > 1 Then
                GRow = GRow - 1
                ShowSel()
            Else
                GRow = idxStampoIntestaz - 1
                ShowSel()
            End If
        End If

    End Sub

    ''' <summary>
    ''' On a text row, highlights its caption, moves t1 over its value label, sets the length limit
    ''' and preloads the text fully selected; on a checkbox row it hides t1 instead. pRow, updated
    ''' last, tells which caption to restore. CLICKSTOP stays -1 meanwhile so setting t1.Text does
    ''' not echo through t1_TextChanged.
    ''' </summary>
    Private Sub ShowSel()

        CLICKSTOP = -1

        If GRow < idxStampoIntestaz Then

            L1(pRow).BackColor = Me.BackColor
            L1(GRow).BackColor = System.Drawing.ColorTranslator.FromOle(16773360)

            t1.SetBounds(L2(GRow).Left, L2(GRow).Top, L2(GRow).Width, L2(GRow).Height)

            ' The date (11) and the discount (16) get shorter limits than the 35 of the other text
            ' fields.
            If GRow = idxDat Then
                t1.MaxLength = 11
            End If

            If GRow = idxCustomer Then
                t1.MaxLength = 35
            End If

            If GRow = idxAgente Then
                t1.MaxLength = 35
            End If

            If GRow = idxJob Then
                t1.MaxLength = 35
            End If

            If GRow = idxNumOff Then
                t1.MaxLength = 35
            End If

            If GRow = idxOrderNum Then
                t1.MaxLength = 35
            End If

            If GRow = idxScontoInp Then
                t1.MaxLength = 16
            End If

            t1.Text = L2(GRow).Text
            t1.Visible = True

            t1.Select()
            t1.SelectAll()
        Else

            t1.Visible = False
            L1(pRow).BackColor = Me.BackColor

        End If

        CLICKSTOP = 0

        pRow = GRow

    End Sub

    ''' <summary>
    ''' Calls ExitProg only for a user close while PressedKey still holds 31111, so not after Enter,
    ''' Escape or Cmd14, which change it first.
    ''' </summary>
    Private Sub _FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        If e.CloseReason = CloseReason.UserClosing And Parm.PressedKey = 31111 Then
            ExitProg()
        End If
    End Sub


    ''' <summary>
    ''' Same condition as _FormClosed; any answer but Yes cancels the close, so neither FormClosed
    ''' handler runs.
    ''' </summary>
    Private Sub AskOffData_FormClosing(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If e.CloseReason = CloseReason.UserClosing And Parm.PressedKey = 31111 Then
            If MsgBox("EXIT?", MsgBoxStyle.Critical + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2) <> MsgBoxResult.Yes Then
                e.Cancel = True
            End If
        End If
    End Sub


	''' <summary>
	''' Creates 14 rows: caption label L1 on the form, value label L2 in Frame1, checkbox L3 in
	''' Frame2. Tag holds the row index LABEL_CLICK reads; only the labels get the click handler.
	''' </summary>
	Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
        Me.SuspendLayout()

        Dim I As Short
        For I = 0 To 13
            L1(I) = New Label
            Controls.Add(L1(I))
            L1(I).Font = New System.Drawing.Font("Microsoft Sans Serif", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
            L1(I).ForeColor = System.Drawing.SystemColors.ControlText
            L1(I).BackColor = System.Drawing.SystemColors.Control
            L1(I).Size = New System.Drawing.Size(321, 25)
            L1(I).Name = "L1" & I
            L1(I).Tag = I
            AddHandler L1(I).Click, AddressOf LABEL_CLICK
            '################################################
            L2(I) = New Label
            Frame1.Controls.Add(L2(I))
            L2(I).BackColor = System.Drawing.Color.White
            L2(I).BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            L2(I).Font = New System.Drawing.Font("Microsoft Sans Serif", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
            L2(I).ForeColor = System.Drawing.SystemColors.ControlText
            L2(I).Name = "L2" & I
            L2(I).Size = New System.Drawing.Size(281, 25)
            L2(I).Tag = I
            AddHandler L2(I).Click, AddressOf LABEL_CLICK
            '################################################
            L3(I) = New CheckBox
            Frame2.Controls.Add(L3(I))
            L3(I).BackColor = System.Drawing.SystemColors.Control
            L3(I).ForeColor = System.Drawing.SystemColors.ControlText
            L3(I).Name = "L3" & I
            L3(I).Size = New System.Drawing.Size(17, 25)
        Next I

		Me.ResumeLayout()
	End Sub

	''' <summary>
	''' Hides all rows, positions template row 0, lets FillData build the visible rows, then sizes
	''' everything and selects row 1. V_gap and H_gap must be set before FillData, and gRows must be
	''' taken right after it, before GRow is reset to 1.
	''' </summary>
	Private Sub AskOffData_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim I As Short

        Me.SuspendLayout()

        For I = 1 To 13
            L1(I).Visible = False
        Next I

        If L1_width = 0 Then
            L1_width = L1(0).Width
        End If

        For I = 0 To 13
            L1(I).Width = L1_width
        Next I

        For I = 0 To 13
            L2(I).Visible = False
        Next I

        For I = 0 To 13
            L3(I).Visible = False
        Next I

        V_gap = 6
        H_gap = 8

        t1.Visible = False
        L3(0).Visible = False

        CLICKSTOP = -1

        Me.KeyPreview = True

        Parm.PressedKey = 31111

        ' Row 0 sits one row height above the top, so LoadLs places row 1 below it like any other
        ' row: with height 25 and V_gap 6, row 1 lands at -25 + 25 + 12 = 12.
        L1(0).Top = -L1(0).Height
        L2(0).Top = L1(0).Top
        L1(0).Left = H_gap
        L2(0).Left = L1(0).Left + L1(0).Width + H_gap

        FillData()

        gRows = GRow

        L2(0).Visible = False

        ' Done after FillData, so the built rows kept the narrower L1_width.
        L1(0).Width = L1(0).Width + L2(0).Width + H_gap

        Call SetFormIcon(Me)

        GRow = 1
        pRow = GRow

        Call SizeOnTexts()

        Dim P As Point
        P.X = 100
        P.Y = 100

        ' Centres the form vertically in the working area of the screen containing point (100,
        ' 100).
        Me.Top = (Screen.GetWorkingArea(P).Height - Me.Height) / 2

        CLICKSTOP = 0

        Call ShowSel()

        ' Focus ends on Cmd11, although ShowSel has just selected t1.
        Cmd11.Select()

        Me.ResumeLayout()

    End Sub


    ''' <summary>
    ''' Copies the rows back into InOff on every close, Escape included, then derives Sconto. Fields
    ''' left out by FillData keep their InOff value or are set to empty or 0 as below.
    ''' </summary>
    Private Sub AskOffData_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        '-----------------------------------
        'INPUT VARIABLES -------------------
        '-----------------------------------

        InOff.Dat = L2(idxDat).Text
        InOff.Customer = L2(idxCustomer).Text
        InOff.Agente = L2(idxAgente).Text
        InOff.Job = L2(idxJob).Text
        InOff.NumOff = L2(idxNumOff).Text

        If idxOrderNum > 0 Then
            InOff.OrderNum = L2(idxOrderNum).Text
        Else
            InOff.OrderNum = ""
        End If

        If idxScontoInp > 0 Then
            InOff.ScontoInp = L2(idxScontoInp).Text
        End If

        ' CBool maps Unchecked to False and any other state to True, and CShort(True) is -1, so
        ' options are stored as 0 or -1, the form FillData reads back.
        InOff.StampoIntestaz = CShort(CBool(L3(idxStampoIntestaz).CheckState))
        InOff.StampoDescr = CShort(CBool(L3(idxStampoDescr).CheckState))
        InOff.PrintDatiTec = CShort(CBool(L3(idxPrintDatiTec).CheckState))

        If idxStampoPrez > 0 Then
            InOff.StampoPrezGross = CShort(CBool(L3(idxStampoPrez).CheckState))
        Else
            InOff.StampoPrezGross = 0
        End If

        If idxStampoPrezNet > 0 Then
            InOff.StampoPrezNet = CShort(CBool(L3(idxStampoPrezNet).CheckState))
        Else
            InOff.StampoPrezNet = 0
        End If

        If idxStampoCondiz > 0 Then
            InOff.StampoCondiz = CShort(CBool(L3(idxStampoCondiz).CheckState))
        Else
            InOff.StampoCondiz = 0
        End If

        If idxStampoDISE > 0 Then
            InOff.StampoDISE = CShort(CBool(L3(idxStampoDISE).CheckState))
        End If

        '-----------------------------------
        'OUTPUT VARIABLES ------------------
        '-----------------------------------

        If IsUser("MELREMEX") Then
            ' MELREMEX enters the factor itself, so no chained parsing is done.
            Sconto = DecP(InOff.ScontoInp)
            Exit Sub
        End If

        ' The discount is a chain such as "10+5+3": Val reads the leading number and stops at the
        ' first "+", and up to three more numbers follow successive "+" signs; anything after the
        ' fourth number is ignored.
        Dim I, der_5 As Short
        Dim Sc1, Sc2, Sc3, ss1 As Single

        ss1 = Val(InOff.ScontoInp)
        Sc1 = 0 : Sc2 = 0 : Sc3 = 0

        I = InStr(InOff.ScontoInp, "+")
        If I > 0 Then
            Sc1 = Val(Mid(InOff.ScontoInp, I + 1))

            der_5 = InStr(I + 1, InOff.ScontoInp, "+")
            If der_5 > 0 Then
                Sc2 = Val(Mid(InOff.ScontoInp, der_5 + 1))

                I = InStr(der_5 + 1, InOff.ScontoInp, "+")
                If I > 0 Then
                    Sc3 = Val(Mid(InOff.ScontoInp, I + 1))

                End If
            End If
        End If

        ' Each discount applies to what the previous ones left. For "10+5": ss1 = 10, Sc1 = 5, so
        ' Sconto = 0.90 * 0.95 = 0.855; an empty text gives 1.
        Sconto = (1 - ss1 / 100) * (1 - Sc1 / 100) * (1 - Sc2 / 100) * (1 - Sc3 / 100)

    End Sub

    ''' <summary>
    ''' Copies each edit in t1 straight into the selected row's value label, which is what
    ''' FormClosed reads.
    ''' </summary>
    Private Sub t1_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles t1.TextChanged
        If CLICKSTOP <> 0 Then Exit Sub

        On Error Resume Next

        L2(GRow).Text = t1.Text

    End Sub

    ''' <summary>
    ''' Builds rows top to bottom: text fields into Frame1 through LoadLs, then checkbox options
    ''' into Frame2 through LoadLs2, storing in each idx field the row it got. A field left out
    ''' still calls FramLin once, where its row would have been, and stores -1.
    ''' </summary>
    Private Sub FillData()

        Dim NumObj As Short

        Last_Frame1_Row = 0
        Last_Frame2_Row = 0

        NumObj = 17                                                          '??   SENNO' PUNTI A RIGHE DOPPIE...
        FrameParm(NumObj)

        ' Starting at 0 makes the first LoadLs produce row 1, just below the template.
        GRow = 0
        L1(GRow).Text = ""

        '============================================================================

        If InOff.Dat = Nothing Then
            ' With = on strings, Nothing and "" compare equal, so these checks only ensure no
            ' field is Nothing when shown.
            InOff.Dat = ""
        End If

        If InOff.Customer = Nothing Then
            InOff.Customer = ""
        End If


        If InOff.Agente = Nothing Then
            InOff.Agente = ""
        End If

        If InOff.Job = Nothing Then
            InOff.Job = ""
        End If

        If InOff.NumOff = Nothing Then
            InOff.NumOff = ""
        End If

        If InOff.ScontoInp = Nothing Then
            InOff.ScontoInp = ""
        End If

        If IsUser("MELREMEX") Then
            ' On close, MELREMEX's entry becomes Sconto directly, so zero or below is replaced by
            ' "1", the factor the chained formula gives for no discount.
            If DecP(InOff.ScontoInp) <= 0 Then
                InOff.ScontoInp = "1"
            End If
        End If

        '===== DATA EMISSIONE =====
        Call LoadLs()

        L2(GRow).Text = InOff.Dat
        idxDat = GRow

        '===== CLIENTE =====
        Call LoadLs()

        L2(GRow).Text = InOff.Customer
        idxCustomer = GRow

        '===== AGENTE =====
        Call LoadLs()

        L2(GRow).Text = InOff.Agente
        idxAgente = GRow

        '===== JOB =====
        Call LoadLs()

        L2(GRow).Text = InOff.Job
        idxJob = GRow

        '===== NUMERO OFFERTA =====
        Call LoadLs()

        L2(GRow).Text = InOff.NumOff
        idxNumOff = GRow

        '###################################################
        If IsUser("MELREMEX") Then
            Call LoadLs()

            L2(GRow).Text = InOff.OrderNum
            idxOrderNum = GRow
        Else
            ' Without this row, the -1 index makes FormClosed store an empty OrderNum.
            Call FramLin()
            idxOrderNum = -1
        End If
        '###################################################
        '==== SCONTO =====

        If IsUser("ARBONIA FLAKT FAIR") Then
            ' In these three cases FormClosed leaves InOff.ScontoInp as it was but still parses it
            ' into Sconto.
            Call FramLin()
            idxScontoInp = -1

        ElseIf WITHOUT_PRICES Then
            Call FramLin()
            idxScontoInp = -1

        ElseIf PROG_USER2 = "HITACHI" Then
            Call FramLin()
            idxScontoInp = -1

        Else
            Call LoadLs()

            L2(GRow).Text = InOff.ScontoInp
            idxScontoInp = GRow
        End If

        '=====================================
        '=====HEADER WITH 5 CHECKBOX =========
        '=====================================
        Last_Frame1_Row = GRow
        ' Taken before this FramLin, so it marks the last text row; checkbox rows follow in
        ' Frame2.
        Call FramLin()

        '===== STAMPO INTESTAZIONE =====
        Call LoadLs2()

        ' Stored options are 0 or -1: Str(-(-1)) is " 1", trimmed to "1", so -1 becomes Checked
        ' and 0 Unchecked.
        L3(GRow).CheckState = CShort(LTrim(Str(-InOff.StampoIntestaz)))
        idxStampoIntestaz = GRow

        '===== STAMPO DESCRIZIONE =====
        Call LoadLs2()

        L3(GRow).CheckState = CShort(LTrim(Str(-InOff.StampoDescr)))
        idxStampoDescr = GRow

        '===== PRINT SPECS =====
        Call LoadLs2()

        L3(GRow).CheckState = CShort(LTrim(Str(-InOff.PrintDatiTec)))
        idxPrintDatiTec = GRow


        '#######################################################
        '#######################################################
        '#######################################################
        If PROG_USER2 = "HITACHI" Then
            ' This branch drops both price rows but keeps the conditions row.
            Call FramLin()
            idxStampoPrez = -1
            Call FramLin()
            idxStampoPrezNet = -1

            Call LoadLs2()

            L3(GRow).CheckState = CShort(LTrim(Str(-InOff.StampoCondiz)))
            idxStampoCondiz = GRow
        ElseIf IsUser("ROVER FLAKT FAIR ARBONIA") Or WITHOUT_PRICES Then
            Call FramLin()
            idxStampoPrez = -1
            Call FramLin()
            idxStampoPrezNet = -1
            Call FramLin()
            idxStampoCondiz = -1
        Else
            '===== PRICES IN PROJECT =====
            Call LoadLs2()

            L3(GRow).CheckState = CShort(LTrim(Str(-InOff.StampoPrezGross)))
            idxStampoPrez = GRow

            Call LoadLs2()

            L3(GRow).CheckState = CShort(LTrim(Str(-InOff.StampoPrezNet)))
            idxStampoPrezNet = GRow

            '===== PRICES IN PROJECT =====
            If IsUser("MELREMEX") Then
                Call FramLin()
                idxStampoCondiz = -1
            Else
                Call LoadLs2()

                L3(GRow).CheckState = CShort(LTrim(Str(-InOff.StampoCondiz)))
                idxStampoCondiz = GRow
            End If

        End If


        ' Any StampoDISE other than -1 becomes 0, so the CheckState conversion below sees only 0
        ' or -1.
        If InOff.StampoDISE <> -1 Then
            InOff.StampoDISE = False
        End If

        ' For these users the drawing option gets no row and is forced off in InOff.
        If IsUser("OEM ALARKO MTA FLAKT FAIR HOVAL") Then
            Call FramLin()
            InOff.StampoDISE = False
            idxStampoDISE = -1
        Else
            Call LoadLs2()

            L3(GRow).CheckState = CShort(LTrim(Str(-InOff.StampoDISE)))
            idxStampoDISE = GRow
        End If


        Last_Frame2_Row = GRow

    End Sub

    ''' <summary>
    ''' Adds the next text row in Frame1: caption from FramLin, value label to its right, one V_gap
    ''' below the previous row, or two for row 1. Rows take L1(0)'s left edge and width.
    ''' </summary>
    Private Sub LoadLs()

        GRow = GRow + 1
        L1(GRow).Text = FramLin()
        L1(GRow).Visible = True
        L1(GRow).Width = L1(0).Width
        L1(GRow).Left = L1(0).Left

        Dim Less As Short = 1
        If GRow = 1 Then
            Less = 2
        End If

        L1(GRow).Top = L1(GRow - 1).Top + L1(GRow - 1).Height + (V_gap * Less)

        L2(GRow).Visible = True
        L2(GRow).Width = L2(0).Width
        L2(GRow).Left = L1(GRow).Left + L1(GRow).Width + H_gap
        L2(GRow).Top = L1(GRow).Top
        L1(GRow).Parent = Frame1

    End Sub

    ''' <summary>
    ''' Adds the next checkbox row in Frame2. The first one after Last_Frame1_Row starts at 2 *
    ''' V_gap = 12 instead of following the previous row, which lives in Frame1; the checkbox goes
    ''' where a value label would.
    ''' </summary>
    Private Sub LoadLs2()

        GRow = GRow + 1
        L1(GRow).Text = FramLin()
        L1(GRow).Visible = True
        L1(GRow).Width = L1(0).Width
        L1(GRow).Left = L1(0).Left

        If GRow = Last_Frame1_Row + 1 Then
            L1(GRow).Top = V_gap * 2
        Else
            L1(GRow).Top = L1(GRow - 1).Top + L1(GRow - 1).Height + V_gap
        End If

        L1(GRow).Parent = Frame2
        L3(GRow).Visible = True
        L3(GRow).Left = L1(GRow).Left + L1(GRow).Width + H_gap
        L3(GRow).Top = L1(GRow).Top

    End Sub
    ''' <summary>
    ''' Sets the tab order, sizes Frame1 and Frame2 to their last rows, stacks the three frames and
    ''' fits the form around them. It relies on gRows, Last_Frame1_Row and Last_Frame2_Row, so it
    ''' must run after FillData.
    ''' </summary>
    Private Sub SizeOnTexts()
        Dim I As Short
        Dim TABINDEX As Short

        '#################################################
        'ASSEGNO L'ORDINE (TABINDEX) DI TABULAZIONE ALLE L2
        '#################################################
        TABINDEX = 0

        ' Text rows tab through their value labels and checkbox rows through their checkboxes, in
        ' row order, then the three buttons.
        For I = 1 To gRows
            If I < idxStampoIntestaz Then
                L2(I).TabIndex = TABINDEX
            Else
                L3(I).TabIndex = TABINDEX
            End If

            TABINDEX = TABINDEX + 1
        Next I

        Cmd11.TabIndex = TABINDEX
        TABINDEX = TABINDEX + 1

        Cmd12.TabIndex = TABINDEX
        TABINDEX = TABINDEX + 1

        Cmd14.TabIndex = TABINDEX
        TABINDEX = TABINDEX + 1

        Frame1.Height = L1(Last_Frame1_Row).Top + L1(Last_Frame1_Row).Height + V_gap

        Frame2.Height = L1(Last_Frame2_Row).Top + L1(Last_Frame2_Row).Height + V_gap

        Frame1.Width = L2(1).Left + L2(1).Width + H_gap

        Frame2.Width = Frame1.Width
        Frame3.Width = Frame1.Width


        Frame2.Top = Frame1.Top + Frame1.Height
        Frame3.Top = Frame2.Top + Frame2.Height
        '================================================
        'RIDIMENSIONO IL FORM SU FRAME2+FRAME3
        Me.Width = Frame1.Width + (Me.Width - Me.ClientRectangle.Width) + 2 * H_gap
        Me.Height = (Frame3.Top + Frame3.Height) + (Me.Height - Me.ClientRectangle.Height) + V_gap
        '================================================
        '================================================
        'PLACE DEI BOTTONI IN ORIZZONTALE
        Cmd11.Left = Frame3.Width - H_gap - Cmd11.Width
        Cmd12.Left = Cmd11.Left - Cmd12.Width - H_gap
        Cmd14.Left = Cmd12.Left - Cmd14.Width - H_gap

    End Sub

    Private Sub Cmd11_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Cmd11.Click
        SetReqNextStep(1, Me)
    End Sub

    Private Sub Cmd12_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Cmd12.Click
        SetReqNextStep(2, Me)
    End Sub

    ''' <summary>
    ''' PressedKey is changed before Close so FormClosing does not ask again and _FormClosed skips
    ''' ExitProg, which is called here instead.
    ''' </summary>
    Private Sub Cmd14_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Cmd14.Click
        If MsgBox("EXIT?", MsgBoxStyle.Critical + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2) = MsgBoxResult.Yes Then
            Parm.PressedKey = 4
            Me.Close()
            ExitProg()
        End If
    End Sub

    ''' <summary>
    ''' Selects the row of a clicked caption or value label through its Tag; row 0, the template, is
    ''' ignored. On a checkbox row ShowSel hides t1.
    ''' </summary>
    Private Sub LABEL_CLICK(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If CLICKSTOP <> 0 Then Exit Sub

        Dim Index As Integer = CInt(CType(sender, Label).Tag)

        If Index < 1 Then Exit Sub

        GRow = CShort(Index)

        Call ShowSel()

    End Sub

End Class
