' Starts the application and drives its page-by-page workflow. Main loads settings and applies
' per-user currency, colour, language and archive-path choices. It then runs a loop in which
' Parm.Fase picks the dialog to show, and Parm.PressedKey, set by each dialog (often through
' SetReqNextStep), decides whether the next step goes forward, goes back, restarts or ends.
' Word_VerifyVersion probes the word-processor automation object once and records the outcome in
' WordUnavailableMsg for later callers. ExitProg closes open forms and ends the process.
Imports PELNEDOR.SpeedCls
Module MainProg
    Dim SelectedUnit As Short
    Public App_Icon As Icon
    Public PROGRAM_VERSION_TO_PRINTER As String
    Public Sub Main

        NotDLL.My_Settings.Load_Defaults
        NotDLL.My_Settings.Load

        '   MODULE AFTER THE READING OF DEFAULT VALUES
        ArchivRecordLength = 8000
        EUROVENT_CERTIFIED = "(E) = Eurovent certified"
        Is_SERIES_UNDER_DEVELOPEMENT = False
        IsDLL_TEST = False
        ISDLL = False
        TOLERANCE_INDEX = NotDLL.My_Settings.TOLERANCE_INDEX 
        TYPE2_EXCEL_EXPORT = NotDLL.My_Settings.TYPE2_EXCEL_EXPORT
        RATIO_EUR_CHF = NotDLL.My_Settings.RATIO_EUR_CHF2
        CURRENCY_CODE = NotDLL.My_Settings.CURRENCY_CODE 
        ' For this user the currency code and exchange ratio are forced and written back into the
        ' settings, so the settings and the globals hold the same values.
        If Utils.IsUser("MILAZO") Then
            CURRENCY_CODE = 1
            RATIO_EUR_CHF = 1.2F
            NotDLL.My_Settings.CURRENCY_CODE = CURRENCY_CODE
            NotDLL.My_Settings.RATIO_EUR_CHF2 = RATIO_EUR_CHF
        End If
        If Utils.IsUser("SYROTOR") Then
            CURRENCY_CODE = 0
            NotDLL.My_Settings.CURRENCY_CODE = CURRENCY_CODE
        End If
        If Utils.IsUser("GARRINIX") Then
            ' These users get their own top and background colour pairs; other users keep whatever
            ' values the globals already hold.
            top_c1 = Color.FromArgb(29, 84, 177)
            top_c2 = Color.FromArgb(50, 146, 223)
            back_c1 = Color.FromArgb(15, 77, 136)
            back_c2 = Color.FromArgb(2, 87, 151)
        ElseIf Utils.IsUser("MTA") Then
            top_c1 = Color.SlateBlue
            top_c2 = Color.DarkSlateBlue
            back_c2 = Color.SlateBlue
            back_c1 = Color.DarkSlateBlue
        End If
        FirstTime4T = True
        FirstTime2T = True
        CalcGrid_LandScape = True
        '
        Actual_Texts_Field = NotDLL.My_Settings.TextField 
        GiveLangNames()
        '-----------------------------------------------------------
        Dim I As Integer
        Dim PR_USER As String
        Dim Founded As Boolean = False
        Dim lang_temp As String
        Dim n_temp As Integer
        Dim Indice As Short
        Dim NumOfPages As Short
        ' Finds the language whose text field matches the saved one; Lang is the 1-based index
        ' into the language tables.
        For I = 1 To NumOfLangNames
            If Actual_Texts_Field = Texts_Field(I) Then
                Lang = I
                ALT_Texts_Field = Texts_Field_ALT(I)
                Lang_Name_Code = LangNamesCode(I)
                Founded = True
                Exit For
            End If
        Next
        ' With no match, the first language is used and written to the settings, so an unknown
        ' saved field is replaced.
        If Not Founded Then
            Lang = 1
            Actual_Texts_Field = Texts_Field(1)
            ALT_Texts_Field = Texts_Field_ALT(1)
            Lang_Name_Code = LangNamesCode(1)
            NotDLL.My_Settings.TextField = Actual_Texts_Field
        End If
        '-----------------------------------------------------------
        'getting of the language
        lang_temp = "??"
        ' A command-line marker such as <LANG=xx> overrides the saved language. InStr gives the
        ' 1-based position of the six-character marker, so Mid at n_temp + 6 reads the two letters
        ' right after it. Without the marker lang_temp stays "??", and no language changes unless
        ' a code equals it.
        n_temp = InStr(Command(), "<LANG=")
        If n_temp > 0 Then lang_temp = Mid(Command(), n_temp + 6, 2)
        '
        For I = 1 To NumOfLangNames
            If LangNamesCode(I) = lang_temp Then
                Lang = I
                Actual_Texts_Field = Texts_Field(I)
                ALT_Texts_Field = Texts_Field_ALT(I)
                Lang_Name_Code = LangNamesCode(I)
                NotDLL.My_Settings.TextField = Actual_Texts_Field
            End If
        Next
        '------------------------------------------------
        ExcelUnavailableMsg = "NOT_TESTED"     'Changed on 22 October 2014
        WordUnavailableMsg = "NOT_TESTED"
        '----------------------------------------- AUTOMATIC COMPLETION OF IMPORTANT FIELD : 14 FEB 2013
        If NotDLL.My_Settings.PercorsoArchiviazioneProgetti = "" Then
            If Utils.IsUser("JALRAREL") Then
                If PROG_USER2 = "DRAVIRIA" Then
                    NotDLL.My_Settings.PercorsoArchiviazioneProgetti = "c:\software_fc\DRAVIRIA"
                Else
                    NotDLL.My_Settings.PercorsoArchiviazioneProgetti = "c:\software_fc\jalrarel"
                End If
            Else
                NotDLL.My_Settings.PercorsoArchiviazioneProgetti = "c:\software_fc\garrerel"
            End If
            NotDLL.My_Settings.Save
        End If
        ' For this user, the stored path is corrected when it still points at another user's
        ' default folder. PR_USER keeps the path as first read, so both checks test the original
        ' value.
        If Utils.IsUser("JALRAREL") Then
            PR_USER = NotDLL.My_Settings.PercorsoArchiviazioneProgetti
            If InStr(LCase(PR_USER), "garrerel") <> 0 Then
                If PROG_USER2 = "DRAVIRIA" Then
                    NotDLL.My_Settings.PercorsoArchiviazioneProgetti = "c:\software_fc\DRAVIRIA"
                Else
                    NotDLL.My_Settings.PercorsoArchiviazioneProgetti = "c:\software_fc\jalrarel"
                End If
                NotDLL.My_Settings.Save
            End If
            If PROG_USER2 = "DRAVIRIA" Then
                If InStr(LCase(PR_USER), "jalrarel") <> 0 Then
                    NotDLL.My_Settings.PercorsoArchiviazioneProgetti = "c:\software_fc\DRAVIRIA"
                End If
                NotDLL.My_Settings.Save
            End If
        End If
        '--------------------------------------------------------------
        User_Internal = False
        ' User_Internal is true only when the stored user code equals Pass_Word exactly.
        If NotDLL.My_Settings.CodiceUtente = Pass_Word Then
            User_Internal = True
        End If
        If Utils.IsUser("MELREMEX") Then
            ' CompareTo returns 0 only for a string that compares equal, so the flag is set just
            ' for the code TR.
            If NotDLL.My_Settings.CodiceUtente.CompareTo("TR") = 0 Then
                User_Internal_MELREMEX = True
            Else
                User_Internal_MELREMEX = False
            End If
        End If
        '-------------------------------------------------------
        IsNewPosRequested = False
        FCS_GARREREL.Visible = False
        InOff.Agente = NotDLL.My_Settings.AgenziaGarrerel
        InitializeProgramData()
        ' Indice is the exclusive upper bound for Parm.Fase. With 111 every page up to 90 is
        ' reachable. With 66, the step after page 65 wraps to page 1, so pages 75, 77, 85 and 90
        ' are never shown.
        Indice = 111
        If Utils.IsUser("TALTAVIO ZENROBEX WELNOTIA SYTANIX MTA ZENVORO CYBETEC") Then Indice = 66   'riduzione codici programma

        If ATLAS_PROGRAM_VERSION Then Indice = 66
        ' Program main loop
        Do
            ' -1110 or &H7987 ends the program loop; SetReqNextStep with index 4 sets the latter.
            If Parm.PressedKey = -1110 OrElse Parm.PressedKey = &H7987 Then  'end sub
                Exit Do
            End If
            Parm.PrecPag = 0
            ' Fase is set one below the target because the inner loop steps it before showing a
            ' page: -10 leads to page 1 and -11 to page 8.
            If Parm.PressedKey = -10 Then
                Parm.Fase = 0
            ElseIf Parm.PressedKey = -11 Then
                Parm.Fase = 7
            ElseIf Parm.PressedKey = 10 Then
                ' Key 10 walks backward. From page 1, Fase becomes 0 and the step gives -1, which
                ' is below 1, so it resets to page 1 going forward.
                Parm.PrecPag = -1
                If Parm.Fase = 1 Then Parm.Fase = 0
            End If
            ' Steps Fase one page at a time in the current direction until a page exists and its
            ' dialog sets a key other than 99; numbers without a Case just keep stepping.
            Do
                If (Parm.PrecPag <> 0) Then
                    Parm.Fase -= 1
                Else
                    Parm.Fase += 1
                End If
                If ((Parm.Fase < 1) Or (Parm.Fase >= Indice)) Then
                    Parm.Fase = 1
                    Parm.PrecPag = 0
                End If
                ' 99 marks that the dialog set no key, and the check after the Select then keeps
                ' stepping in the same direction; this lets pages such as 64 do their work and
                ' pass through.
                Parm.PressedKey = 99
                NumOfPages = -1
                Select Case Parm.Fase
                    Case 1
                        Dim FrmStart = New START()             'Data entry page
                        FrmStart.ShowDialog()
                        FrmStart.Dispose()
                    Case 8
                        Dim FrmAskMobil As New AskMobil()
                        FrmAskMobil.ShowDialog()
                        FrmAskMobil.Dispose()
                        At_prog_start = False
                        SelectedOpt = 2
                        Speed_Functions.Selected_Speed_Range = inp(ActualPos).speed
                    Case 60                              'selection of coil
                        If Not AccesoriesSelection Then
                            AskOperData2.ShowDialog()   ' furthes data for offer print
                            ' Unless a revision is being calculated, the current position's choice
                            ' is reset to -1 after the dialog.
                            If Not RevisioCalc Then inp(ActualPos).Scelto = -1 
                        End If
                    Case 64
                        If Not AccesoriesSelection Then
                            ' PrecPag is 0 or -1, so Not PrecPag is true only when moving forward;
                            ' going back through page 64 skips the calculation.
                            If Not Parm.PrecPag Then
                                Calc2.ExeCalc()
                                ' On a selection error, key 10 turns the loop backward: it steps
                                ' through 63, 62 and 61 and shows page 60 again.
                                If FANCOIL_SELECTION_ERROR_MESSAGE <> "" Then
                                    Parm.PressedKey = 10    ' torno indietro
                                Else
                                    ' A ResaMax of -3 triggers a second calculation with corrected
                                    ' external pressure.
                                    If inp(ActualPos).ResaMax = -3 Then
                                        Calc2.calc_with_corrected_ext_press()
                                    End If
                                End If
                            End If
                        End If
                    Case 65                                     'give the grid with results
                        If Not AccesoriesSelection Then  CalcGrid.ShowDialog()
                    Case 75                              'give the grid with parameters
                        ASKACSORIES()
                    Case 77
                        If Not AccesoriesSelection Then
                            ASK_MORE_GRID()
                        End If
                    Case 85
                        Speed_Functions.Selected_Speed_Range = inp(ActualPos).speed
                        AskOffData.ShowDialog()
                    Case 90                               'Give lines to print
                        OfferShow.ShowDialog()
                    Case Else
                        NumOfPages = 0
                End Select
                If Parm.PressedKey = 99 Then NumOfPages = 0
            Loop While NumOfPages = 0
        Loop
    End Sub
    ''' <summary>
    ''' Runs the probe only on the first call: it clears WordUnavailableMsg, creates the automation
    ''' object and reads its Version with Val, so "12.0" gives 12. On failure, or for a version
    ''' below 12, the object is quit and released and the message is set. On success oWord is
    ''' returned still open and the message stays empty. Later calls change nothing.
    ''' </summary>
    Public Sub Word_VerifyVersion(ByRef oWord As Object)
        Dim Ver As Integer
        If WordUnavailableMsg = "NOT_TESTED" Then
            WordUnavailableMsg = ""
            Try                    'word version
                oWord = CreateObject("Word.Application")
                System.Windows.Forms.Application.DoEvents()
                oWord.Visible = False
                '
                Ver = Val(oWord.Version)
            Catch ex As Exception
                If Not IsNothing(oWord) Then
                    oWord.Application.Quit(0)
                    System.Windows.Forms.Application.DoEvents()
                    oWord = Nothing
                End If
                WordUnavailableMsg = "Program requires office word version 12 (2007) for this feature"
            End Try
            If Not (IsNothing(oWord)) Then
                If Ver < 12 Then
                    WordUnavailableMsg = "Program requires office word version 12 (2007) for this feature"
                    oWord.Application.Quit(0)
                    oWord = Nothing
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Page 77 shows the extra grid dialog for every user but one; for that user no key is set, so
    ''' the loop passes on.
    ''' </summary>
    Private Sub ASK_MORE_GRID()
        If Utils.IsUser("GARRINIX") Then
            '   do nothing
        Else
            AskMoreGrid.ShowDialog()
        End If
    End Sub
    ''' <summary>
    ''' Picks the accessory step for page 75 by user and series. Branches are tested in order and
    ''' the first match wins. The first two branches only fill accessory data and show no dialog.
    ''' </summary>
    Private Sub ASKACSORIES()
        If Utils.IsUser("QUAVEVEL") Then
            Initialize_AccSelected()
        ElseIf Utils.IsUser("GARRINIX") Then
            Initialize_AccSelected()
            If IS_NEW_ACC() Then
                OPENXML_FillData_NEW()
            Else
                AccessoriesFillData()
            End If
        ElseIf Utils.IsUser("MELREMEX") Then
            Using FrmAcc As New AccGrid_MELREMEX()
                FrmAcc.ShowDialog()
            End Using
        ElseIf Utils.IsUser("JALRAREL") Then
            Using FrmAcc As New AccGrid_JALRAREL()
                FrmAcc.ShowDialog()
            End Using
        ElseIf (Utils.IS_SK Or Utils.IS_SKECM()) And (Utils.IsUser("FAIR")) Then
            Using FrmAcc As New AccGrid_NEW()
                FrmAcc.ShowDialog()
            End Using
        ElseIf Utils.IS_CRSL() Or Utils.IS_CRSL_ECM() Or Utils.IS_MTL_ECM() Then
            Using FrmAcc As New AccGrid_NEW()
                FrmAcc.ShowDialog()
            End Using
        ElseIf Utils.IS_CFR OR Utils.IS_CFF_ECM OR Utils.IS_SKJECM then
            Using FrmAcc As New AccGrid_NEW()
                FrmAcc.ShowDialog()
            End Using
        Else
            AccGrid.ShowDialog()
        End If
    End Sub
    ''' <summary>
    ''' Closes at most four open forms, each time the first one in the list, and pumps messages
    ''' after each close. It then ends the process with exit code 1; any exception falls back to the
    ''' same exit.
    ''' </summary>
    Public Sub ExitProg()
        Try
            GC.Collect()
            My.Application.DoEvents()
            If My.Application.OpenForms.Count > 0 Then My.Application.OpenForms(0).Close()
            My.Application.DoEvents()
            If My.Application.OpenForms.Count > 0 Then My.Application.OpenForms(0).Close()
            My.Application.DoEvents()
            If My.Application.OpenForms.Count > 0 Then My.Application.OpenForms(0).Close()
            My.Application.DoEvents()
            If My.Application.OpenForms.Count > 0 Then My.Application.OpenForms(0).Close()
            My.Application.DoEvents()
            Application.Exit()
            My.Application.DoEvents()
            ' Environment.Exit ends the process, so the DoEvents after it does not run.
            Environment.Exit(1)
            My.Application.DoEvents()
        Catch ex As Exception
            Dim erstr As String
            erstr = ex.ToString
            Application.Exit()
            Environment.Exit(1)
        End Try
    End Sub

    ''' <summary>
    ''' Maps a button index to the key the main loop reads, then closes the calling form. 1 gives 4,
    ''' which no branch matches, so the loop steps forward; 2 gives 10 to step back; 3 gives -10 to
    ''' restart at page 1; 4 gives &amp;H7987 to end. Any other index leaves both the key and the
    ''' form unchanged.
    ''' </summary>
    Public Sub SetReqNextStep(ByRef Index As Short,ByRef theform As System.Windows.Forms.Form)
        If Index = 1 Then
            Parm.PressedKey = 4
            theform.close
        ElseIf Index = 2 Then
            Parm.PressedKey = 10
            theform.close
        ElseIf Index = 3 Then
            Parm.PressedKey = -10
            theform.close
        ElseIf Index = 4 Then
            Parm.PressedKey = &H7987
            theform.close
        End If
    End Sub
End Module
