''' <summary>
''' Form for editing the user's profile and export preferences, kept in My_Settings. Load fills the
''' labels and lists, copies the stored values into the controls and decides which controls are
''' visible. Typing in the user-code box can change User_Internal or User_Internal_MELREMEX right
''' away. FormClosing writes every field back, refuses to close while a required field is empty, and
''' only then saves. CLICKSTOP is shared state: it is -1 while Load fills the controls and 0
''' afterwards, so setting the stored code during Load triggers no check and no message.
''' </summary>
Friend Class UserData
    Inherits System.Windows.Forms.Form
    Private CLICKSTOP As Short

    Private Sub UserData_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Fields go into My_Settings before validation, so when the close is cancelled the
        ' in-memory settings already hold the edits, though Save has not run.
        My_Settings.Nome = Trim(Me.TextNome.Text)
        My_Settings.Cognome = Trim(Me.TextCognome.Text)
        My_Settings.Societa = Trim(Me.TextSocieta.Text)
        My_Settings.Indirizzo = Trim(Me.TextIndirizzo.Text)
        My_Settings.CAP = Trim(Me.TextCAP.Text)
        My_Settings.Citta = Trim(Me.TextCitta.Text)
        My_Settings.Provincia = Trim(Me.TextProvincia.Text)
        My_Settings.Stato = Trim(Me.TextStato.Text)
        My_Settings.Telefono = Trim(Me.TextTelefono.Text)
        My_Settings.Fax = Trim(Me.TextFax.Text)
        My_Settings.Email = Trim(Me.TextEmail.Text)
        My_Settings.AgenziaGarrerel = Trim(Me.TextAgenzia.Text)
        My_Settings.PercorsoArchiviazioneProgetti = Trim(Me.TextArchiviazione.Text)
        My_Settings.CodiceUtente = Trim(Me.TextCodice_utente.Text)
        TOLERANCE_INDEX = Me.ListTolerance.SelectedIndex
        ' No selection gives -1, which falls back to 2, the same default Load uses for an
        ' out-of-range stored index.
        If TOLERANCE_INDEX < 0 Then TOLERANCE_INDEX = 2
        My_Settings.TOLERANCE_INDEX = TOLERANCE_INDEX
        ' With neither item selected, the stored separator is left as it was.
        If lst_ExcelDecimalSeparator.SelectedIndex = 0 Then
            My_Settings.ExcelDecimalSeparator = ","
        ElseIf lst_ExcelDecimalSeparator.SelectedIndex = 1 Then
            My_Settings.ExcelDecimalSeparator = "."
        End If
        My_Settings.PrintUserData = Me.ChkInclude_user_data.Checked
        TYPE2_EXCEL_EXPORT = Me.ChkExcel_export.Checked
        My_Settings.TYPE2_EXCEL_EXPORT = TYPE2_EXCEL_EXPORT
        ' The list is zero-based but XCEL_LANGS is read from 1. The first item gives 0+1=1, and no
        ' selection gives -1+1=0, which is raised to 1.
        XCEL_LANG_NUM = Me.ListEXCEL_lang.SelectedIndex + 1
        If XCEL_LANG_NUM < 1 Then XCEL_LANG_NUM = 1
        My_Settings.ExcelLanguage = XCEL_LANGS(XCEL_LANG_NUM)
        My_Settings.RATIO_EUR_CHF2 = DecP(Text_EUR_CHF.Text)
        ' The index follows Load's item order, 0 for EUR and 1 for CHF. No selection stores -1,
        ' which Load later shows as CHF because every nonzero code maps to item 1.
        My_Settings.CURRENCY_CODE = List_currency.SelectedIndex
        CURRENCY_CODE = List_currency.SelectedIndex

        ' The checks run in this order and stop at the first empty field, which gets the focus
        ' while e.Cancel keeps the form open. Because values were trimmed, spaces alone count as
        ' empty. Address, postcode, city, province, country, fax and agency may stay empty.
        If My_Settings.Nome = "" Then
            MsgBox("Dare un valore per: " & Me.Label_Nome.Text)
            Me.TextNome.Select()
            e.Cancel = True
            Exit Sub
        ElseIf My_Settings.Cognome = "" Then
            MsgBox("Dare un valore per: " & Me.Label_Cognome.Text)
            Me.TextCognome.Select()
            e.Cancel = True
            Exit Sub
        ElseIf My_Settings.Societa = "" Then
            MsgBox("Dare un valore per: " & Me.LabelSocieta.Text)
            Me.TextSocieta.Select()
            e.Cancel = True
            Exit Sub
        ElseIf My_Settings.Telefono = "" Then
            MsgBox("Dare un valore per: " & Me.LabelTelefono.Text)
            Me.TextTelefono.Select()
            e.Cancel = True
            Exit Sub
        ElseIf My_Settings.Email = "" Then
            MsgBox("Dare un valore per: " & Me.LabelEmail.Text)
            Me.TextEmail.Select()
            e.Cancel = True
            Exit Sub
        ElseIf My_Settings.PercorsoArchiviazioneProgetti = "" Then
            MsgBox("Dare un valore per: " & Me.LabelArchiviazione.Text)
            Me.TextArchiviazione.Select()
            e.Cancel = True
            Exit Sub
        End If
        My_Settings.CodiceUtente = Trim(Me.TextCodice_utente.Text)
        ' Only the flag for the matching branch is set; the other flag keeps its value. MELREMEX
        ' users are compared with "TR", all others with Pass_Word.
        If IsUser("MELREMEX") Then
            If My_Settings.CodiceUtente = "TR" Then
                User_Internal_MELREMEX = True
            Else
                User_Internal_MELREMEX = False
            End If
        Else
            If My_Settings.CodiceUtente = Pass_Word Then
                User_Internal = True
            Else
                User_Internal = False
            End If
        End If
        ' Save is reached only when all six required fields are filled.
        My_Settings.Save()
        InOff.Agente = My_Settings.AgenziaGarrerel
    End Sub

    ''' <summary>
    ''' For users other than MELREMEX, nothing changes until the typed code has the same length as
    ''' Pass_Word. For example, with a 6-character Pass_Word, the first 5 keystrokes leave
    ''' User_Internal and the visible controls as they were.
    ''' </summary>
    Private Sub TextBox14_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextCodice_utente.TextChanged
        ' Skipped while Load is filling the controls.
        If CLICKSTOP = 0 Then
            Dim s As String = Trim(TextCodice_utente.Text)
            If IsUser("MELREMEX") Then
                ' The flag is recomputed on every keystroke, and the message appears each time the
                ' trimmed text becomes exactly "TR".
                If s.CompareTo("TR") = 0 Then
                    User_Internal_MELREMEX = True
                    MessageBox.Show("The user's personal code has been recognized!")
                Else
                    User_Internal_MELREMEX = False
                End If
            Else
                If s.Length = Pass_Word.Length Then
                    ' On a match the code is stored at once, the rate box is shown and receives
                    ' the focus.
                    If s = Pass_Word Then
                        My_Settings.CodiceUtente = Trim(Me.TextCodice_utente.Text)
                        User_Internal = True
                        MessageBox.Show("Il codice è stato accettato")
                        Set_Controls_For_Internal_User()
                        Text_EUR_CHF.Focus()
                    Else
                        ' A wrong code of the right length hides the rate controls again.
                        User_Internal = False
                        Set_Controls_For_Internal_User()
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub UserData_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim I, J As Integer

        CLICKSTOP = -1

        SetFormIcon(Me)

        ' The FramLin calls here and further down run in one fixed sequence after FrameParm(96).
        ' Adding, removing or reordering any of them shifts the text every later label or list
        ' item receives.
        FrameParm(96)
        Label_Nome.Text = FramLin()
        Label_Cognome.Text = FramLin()
        LabelSocieta.Text = FramLin()
        LabelIndirizzo.Text = FramLin()
        LabelCAP.Text = FramLin()
        LabelCitta.Text = FramLin()
        LabelProvincia.Text = FramLin()
        LabelStato.Text = FramLin()
        LabelTelefono.Text = FramLin()
        LabelFax.Text = FramLin()
        LabelEmail.Text = FramLin()
        LabelAgenzia.Text = FramLin()
        LabelArchiviazione.Text = FramLin()
        LabelEXCEL_lang.Text = FramLin()
        LabelInclude_user_data.Text = FramLin()
        LabelTolerance.Text = FramLin()
        LabelExcel_export.Text = FramLin()
        LabelDato_obbligatorio.Text = FramLin()
        LabelCodice_utente.Text = FramLin()
        Label_EUR_CHF.Text = FramLin()
        Label_currency.Text = FramLin()

        TextNome.Text = My_Settings.Nome
        TextCognome.Text = My_Settings.Cognome
        TextSocieta.Text = My_Settings.Societa
        TextIndirizzo.Text = My_Settings.Indirizzo
        TextCAP.Text = My_Settings.CAP
        TextCitta.Text = My_Settings.Citta
        TextProvincia.Text = My_Settings.Provincia
        TextStato.Text = My_Settings.Stato
        TextTelefono.Text = My_Settings.Telefono
        TextFax.Text = My_Settings.Fax
        TextEmail.Text = My_Settings.Email
        TextAgenzia.Text = My_Settings.AgenziaGarrerel
        TextCodice_utente.Text = My_Settings.CodiceUtente
        TextArchiviazione.Text = My_Settings.PercorsoArchiviazioneProgetti
        Text_EUR_CHF.Text = My_Settings.RATIO_EUR_CHF2.ToString()

        ' An empty stored path defaults to a folder named after PROG_USER.
        If TextArchiviazione.Text = "" Then TextArchiviazione.Text = "c:\software_fc\" & PROG_USER

        ' Dir returns "" when the folder is missing, and MkDir then creates it. Any error is
        ' swallowed, so the form still opens; closing only checks that the path is not empty.
        Try
            If Dir(TextArchiviazione.Text, FileAttribute.Directory) = "" Then
                MkDir(TextArchiviazione.Text)
            End If
        Catch ex As Exception

        End Try

        ListEXCEL_lang.Items.Clear()

        ' Element 0 of XCEL_LANGS is never listed. J = I - 1 turns the array index into a list
        ' index, the inverse of the +1 in FormClosing. J stays 0 when nothing matches, which
        ' selects the first language.
        For I = 1 To UBound(XCEL_LANGS)
            ListEXCEL_lang.Items.Add(XCEL_LANGS(I))
            If XCEL_LANGS(I) = My_Settings.ExcelLanguage Then J = I - 1
        Next
        ListEXCEL_lang.SelectedIndex = J
        ChkInclude_user_data.Text = ""
        ChkInclude_user_data.Checked = My_Settings.PrintUserData
        ChkExcel_export.Checked = My_Settings.TYPE2_EXCEL_EXPORT

        ListTolerance.Items.Clear()
        ListTolerance.Items.Add(FramLin())
        ListTolerance.Items.Add(FramLin())
        ListTolerance.Items.Add(FramLin())
        ListTolerance.Items.Add(FramLin())
        ListTolerance.Items.Add(FramLin())
        I = My_Settings.TOLERANCE_INDEX
        ' Only 0 to 4 are valid for the five items added above; anything else selects item 2.
        If I < 0 Or I > (ListTolerance.Items.Count - 1) Then I = 2
        ListTolerance.SelectedIndex = I

        TXT_Decimal_Sep.Text = FramLin()
        lst_ExcelDecimalSeparator.Items.Clear()
        lst_ExcelDecimalSeparator.Items.Add(FramLin())
        lst_ExcelDecimalSeparator.Items.Add(FramLin())
        ' Any separator other than "," selects the second item.
        If ExcelDecimalSeparator() = "," Then
            lst_ExcelDecimalSeparator.SelectedIndex = 0
        Else
            lst_ExcelDecimalSeparator.SelectedIndex = 1
        End If

        List_currency.Items.Clear()
        List_currency.Items.Add("EUR")
        List_currency.Items.Add("CHF")
        ' Any stored code other than 0 shows CHF.
        If My_Settings.CURRENCY_CODE = 0 Then
            List_currency.SelectedIndex = 0
        Else
            List_currency.SelectedIndex = 1
        End If

        ' This checks only Pass_Word. The MELREMEX code is not checked here.
        User_Internal = False
        If My_Settings.CodiceUtente = Pass_Word Then User_Internal = True
        '
        I = 0
        TextNome.TabIndex = I : I += 1
        TextCognome.TabIndex = I : I += 1
        TextSocieta.TabIndex = I : I += 1
        TextIndirizzo.TabIndex = I : I += 1
        TextCAP.TabIndex = I : I += 1
        TextCitta.TabIndex = I : I += 1
        TextProvincia.TabIndex = I : I += 1
        TextStato.TabIndex = I : I += 1
        TextTelefono.TabIndex = I : I += 1
        TextFax.TabIndex = I : I += 1
        TextEmail.TabIndex = I : I += 1
        TextAgenzia.TabIndex = I : I += 1
        TextArchiviazione.TabIndex = I : I += 1
        ListEXCEL_lang.TabIndex = I : I += 1
        ChkInclude_user_data.TabIndex = I : I += 1
        ListTolerance.TabIndex = I : I += 1
        ChkExcel_export.TabIndex = I : I += 1
        TextCodice_utente.TabIndex = I : I += 1
        Text_EUR_CHF.TabIndex = I : I += 1
        List_currency.TabIndex = I : I += 1

        ' Visibility is set from the flag computed just above, before the code box starts reacting
        ' to edits.
        Set_Controls_For_Internal_User()

        TextNome.Focus()

        ' From here on, every change to the user-code box is checked.
        CLICKSTOP = 0
    End Sub

    Private Sub Cmd11_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Cmd11.Click
        Me.Close()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        FolderBrowserDialog1.SelectedPath = TextArchiviazione.Text
        FolderBrowserDialog1.Description = LabelArchiviazione.Text
        FolderBrowserDialog1.ShowNewFolderButton = True
        ' On cancel the previous path stays in the text box, and Parm.PressedKey is set to 10.
        If FolderBrowserDialog1.ShowDialog() <> Windows.Forms.DialogResult.OK Then
            Parm.PressedKey = 10
            MsgBox("Must select valid folder!")
        Else
            TextArchiviazione.Text = FolderBrowserDialog1.SelectedPath
        End If

    End Sub

    Private Sub TextBox0_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextNome.GotFocus, TextCognome.GotFocus, TextSocieta.GotFocus, TextIndirizzo.GotFocus, TextCAP.GotFocus, TextCitta.GotFocus, TextProvincia.GotFocus, TextStato.GotFocus, TextTelefono.GotFocus, TextFax.GotFocus, TextEmail.GotFocus, TextAgenzia.GotFocus, Text_EUR_CHF.GotFocus, TextArchiviazione.GotFocus, TextCodice_utente.GotFocus
        ' All text is selected when a box gets the focus, so typing replaces the old value instead
        ' of appending to it.
        DirectCast(sender, System.Windows.Forms.TextBox).SelectAll()
    End Sub

    Private Sub Set_Controls_For_Internal_User()

        ' Currency controls are hidden only when IsUser is true for this name list, and shown in
        ' every other case.
        If IsUser("CYBETEC MILAZO FAIR JALRAREL DRAVIRIA") Then
            List_currency.Visible = False
            Label_currency.Visible = False
        Else
            List_currency.Visible = True
            Label_currency.Visible = True
        End If

        ' The exchange-rate controls follow User_Internal only. A matching MELREMEX code does not
        ' reveal them.
        If User_Internal Then
            Label_EUR_CHF.Visible = True
            Text_EUR_CHF.Visible = True
        Else
            Label_EUR_CHF.Visible = False
            Text_EUR_CHF.Visible = False
        End If
    End Sub

End Class
