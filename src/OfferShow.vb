' Shows a generated offer in a rich text box and lets the user save the project to a .vco record
' file, export it to Excel, Word or PDF, print it, or go back a step. Parm.PressedKey acts as a
' shared signal: 31111 is the idle state, 10 marks a cancelled or failed save or an Escape, and 4
' is used during PDF output. ProjSaved keeps the save prompt from appearing again once a save has
' run. CLICKSTOP is raised during Load so that setting the separator radio buttons does not write
' the settings back.
Option Strict Off
Option Explicit On
Friend Class OfferShow
	Inherits System.Windows.Forms.Form



	Dim ClosingBy As Integer
	''' <summary>
	''' Prompt text taken from the third FramLin result in Load and shown by Cmd_SAVE_PROJECT.
	''' </summary>
	Dim CmdSaveText As String
	
	
	
	Dim V_gap As Single
	Dim H_gap As Single
	''' <summary>
	''' True only while Load runs, so the CheckedChanged handlers return early when Load sets the
	''' radio buttons.
	''' </summary>
	Dim CLICKSTOP As Short
	''' <summary>
	''' Set once a save has run; Cmd_SAVE_PROJECT asks again only while it is False.
	''' </summary>
	Dim ProjSaved As Short
	
	
	
	Private Sub CmdSave_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdSave.Click
		
		' Reset first so that a 10 seen afterwards can only come from WriteCalcData's cancel or
		' failure paths.
		Parm.PressedKey = 31111
		WriteCalcData(SaveFileDialog1)
		If Parm.PressedKey <> 10 Then ProjSaved = True
		' Restored so a later close is still treated as a user exit.
		Parm.PressedKey = 31111
	End Sub
	
	Private Sub _FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		
		' An Escape close has PressedKey 10, so only a confirmed user close reaches ExitProg.
		If e.CloseReason = System.Windows.Forms.CloseReason.UserClosing And Parm.PressedKey = 31111 Then
            ExitProg()
        End If
		
    End Sub
	
	Private Sub OfferShow_FormClosing(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
		
		' Runs only for a user close in the idle state; Escape sets 10 and skips both the question
		' and the save offer.
		If e.CloseReason = System.Windows.Forms.CloseReason.UserClosing And Parm.PressedKey = 31111 Then
			
			If MsgBox("EXIT?", MsgBoxStyle.YesNo + MsgBoxStyle.Critical + MsgBoxStyle.DefaultButton2) = MsgBoxResult.Yes Then 
				Cmd_SAVE_PROJECT()
				' The save offer can leave PressedKey at 10 on cancel, which would stop
				' _FormClosed from calling ExitProg, so it is reset here.
				Parm.PressedKey = 31111
			Else
				' Answering No keeps the form open.
				e.Cancel = True
			End If
		End If
		
    End Sub
	
	Private Sub CmdEXIT_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdEXIT.Click
		
		' Ensures the following Close goes through the confirmation in OfferShow_FormClosing.
		Parm.PressedKey = 31111
		Close()
		
    End Sub
	
	Private Sub OfferShow_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		Parm.PressedKey = 31111
		ClosingBy = 0
		' Processes pending window messages before the layout values and frame text are set up.
		System.Windows.Forms.Application.DoEvents()
		
		
		
		V_gap = 120 'aumentato per evitare sovrapposizione eventuali comandi
		H_gap = 8
		
		FrameParm(55)
		
		FramLin()
		' The first two FramLin results are not kept; the third becomes the save prompt.
		FramLin()
		
		CmdSaveText = FramLin()
		CLICKSTOP = True
		ProjSaved = False
		' Lets the form see Escape in OfferShow_KeyDown even when a child control has focus.
		KeyPreview = True
        WindowState = Windows.Forms.FormWindowState.Normal
		
        NotDLL.SetFormIcon(Me)
		
		Rich_Text.Font = New Font(Rich_Text.Font.FontFamily.Name, 15, FontStyle.Regular, GraphicsUnit.Pixel)
		' The box stays hidden and empty while FaiTestoStampa fills it with the RTF output, and is
		' shown again afterwards.
		Rich_Text.Visible = False
		Rich_Text.Clear()
		Rich_Text.Text = ""
		Rich_Text.SelectionStart = 0
		Rich_Text.SelectionLength = Len(Rich_Text.Text)
		Rich_Text.SelectedText = ""
		
		' The separator choice is shown only for one user check and hidden otherwise.
		If IsUser("JALRAREL") Then
			ExcelDecimalSeparatorComma.Appearance = Windows.Forms.Appearance.Normal
			ExcelDecimalSeparatorPoint.Appearance = Windows.Forms.Appearance.Normal
		Else
			ExcelDecimalSeparatorComma.Visible = False
			ExcelDecimalSeparatorPoint.Visible = False
		End If
		' Runs while CLICKSTOP is True, so checking a button here does not write the setting back.
		If ExcelDecimalSeparator = "," Then
			ExcelDecimalSeparatorComma.Checked = True
		Else
			ExcelDecimalSeparatorPoint.Checked = True
		End If
		
		FaiTestoStampa(OUT_TYPE.rtf_BOX)
    
		Cmd_PDF.Visible = True
		CMD_PDF_VIEW.Visible = True
		Rich_Text.Visible = True
		Rich_Text.SelectionStart = 0
		' The Excel export button is hidden under the price flag or these user checks; for one
		' user it depends on the internal-user flag.
		If IsUser("FAIR QUAVEVEL SYROTOR") Or WITHOUT_PRICES Then CmdExportXLS.Visible = False
		If PROG_USER2 = "DRAVIRIA" Then CmdExportXLS.Visible = False
		If IsUser("MELREMEX") Then
			If User_Internal_MELREMEX Then
				CmdExportXLS.Visible = True
			Else
				CmdExportXLS.Visible = False
			End If
			
		End If
		
		
		' From here on, clicks on the separator buttons are saved to the settings.
		CLICKSTOP = False
	End Sub
	
	Private Sub OfferShow_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
		
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        ' Escape closes with PressedKey 10, so no exit question, save offer or ExitProg follows.
        If KeyCode = System.Windows.Forms.Keys.Escape Then
			eventArgs.Handled = True
			ClosingBy = 1
			Parm.PressedKey = 10
			Close()
		End If
		
    End Sub
	
	Private Sub CmdBACK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdBACK.Click
		
		' Offers to save before leaving; SetReqNextStep then gets step 2 here and step 3 in
		' CmdInizio_Click.
		Cmd_SAVE_PROJECT()
		
		SetReqNextStep(2, Me)
		
    End Sub
	
	Private Sub Cmd_SAVE_PROJECT()
		If Not ProjSaved Then
			' The question is skipped once ProjSaved is set, so Back, Start and Exit each ask at
			' most until one save has run.
			If MsgBox(CmdSaveText, MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then 
				WriteCalcData(SaveFileDialog1)
				ProjSaved = True
			End If
		End If
	End Sub
	
	Private Sub CmdInizio_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdInizio.Click
		
		Cmd_SAVE_PROJECT()
		
		
		SetReqNextStep(3, Me)
		
	End Sub
	
	Private Sub CmdExportXLS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdExportXLS.Click
		
		' The export buttons stay disabled for the whole export, so they cannot be started twice
		' at once.
		DisableCmd()
		' The user data's Excel export setting picks the export through Excel itself.
		If TYPE2_EXCEL_EXPORT Then XLS_EXPORT() Else XLSX_EXPORT_3()
		EnableCmd()
	End Sub
	
	Private Sub Cmd_WORD_EXPORT_VISIB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cmd_WORD_EXPORT_VISIB.Click
		DisableCmd()
		' Repaints the disabled buttons before the Word export begins.
		System.Windows.Forms.Application.DoEvents()
		FaiTestoStampa(OUT_TYPE.DOCX)
		EnableCmd()
	End Sub
	
	Private Sub Cmd_WORD_EXPORT_INVISIB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cmd_WORD_EXPORT_INVISIB.Click
		DisableCmd()
		System.Windows.Forms.Application.DoEvents()
		FaiTestoStampa(OUT_TYPE.MS_WORD_INVISIB)
		EnableCmd()
    End Sub
    Private Sub WriteCalcData(ByRef C As System.Windows.Forms.SaveFileDialog)

        ' The record length is set before OpenArchDat opens file number 1.
        ArchivRecordLength = 8000
        Dim values(Values_For_Proj_Saving.GetUpperBound(1)) As SavDatEachSpeed
        Dim I As Short
        Dim J As Short

        C.OverwritePrompt = True
        C.CheckPathExists = True
        C.CreatePrompt = False
        C.RestoreDirectory = True
        C.Filter = "(*.vco)|*.vco"

        Dim PERCORSO_ARCHIVIAZIONE As String = My_Settings.PercorsoArchiviazioneProgetti
        ' The demand runs only when the folder exists. If it fails, error code 54 is set and the
        ' message shown, but the folder is still used as the starting directory.
        If Dir(PERCORSO_ARCHIVIAZIONE, FileAttribute.Directory) <> "" Then
            Dim FILE_PERMISSION_RW As New System.Security.Permissions.FileIOPermission(Security.Permissions.FileIOPermissionAccess.PathDiscovery, PERCORSO_ARCHIVIAZIONE)
            FILE_PERMISSION_RW.AddPathList(Security.Permissions.FileIOPermissionAccess.Read Or Security.Permissions.FileIOPermissionAccess.Write, PERCORSO_ARCHIVIAZIONE)
            Try
                FILE_PERMISSION_RW.Demand()
            Catch ex As Exception
                FANCOIL_SELECTION_ERROR_CODE = 54
                DoMsgBox(ex.Message, 30000)
            End Try
            C.InitialDirectory = PERCORSO_ARCHIVIAZIONE & "\"
        End If


        If C.ShowDialog <> System.Windows.Forms.DialogResult.OK Then
            Parm.PressedKey = 10
            MsgBox("NOT SAVED!")
            Exit Sub
        End If
        ProjArchiv = C.FileName

        If ProjArchiv = "" Then
            Parm.PressedKey = 10
            MsgBox("NOT SAVED!")
            Exit Sub
        End If

        Dim ARCHIVIO As String = ProjArchiv
        Dim ARCHDATA_STR As String
        Dim PATH_OF_INPUT As String


        Dim LAST_INSTANCE As Short = 0
        Dim POSITION As Short = 0
        ' Finds the last path separator. For "C:\p\a.vco" LAST_INSTANCE is 5, which splits the path
        ' into "C:\p\" and "a.vco".
        Do
            POSITION = InStr(POSITION + 1, ProjArchiv, IO.Path.DirectorySeparatorChar)
            If POSITION < 1 Then Exit Do
            LAST_INSTANCE = POSITION
        Loop

        If LAST_INSTANCE > 0 Then
            PATH_OF_INPUT = Mid(ProjArchiv, 1, LAST_INSTANCE)
            ARCHIVIO = Mid(ProjArchiv, LAST_INSTANCE + 1)
        Else
            Parm.PressedKey = 10
            MsgBox("NOT SAVED!")
            Exit Sub
        End If

        'RICAVO IL NOME DELL ARCHIVIO DATI
        POSITION = InStr(ARCHIVIO, ".")
        ' The dot must come after the first character. "a.vco" gives POSITION 2 and the name "a",
        ' while ".vco" gives 1 and is rejected.
        If POSITION > 1 Then
            ARCHDATA_STR = Mid(ARCHIVIO, 1, POSITION - 1)
        Else
            Parm.PressedKey = 10
            MsgBox("NOT SAVED!")
            Exit Sub
        End If

        ForSave = True
        File_Is_for_Save_TEXTS = False
        File_Is_for_Save_PDF = False
        File_Is_for_Save_PDF2 = False


        OpenArchDat()

        ' OpenArchDat can leave PressedKey at 10, and in that case nothing is written and file 1
        ' is not closed here.
        If Parm.PressedKey <> 10 Then
            SetProgVersion()
            FilePut(1, InOff, 1)
            For I = 1 To InOff.NumOfPositions
                ' Every position record is stamped with the program name before it is written.
                inp(I).ProgramName = "FCS"
                FilePut(1, inp(I), 2 * I)
                For J = 1 To Values_For_Proj_Saving.GetUpperBound(1)
                    values(J) = Values_For_Proj_Saving(I, J)
                Next J
                FilePut(1, values, 2 * I + 1)
            Next I

            FileClose(1)
        End If
    End Sub
    Private Sub DisableCmd()
        Cmd_WORD_EXPORT_INVISIB.Enabled = False
        Cmd_PRINT.Enabled = False
        Cmd_WORD_EXPORT_VISIB.Enabled = False
        CmdExportXLS.Enabled = False
        Cmd_PDF.Enabled = False
        CMD_PDF_VIEW.Enabled = False
    End Sub
    Private Sub EnableCmd()
        Cmd_WORD_EXPORT_INVISIB.Enabled = True
        Cmd_PRINT.Enabled = True
        Cmd_WORD_EXPORT_VISIB.Enabled = True
        CmdExportXLS.Enabled = True
        Cmd_PDF.Enabled = True
        CMD_PDF_VIEW.Enabled = True
    End Sub
	''' <summary>
	''' Asks for an export file name and stores it in ProjArchiv. On cancel it sets PressedKey to
	''' 10. For PDF output it returns without calling OpenArchDat, and for other exports it opens
	''' the archive.
	''' </summary>
	Private Sub SelectExportFile(ByVal filter As String)
		Dim PERCORSO_ARCHIVIAZIONE As String
		
		With SaveFileDialog1
			.OverwritePrompt = True
			.CreatePrompt = False
			
			PERCORSO_ARCHIVIAZIONE = My_Settings.PercorsoArchiviazioneProgetti
			If Dir(PERCORSO_ARCHIVIAZIONE, FileAttribute.Directory) = "" Then 
			Else
				Dim FILE_PERMISSION_RW As New System.Security.Permissions.FileIOPermission(Security.Permissions.FileIOPermissionAccess.PathDiscovery, PERCORSO_ARCHIVIAZIONE)
				FILE_PERMISSION_RW.AddPathList(Security.Permissions.FileIOPermissionAccess.Read Or Security.Permissions.FileIOPermissionAccess.Write, PERCORSO_ARCHIVIAZIONE)
                ' Errors from here on are not raised. A failed demand is only shown, and the
                ' dialog still opens.
                On Error Resume Next
                FILE_PERMISSION_RW.Demand()
                If Err.Number <> 0 Then
                    MsgBox(Err.Description)
                End If
                .InitialDirectory = PERCORSO_ARCHIVIAZIONE & "\"
			End If
			.Filter = filter
			.RestoreDirectory = True
			On Error Resume Next
			If .ShowDialog <> System.Windows.Forms.DialogResult.OK Then
				Parm.PressedKey = 10
				MsgBox("NOT SAVED!")
				Exit Sub
			Else
                ProjArchiv = .FileName
                If File_Is_for_Save_PDF2 Then
                    Exit Sub
                Else
                    OpenArchDat()
                End If
            End If
		End With
		
	End Sub


    ''' <summary>
    ''' The three PDF buttons differ only in the PDFVIEW mode they set before the shared routine
    ''' runs.
    ''' </summary>
    Private Sub Cmd_PDF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cmd_PDF.Click
        PDFVIEW = PDF_VIEW.SAVE
        Cmd_PDF_OnClick()
    End Sub
    Private Sub CMD_PDF_VIEW_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMD_PDF_VIEW.Click
        PDFVIEW = PDF_VIEW.SAVE_AND_VIEW
        Cmd_PDF_OnClick()
    End Sub

    Private Sub Cmd_PRINT_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Cmd_PRINT.Click
        PDFVIEW = PDF_VIEW.PRINT
        Cmd_PDF_OnClick()
    End Sub
    Private Sub Cmd_PDF_OnClick()

        DisableCmd()

        File_Is_for_Save_TEXTS = False
        File_Is_for_Save_PDF2 = True
        ' Set to 4 beforehand, so a 10 after SelectExportFile means the dialog was cancelled.
        Parm.PressedKey = 4
        If PDFVIEW = PDF_VIEW.PRINT Then
            ' Printing skips the dialog and writes to a fixed file in the current directory.
            ProjArchiv = CurDir() & "\PROVA.PDF"
        Else
            SelectExportFile("(*.pdf)|*.pdf")
        End If
        ' A cancel is turned back to 4 and no PDF is produced.
        If Parm.PressedKey = 10 Then
            Parm.PressedKey = 4
        ElseIf File_Is_for_Save_PDF2 <> 0 Then
            PDF2_EXPORT_OFFER()
        End If

        EnableCmd()
    End Sub
    Private Sub ExcelDecimalSeparatorComma_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExcelDecimalSeparatorComma.CheckedChanged
        ' Toggling one radio button also unchecks the other, so both handlers run. Checking Point
        ' stores "." from this handler (now unchecked) and "." from the Point handler, so the
        ' saved value stays consistent.
        If CLICKSTOP Then Exit Sub
        If ExcelDecimalSeparatorComma.Checked Then
            My_Settings.ExcelDecimalSeparator = ","
        Else
            My_Settings.ExcelDecimalSeparator = "."
        End If
        My_Settings.Save()

    End Sub

    Private Sub ExcelDecimalSeparatorPoint_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExcelDecimalSeparatorPoint.CheckedChanged
        If CLICKSTOP Then Exit Sub
        If ExcelDecimalSeparatorPoint.Checked Then
            My_Settings.ExcelDecimalSeparator = "."
        Else
            My_Settings.ExcelDecimalSeparator = ","
        End If
        My_Settings.Save()

    End Sub

End Class
