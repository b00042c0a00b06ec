<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UserData
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Cmd11 = New System.Windows.Forms.Button()
        Me.Frame12 = New System.Windows.Forms.GroupBox()
        Me.Text_EUR_CHF = New System.Windows.Forms.TextBox()
        Me.Label_EUR_CHF = New System.Windows.Forms.Label()
        Me.lst_ExcelDecimalSeparator = New System.Windows.Forms.ComboBox()
        Me.TXT_Decimal_Sep = New System.Windows.Forms.Label()
        Me.ChkExcel_export = New System.Windows.Forms.CheckBox()
        Me.LabelExcel_export = New System.Windows.Forms.Label()
        Me.ListTolerance = New System.Windows.Forms.ComboBox()
        Me.LabelTolerance = New System.Windows.Forms.Label()
        Me.ChkInclude_user_data = New System.Windows.Forms.CheckBox()
        Me.LabelInclude_user_data = New System.Windows.Forms.Label()
        Me.ListEXCEL_lang = New System.Windows.Forms.ComboBox()
        Me.LabelEXCEL_lang = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.LabelDato_obbligatorio = New System.Windows.Forms.Label()
        Me.TextArchiviazione = New System.Windows.Forms.TextBox()
        Me.LabelArchiviazione = New System.Windows.Forms.Label()
        Me.TextAgenzia = New System.Windows.Forms.TextBox()
        Me.TextEmail = New System.Windows.Forms.TextBox()
        Me.TextFax = New System.Windows.Forms.TextBox()
        Me.TextTelefono = New System.Windows.Forms.TextBox()
        Me.TextStato = New System.Windows.Forms.TextBox()
        Me.TextProvincia = New System.Windows.Forms.TextBox()
        Me.TextCitta = New System.Windows.Forms.TextBox()
        Me.TextCAP = New System.Windows.Forms.TextBox()
        Me.TextIndirizzo = New System.Windows.Forms.TextBox()
        Me.TextSocieta = New System.Windows.Forms.TextBox()
        Me.TextCognome = New System.Windows.Forms.TextBox()
        Me.LabelAgenzia = New System.Windows.Forms.Label()
        Me.LabelEmail = New System.Windows.Forms.Label()
        Me.LabelFax = New System.Windows.Forms.Label()
        Me.LabelTelefono = New System.Windows.Forms.Label()
        Me.LabelStato = New System.Windows.Forms.Label()
        Me.LabelProvincia = New System.Windows.Forms.Label()
        Me.LabelCitta = New System.Windows.Forms.Label()
        Me.LabelCAP = New System.Windows.Forms.Label()
        Me.LabelIndirizzo = New System.Windows.Forms.Label()
        Me.LabelSocieta = New System.Windows.Forms.Label()
        Me.Label_Cognome = New System.Windows.Forms.Label()
        Me.TextNome = New System.Windows.Forms.TextBox()
        Me.Label_Nome = New System.Windows.Forms.Label()
        Me.TextCodice_utente = New System.Windows.Forms.TextBox()
        Me.LabelCodice_utente = New System.Windows.Forms.Label()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.Label_currency = New System.Windows.Forms.Label()
        Me.List_currency = New System.Windows.Forms.ComboBox()
        Me.Frame12.SuspendLayout()
        Me.SuspendLayout()
        '
        'Cmd11
        '
        Me.Cmd11.BackColor = System.Drawing.SystemColors.Control
        Me.Cmd11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Cmd11.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Cmd11.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cmd11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Cmd11.Image = My.Resources.Resources.lc06300
        Me.Cmd11.Location = New System.Drawing.Point(891, 566)
        Me.Cmd11.Margin = New System.Windows.Forms.Padding(4)
        Me.Cmd11.Name = "Cmd11"
        Me.Cmd11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Cmd11.Size = New System.Drawing.Size(85, 34)
        Me.Cmd11.TabIndex = 6
        Me.Cmd11.TabStop = False
        Me.Cmd11.UseVisualStyleBackColor = False
        '
        'Frame12
        '
        Me.Frame12.BackColor = System.Drawing.SystemColors.Control
        Me.Frame12.Controls.Add(Me.List_currency)
        Me.Frame12.Controls.Add(Me.Label_currency)
        Me.Frame12.Controls.Add(Me.Text_EUR_CHF)
        Me.Frame12.Controls.Add(Me.Label_EUR_CHF)
        Me.Frame12.Controls.Add(Me.lst_ExcelDecimalSeparator)
        Me.Frame12.Controls.Add(Me.TXT_Decimal_Sep)
        Me.Frame12.Controls.Add(Me.ChkExcel_export)
        Me.Frame12.Controls.Add(Me.LabelExcel_export)
        Me.Frame12.Controls.Add(Me.ListTolerance)
        Me.Frame12.Controls.Add(Me.LabelTolerance)
        Me.Frame12.Controls.Add(Me.ChkInclude_user_data)
        Me.Frame12.Controls.Add(Me.LabelInclude_user_data)
        Me.Frame12.Controls.Add(Me.ListEXCEL_lang)
        Me.Frame12.Controls.Add(Me.LabelEXCEL_lang)
        Me.Frame12.Controls.Add(Me.Cmd11)
        Me.Frame12.Controls.Add(Me.Button1)
        Me.Frame12.Controls.Add(Me.LabelDato_obbligatorio)
        Me.Frame12.Controls.Add(Me.TextArchiviazione)
        Me.Frame12.Controls.Add(Me.LabelArchiviazione)
        Me.Frame12.Controls.Add(Me.TextAgenzia)
        Me.Frame12.Controls.Add(Me.TextEmail)
        Me.Frame12.Controls.Add(Me.TextFax)
        Me.Frame12.Controls.Add(Me.TextTelefono)
        Me.Frame12.Controls.Add(Me.TextStato)
        Me.Frame12.Controls.Add(Me.TextProvincia)
        Me.Frame12.Controls.Add(Me.TextCitta)
        Me.Frame12.Controls.Add(Me.TextCAP)
        Me.Frame12.Controls.Add(Me.TextIndirizzo)
        Me.Frame12.Controls.Add(Me.TextSocieta)
        Me.Frame12.Controls.Add(Me.TextCognome)
        Me.Frame12.Controls.Add(Me.LabelAgenzia)
        Me.Frame12.Controls.Add(Me.LabelEmail)
        Me.Frame12.Controls.Add(Me.LabelFax)
        Me.Frame12.Controls.Add(Me.LabelTelefono)
        Me.Frame12.Controls.Add(Me.LabelStato)
        Me.Frame12.Controls.Add(Me.LabelProvincia)
        Me.Frame12.Controls.Add(Me.LabelCitta)
        Me.Frame12.Controls.Add(Me.LabelCAP)
        Me.Frame12.Controls.Add(Me.LabelIndirizzo)
        Me.Frame12.Controls.Add(Me.LabelSocieta)
        Me.Frame12.Controls.Add(Me.Label_Cognome)
        Me.Frame12.Controls.Add(Me.TextNome)
        Me.Frame12.Controls.Add(Me.Label_Nome)
        Me.Frame12.Controls.Add(Me.TextCodice_utente)
        Me.Frame12.Controls.Add(Me.LabelCodice_utente)
        Me.Frame12.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame12.Location = New System.Drawing.Point(16, -6)
        Me.Frame12.Margin = New System.Windows.Forms.Padding(4)
        Me.Frame12.Name = "Frame12"
        Me.Frame12.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame12.Size = New System.Drawing.Size(980, 604)
        Me.Frame12.TabIndex = 12
        Me.Frame12.TabStop = False
        '
        'Text_EUR_CHF
        '
        Me.Text_EUR_CHF.AcceptsReturn = True
        Me.Text_EUR_CHF.BackColor = System.Drawing.SystemColors.Window
        Me.Text_EUR_CHF.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Text_EUR_CHF.Font = New System.Drawing.Font("Microsoft Sans Serif", 17.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.Text_EUR_CHF.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Text_EUR_CHF.Location = New System.Drawing.Point(246, 565)
        Me.Text_EUR_CHF.Margin = New System.Windows.Forms.Padding(4)
        Me.Text_EUR_CHF.MaxLength = 0
        Me.Text_EUR_CHF.Name = "TextBox15"
        Me.Text_EUR_CHF.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text_EUR_CHF.Size = New System.Drawing.Size(186, 27)
        Me.Text_EUR_CHF.TabIndex = 44
        Me.Text_EUR_CHF.Text = "1,20"
        '
        'Label_EUR_CHF
        '
        Me.Label_EUR_CHF.BackColor = System.Drawing.SystemColors.Control
        Me.Label_EUR_CHF.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label_EUR_CHF.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label_EUR_CHF.Font = New System.Drawing.Font("Microsoft Sans Serif", 17.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.Label_EUR_CHF.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label_EUR_CHF.Location = New System.Drawing.Point(5, 562)
        Me.Label_EUR_CHF.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label_EUR_CHF.Name = "Label15"
        Me.Label_EUR_CHF.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label_EUR_CHF.Size = New System.Drawing.Size(433, 32)
        Me.Label_EUR_CHF.TabIndex = 43
        Me.Label_EUR_CHF.Text = "Cambio EUR/CHF"
        Me.Label_EUR_CHF.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lst_ExcelDecimalSeparator
        '
        Me.lst_ExcelDecimalSeparator.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lst_ExcelDecimalSeparator.Font = New System.Drawing.Font("Microsoft Sans Serif", 17.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.lst_ExcelDecimalSeparator.FormattingEnabled = True
        Me.lst_ExcelDecimalSeparator.Items.AddRange(New Object() {"Comma [ , ]", "Point [ . ]"})
        Me.lst_ExcelDecimalSeparator.Location = New System.Drawing.Point(837, 436)
        Me.lst_ExcelDecimalSeparator.Margin = New System.Windows.Forms.Padding(4)
        Me.lst_ExcelDecimalSeparator.Name = "lst_ExcelDecimalSeparator"
        Me.lst_ExcelDecimalSeparator.Size = New System.Drawing.Size(131, 28)
        Me.lst_ExcelDecimalSeparator.TabIndex = 42
        '
        'TXT_Decimal_Sep
        '
        Me.TXT_Decimal_Sep.BackColor = System.Drawing.SystemColors.Control
        Me.TXT_Decimal_Sep.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.TXT_Decimal_Sep.Cursor = System.Windows.Forms.Cursors.Default
        Me.TXT_Decimal_Sep.Font = New System.Drawing.Font("Microsoft Sans Serif", 17.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.TXT_Decimal_Sep.ForeColor = System.Drawing.SystemColors.ControlText
        Me.TXT_Decimal_Sep.Location = New System.Drawing.Point(441, 432)
        Me.TXT_Decimal_Sep.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.TXT_Decimal_Sep.Name = "TXT_Decimal_Sep"
        Me.TXT_Decimal_Sep.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TXT_Decimal_Sep.Size = New System.Drawing.Size(535, 32)
        Me.TXT_Decimal_Sep.TabIndex = 41
        Me.TXT_Decimal_Sep.Text = "TXT_Decimal_Sep"
        Me.TXT_Decimal_Sep.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ChkExcel_export
        '
        Me.ChkExcel_export.AutoSize = True
        Me.ChkExcel_export.Location = New System.Drawing.Point(409, 506)
        Me.ChkExcel_export.Margin = New System.Windows.Forms.Padding(4)
        Me.ChkExcel_export.Name = "CheckBox12D"
        Me.ChkExcel_export.Size = New System.Drawing.Size(15, 14)
        Me.ChkExcel_export.TabIndex = 39
        Me.ChkExcel_export.UseVisualStyleBackColor = True
        '
        'LabelExcel_export
        '
        Me.LabelExcel_export.BackColor = System.Drawing.SystemColors.Control
        Me.LabelExcel_export.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LabelExcel_export.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelExcel_export.Font = New System.Drawing.Font("Microsoft Sans Serif", 17.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.LabelExcel_export.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelExcel_export.Location = New System.Drawing.Point(5, 497)
        Me.LabelExcel_export.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelExcel_export.Name = "Label12D"
        Me.LabelExcel_export.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelExcel_export.Size = New System.Drawing.Size(433, 32)
        Me.LabelExcel_export.TabIndex = 38
        Me.LabelExcel_export.Text = "TYPE-2 excel export"
        Me.LabelExcel_export.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ListTolerance
        '
        Me.ListTolerance.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ListTolerance.Font = New System.Drawing.Font("Microsoft Sans Serif", 17.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.ListTolerance.FormattingEnabled = True
        Me.ListTolerance.Location = New System.Drawing.Point(837, 468)
        Me.ListTolerance.Margin = New System.Windows.Forms.Padding(4)
        Me.ListTolerance.Name = "ListBox12C"
        Me.ListTolerance.Size = New System.Drawing.Size(131, 28)
        Me.ListTolerance.TabIndex = 37
        '
        'LabelTolerance
        '
        Me.LabelTolerance.BackColor = System.Drawing.SystemColors.Control
        Me.LabelTolerance.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LabelTolerance.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelTolerance.Font = New System.Drawing.Font("Microsoft Sans Serif", 17.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.LabelTolerance.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelTolerance.Location = New System.Drawing.Point(440, 465)
        Me.LabelTolerance.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelTolerance.Name = "Label12C"
        Me.LabelTolerance.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelTolerance.Size = New System.Drawing.Size(536, 32)
        Me.LabelTolerance.TabIndex = 36
        Me.LabelTolerance.Text = "TOLERANCE"
        Me.LabelTolerance.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ChkInclude_user_data
        '
        Me.ChkInclude_user_data.AutoSize = True
        Me.ChkInclude_user_data.Location = New System.Drawing.Point(409, 473)
        Me.ChkInclude_user_data.Margin = New System.Windows.Forms.Padding(4)
        Me.ChkInclude_user_data.Name = "CheckBox12B"
        Me.ChkInclude_user_data.Size = New System.Drawing.Size(15, 14)
        Me.ChkInclude_user_data.TabIndex = 35
        Me.ChkInclude_user_data.UseVisualStyleBackColor = True
        '
        'LabelInclude_user_data
        '
        Me.LabelInclude_user_data.BackColor = System.Drawing.SystemColors.Control
        Me.LabelInclude_user_data.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LabelInclude_user_data.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelInclude_user_data.Font = New System.Drawing.Font("Microsoft Sans Serif", 17.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.LabelInclude_user_data.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelInclude_user_data.Location = New System.Drawing.Point(5, 465)
        Me.LabelInclude_user_data.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelInclude_user_data.Name = "Label12B"
        Me.LabelInclude_user_data.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelInclude_user_data.Size = New System.Drawing.Size(433, 32)
        Me.LabelInclude_user_data.TabIndex = 34
        Me.LabelInclude_user_data.Text = "Include user data"
        Me.LabelInclude_user_data.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ListEXCEL_lang
        '
        Me.ListEXCEL_lang.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ListEXCEL_lang.DropDownWidth = 300
        Me.ListEXCEL_lang.Font = New System.Drawing.Font("Microsoft Sans Serif", 17.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.ListEXCEL_lang.FormattingEnabled = True
        Me.ListEXCEL_lang.Location = New System.Drawing.Point(246, 436)
        Me.ListEXCEL_lang.Margin = New System.Windows.Forms.Padding(4)
        Me.ListEXCEL_lang.Name = "ListBox12A"
        Me.ListEXCEL_lang.Size = New System.Drawing.Size(186, 28)
        Me.ListEXCEL_lang.TabIndex = 33
        '
        'LabelEXCEL_lang
        '
        Me.LabelEXCEL_lang.BackColor = System.Drawing.SystemColors.Control
        Me.LabelEXCEL_lang.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LabelEXCEL_lang.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelEXCEL_lang.Font = New System.Drawing.Font("Microsoft Sans Serif", 17.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.LabelEXCEL_lang.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelEXCEL_lang.Location = New System.Drawing.Point(5, 433)
        Me.LabelEXCEL_lang.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelEXCEL_lang.Name = "Label12A"
        Me.LabelEXCEL_lang.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelEXCEL_lang.Size = New System.Drawing.Size(433, 32)
        Me.LabelEXCEL_lang.TabIndex = 32
        Me.LabelEXCEL_lang.Text = "Excel language"
        Me.LabelEXCEL_lang.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Button1
        '
        Me.Button1.Image = My.Resources.Resources.cartella
        Me.Button1.Location = New System.Drawing.Point(384, 401)
        Me.Button1.Margin = New System.Windows.Forms.Padding(4)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(48, 33)
        Me.Button1.TabIndex = 7
        Me.Button1.TabStop = False
        Me.Button1.UseVisualStyleBackColor = True
        '
        'LabelDato_obbligatorio
        '
        Me.LabelDato_obbligatorio.BackColor = System.Drawing.SystemColors.Control
        Me.LabelDato_obbligatorio.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LabelDato_obbligatorio.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelDato_obbligatorio.Font = New System.Drawing.Font("Microsoft Sans Serif", 17.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.LabelDato_obbligatorio.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelDato_obbligatorio.Location = New System.Drawing.Point(440, 497)
        Me.LabelDato_obbligatorio.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelDato_obbligatorio.Name = "Label13"
        Me.LabelDato_obbligatorio.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelDato_obbligatorio.Size = New System.Drawing.Size(536, 32)
        Me.LabelDato_obbligatorio.TabIndex = 31
        Me.LabelDato_obbligatorio.Text = "l13"
        Me.LabelDato_obbligatorio.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TextArchiviazione
        '
        Me.TextArchiviazione.AcceptsReturn = True
        Me.TextArchiviazione.BackColor = System.Drawing.SystemColors.Window
        Me.TextArchiviazione.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TextArchiviazione.Font = New System.Drawing.Font("Microsoft Sans Serif", 17.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.TextArchiviazione.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TextArchiviazione.Location = New System.Drawing.Point(440, 406)
        Me.TextArchiviazione.Margin = New System.Windows.Forms.Padding(4)
        Me.TextArchiviazione.MaxLength = 0
        Me.TextArchiviazione.Name = "TextBox12"
        Me.TextArchiviazione.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TextArchiviazione.Size = New System.Drawing.Size(528, 27)
        Me.TextArchiviazione.TabIndex = 30
        Me.TextArchiviazione.Text = " t10"
        '
        'LabelArchiviazione
        '
        Me.LabelArchiviazione.BackColor = System.Drawing.SystemColors.Control
        Me.LabelArchiviazione.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LabelArchiviazione.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelArchiviazione.Font = New System.Drawing.Font("Microsoft Sans Serif", 17.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.LabelArchiviazione.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelArchiviazione.Location = New System.Drawing.Point(5, 401)
        Me.LabelArchiviazione.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelArchiviazione.Name = "Label12"
        Me.LabelArchiviazione.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelArchiviazione.Size = New System.Drawing.Size(971, 32)
        Me.LabelArchiviazione.TabIndex = 29
        Me.LabelArchiviazione.Text = "archivio"
        Me.LabelArchiviazione.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TextAgenzia
        '
        Me.TextAgenzia.AcceptsReturn = True
        Me.TextAgenzia.BackColor = System.Drawing.SystemColors.Window
        Me.TextAgenzia.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TextAgenzia.Font = New System.Drawing.Font("Microsoft Sans Serif", 17.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.TextAgenzia.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TextAgenzia.Location = New System.Drawing.Point(440, 374)
        Me.TextAgenzia.Margin = New System.Windows.Forms.Padding(4)
        Me.TextAgenzia.MaxLength = 0
        Me.TextAgenzia.Name = "TextBox11"
        Me.TextAgenzia.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TextAgenzia.Size = New System.Drawing.Size(528, 27)
        Me.TextAgenzia.TabIndex = 28
        Me.TextAgenzia.Text = " t10"
        '
        'TextEmail
        '
        Me.TextEmail.AcceptsReturn = True
        Me.TextEmail.BackColor = System.Drawing.SystemColors.Window
        Me.TextEmail.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TextEmail.Font = New System.Drawing.Font("Microsoft Sans Serif", 17.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.TextEmail.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TextEmail.Location = New System.Drawing.Point(440, 342)
        Me.TextEmail.Margin = New System.Windows.Forms.Padding(4)
        Me.TextEmail.MaxLength = 0
        Me.TextEmail.Name = "TextBox10"
        Me.TextEmail.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TextEmail.Size = New System.Drawing.Size(528, 27)
        Me.TextEmail.TabIndex = 27
        Me.TextEmail.Text = " t10"
        '
        'TextFax
        '
        Me.TextFax.AcceptsReturn = True
        Me.TextFax.BackColor = System.Drawing.SystemColors.Window
        Me.TextFax.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TextFax.Font = New System.Drawing.Font("Microsoft Sans Serif", 17.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.TextFax.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TextFax.Location = New System.Drawing.Point(440, 310)
        Me.TextFax.Margin = New System.Windows.Forms.Padding(4)
        Me.TextFax.MaxLength = 0
        Me.TextFax.Name = "TextBox9"
        Me.TextFax.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TextFax.Size = New System.Drawing.Size(528, 27)
        Me.TextFax.TabIndex = 26
        Me.TextFax.Text = " t10"
        '
        'TextTelefono
        '
        Me.TextTelefono.AcceptsReturn = True
        Me.TextTelefono.BackColor = System.Drawing.SystemColors.Window
        Me.TextTelefono.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TextTelefono.Font = New System.Drawing.Font("Microsoft Sans Serif", 17.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.TextTelefono.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TextTelefono.Location = New System.Drawing.Point(440, 278)
        Me.TextTelefono.Margin = New System.Windows.Forms.Padding(4)
        Me.TextTelefono.MaxLength = 0
        Me.TextTelefono.Name = "TextBox8"
        Me.TextTelefono.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TextTelefono.Size = New System.Drawing.Size(528, 27)
        Me.TextTelefono.TabIndex = 25
        Me.TextTelefono.Text = " t10"
        '
        'TextStato
        '
        Me.TextStato.AcceptsReturn = True
        Me.TextStato.BackColor = System.Drawing.SystemColors.Window
        Me.TextStato.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TextStato.Font = New System.Drawing.Font("Microsoft Sans Serif", 17.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.TextStato.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TextStato.Location = New System.Drawing.Point(440, 245)
        Me.TextStato.Margin = New System.Windows.Forms.Padding(4)
        Me.TextStato.MaxLength = 0
        Me.TextStato.Name = "TextBox7"
        Me.TextStato.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TextStato.Size = New System.Drawing.Size(528, 27)
        Me.TextStato.TabIndex = 24
        Me.TextStato.Text = " t10"
        '
        'TextProvincia
        '
        Me.TextProvincia.AcceptsReturn = True
        Me.TextProvincia.BackColor = System.Drawing.SystemColors.Window
        Me.TextProvincia.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TextProvincia.Font = New System.Drawing.Font("Microsoft Sans Serif", 17.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.TextProvincia.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TextProvincia.Location = New System.Drawing.Point(440, 214)
        Me.TextProvincia.Margin = New System.Windows.Forms.Padding(4)
        Me.TextProvincia.MaxLength = 0
        Me.TextProvincia.Name = "TextBox6"
        Me.TextProvincia.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TextProvincia.Size = New System.Drawing.Size(528, 27)
        Me.TextProvincia.TabIndex = 23
        Me.TextProvincia.Text = " t10"
        '
        'TextCitta
        '
        Me.TextCitta.AcceptsReturn = True
        Me.TextCitta.BackColor = System.Drawing.SystemColors.Window
        Me.TextCitta.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TextCitta.Font = New System.Drawing.Font("Microsoft Sans Serif", 17.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.TextCitta.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TextCitta.Location = New System.Drawing.Point(440, 182)
        Me.TextCitta.Margin = New System.Windows.Forms.Padding(4)
        Me.TextCitta.MaxLength = 0
        Me.TextCitta.Name = "TextBox5"
        Me.TextCitta.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TextCitta.Size = New System.Drawing.Size(528, 27)
        Me.TextCitta.TabIndex = 22
        Me.TextCitta.Text = " t10"
        '
        'TextCAP
        '
        Me.TextCAP.AcceptsReturn = True
        Me.TextCAP.BackColor = System.Drawing.SystemColors.Window
        Me.TextCAP.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TextCAP.Font = New System.Drawing.Font("Microsoft Sans Serif", 17.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.TextCAP.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TextCAP.Location = New System.Drawing.Point(440, 150)
        Me.TextCAP.Margin = New System.Windows.Forms.Padding(4)
        Me.TextCAP.MaxLength = 0
        Me.TextCAP.Name = "TextBox4"
        Me.TextCAP.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TextCAP.Size = New System.Drawing.Size(528, 27)
        Me.TextCAP.TabIndex = 21
        Me.TextCAP.Text = " t10"
        '
        'TextIndirizzo
        '
        Me.TextIndirizzo.AcceptsReturn = True
        Me.TextIndirizzo.BackColor = System.Drawing.SystemColors.Window
        Me.TextIndirizzo.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TextIndirizzo.Font = New System.Drawing.Font("Microsoft Sans Serif", 17.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.TextIndirizzo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TextIndirizzo.Location = New System.Drawing.Point(440, 118)
        Me.TextIndirizzo.Margin = New System.Windows.Forms.Padding(4)
        Me.TextIndirizzo.MaxLength = 0
        Me.TextIndirizzo.Name = "TextBox3"
        Me.TextIndirizzo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TextIndirizzo.Size = New System.Drawing.Size(528, 27)
        Me.TextIndirizzo.TabIndex = 20
        Me.TextIndirizzo.Text = " t10"
        '
        'TextSocieta
        '
        Me.TextSocieta.AcceptsReturn = True
        Me.TextSocieta.BackColor = System.Drawing.SystemColors.Window
        Me.TextSocieta.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TextSocieta.Font = New System.Drawing.Font("Microsoft Sans Serif", 17.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.TextSocieta.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TextSocieta.Location = New System.Drawing.Point(440, 86)
        Me.TextSocieta.Margin = New System.Windows.Forms.Padding(4)
        Me.TextSocieta.MaxLength = 0
        Me.TextSocieta.Name = "TextBox2"
        Me.TextSocieta.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TextSocieta.Size = New System.Drawing.Size(528, 27)
        Me.TextSocieta.TabIndex = 19
        Me.TextSocieta.Text = " t10"
        '
        'TextCognome
        '
        Me.TextCognome.AcceptsReturn = True
        Me.TextCognome.BackColor = System.Drawing.SystemColors.Window
        Me.TextCognome.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TextCognome.Font = New System.Drawing.Font("Microsoft Sans Serif", 17.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.TextCognome.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TextCognome.Location = New System.Drawing.Point(440, 54)
        Me.TextCognome.Margin = New System.Windows.Forms.Padding(4)
        Me.TextCognome.MaxLength = 0
        Me.TextCognome.Name = "TextBox1"
        Me.TextCognome.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TextCognome.Size = New System.Drawing.Size(528, 27)
        Me.TextCognome.TabIndex = 18
        Me.TextCognome.Text = " t10"
        '
        'LabelAgenzia
        '
        Me.LabelAgenzia.BackColor = System.Drawing.SystemColors.Control
        Me.LabelAgenzia.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LabelAgenzia.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelAgenzia.Font = New System.Drawing.Font("Microsoft Sans Serif", 17.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.LabelAgenzia.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelAgenzia.Location = New System.Drawing.Point(5, 369)
        Me.LabelAgenzia.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelAgenzia.Name = "Label11"
        Me.LabelAgenzia.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelAgenzia.Size = New System.Drawing.Size(971, 32)
        Me.LabelAgenzia.TabIndex = 17
        Me.LabelAgenzia.Text = "agenzia"
        Me.LabelAgenzia.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelEmail
        '
        Me.LabelEmail.BackColor = System.Drawing.SystemColors.Control
        Me.LabelEmail.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LabelEmail.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelEmail.Font = New System.Drawing.Font("Microsoft Sans Serif", 17.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.LabelEmail.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelEmail.Location = New System.Drawing.Point(5, 337)
        Me.LabelEmail.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelEmail.Name = "Label10"
        Me.LabelEmail.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelEmail.Size = New System.Drawing.Size(971, 32)
        Me.LabelEmail.TabIndex = 16
        Me.LabelEmail.Text = "email"
        Me.LabelEmail.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelFax
        '
        Me.LabelFax.BackColor = System.Drawing.SystemColors.Control
        Me.LabelFax.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LabelFax.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelFax.Font = New System.Drawing.Font("Microsoft Sans Serif", 17.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.LabelFax.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelFax.Location = New System.Drawing.Point(5, 305)
        Me.LabelFax.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelFax.Name = "Label9"
        Me.LabelFax.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelFax.Size = New System.Drawing.Size(971, 32)
        Me.LabelFax.TabIndex = 15
        Me.LabelFax.Text = "fax"
        Me.LabelFax.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelTelefono
        '
        Me.LabelTelefono.BackColor = System.Drawing.SystemColors.Control
        Me.LabelTelefono.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LabelTelefono.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelTelefono.Font = New System.Drawing.Font("Microsoft Sans Serif", 17.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.LabelTelefono.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelTelefono.Location = New System.Drawing.Point(5, 273)
        Me.LabelTelefono.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelTelefono.Name = "Label8"
        Me.LabelTelefono.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelTelefono.Size = New System.Drawing.Size(971, 32)
        Me.LabelTelefono.TabIndex = 14
        Me.LabelTelefono.Text = "telefono"
        Me.LabelTelefono.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelStato
        '
        Me.LabelStato.BackColor = System.Drawing.SystemColors.Control
        Me.LabelStato.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LabelStato.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelStato.Font = New System.Drawing.Font("Microsoft Sans Serif", 17.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.LabelStato.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelStato.Location = New System.Drawing.Point(5, 241)
        Me.LabelStato.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelStato.Name = "Label7"
        Me.LabelStato.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelStato.Size = New System.Drawing.Size(971, 32)
        Me.LabelStato.TabIndex = 13
        Me.LabelStato.Text = "stato"
        Me.LabelStato.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelProvincia
        '
        Me.LabelProvincia.BackColor = System.Drawing.SystemColors.Control
        Me.LabelProvincia.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LabelProvincia.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelProvincia.Font = New System.Drawing.Font("Microsoft Sans Serif", 17.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.LabelProvincia.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelProvincia.Location = New System.Drawing.Point(5, 209)
        Me.LabelProvincia.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelProvincia.Name = "Label6"
        Me.LabelProvincia.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelProvincia.Size = New System.Drawing.Size(971, 32)
        Me.LabelProvincia.TabIndex = 12
        Me.LabelProvincia.Text = "provincia"
        Me.LabelProvincia.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelCitta
        '
        Me.LabelCitta.BackColor = System.Drawing.SystemColors.Control
        Me.LabelCitta.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LabelCitta.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelCitta.Font = New System.Drawing.Font("Microsoft Sans Serif", 17.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.LabelCitta.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelCitta.Location = New System.Drawing.Point(5, 177)
        Me.LabelCitta.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelCitta.Name = "Label5"
        Me.LabelCitta.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelCitta.Size = New System.Drawing.Size(971, 32)
        Me.LabelCitta.TabIndex = 11
        Me.LabelCitta.Text = "città"
        Me.LabelCitta.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelCAP
        '
        Me.LabelCAP.BackColor = System.Drawing.SystemColors.Control
        Me.LabelCAP.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LabelCAP.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelCAP.Font = New System.Drawing.Font("Microsoft Sans Serif", 17.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.LabelCAP.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelCAP.Location = New System.Drawing.Point(5, 145)
        Me.LabelCAP.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelCAP.Name = "Label4"
        Me.LabelCAP.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelCAP.Size = New System.Drawing.Size(971, 32)
        Me.LabelCAP.TabIndex = 10
        Me.LabelCAP.Text = "CAP"
        Me.LabelCAP.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelIndirizzo
        '
        Me.LabelIndirizzo.BackColor = System.Drawing.SystemColors.Control
        Me.LabelIndirizzo.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LabelIndirizzo.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelIndirizzo.Font = New System.Drawing.Font("Microsoft Sans Serif", 17.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.LabelIndirizzo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelIndirizzo.Location = New System.Drawing.Point(5, 113)
        Me.LabelIndirizzo.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelIndirizzo.Name = "Label3"
        Me.LabelIndirizzo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelIndirizzo.Size = New System.Drawing.Size(971, 32)
        Me.LabelIndirizzo.TabIndex = 9
        Me.LabelIndirizzo.Text = "indiriz."
        Me.LabelIndirizzo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelSocieta
        '
        Me.LabelSocieta.BackColor = System.Drawing.SystemColors.Control
        Me.LabelSocieta.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LabelSocieta.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelSocieta.Font = New System.Drawing.Font("Microsoft Sans Serif", 17.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.LabelSocieta.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelSocieta.Location = New System.Drawing.Point(5, 81)
        Me.LabelSocieta.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelSocieta.Name = "Label2"
        Me.LabelSocieta.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelSocieta.Size = New System.Drawing.Size(971, 32)
        Me.LabelSocieta.TabIndex = 8
        Me.LabelSocieta.Text = "società"
        Me.LabelSocieta.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label_Cognome
        '
        Me.Label_Cognome.BackColor = System.Drawing.SystemColors.Control
        Me.Label_Cognome.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label_Cognome.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label_Cognome.Font = New System.Drawing.Font("Microsoft Sans Serif", 17.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.Label_Cognome.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label_Cognome.Location = New System.Drawing.Point(5, 49)
        Me.Label_Cognome.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label_Cognome.Name = "Label1"
        Me.Label_Cognome.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label_Cognome.Size = New System.Drawing.Size(971, 32)
        Me.Label_Cognome.TabIndex = 7
        Me.Label_Cognome.Text = "cognome"
        Me.Label_Cognome.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TextNome
        '
        Me.TextNome.AcceptsReturn = True
        Me.TextNome.BackColor = System.Drawing.SystemColors.Window
        Me.TextNome.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TextNome.Font = New System.Drawing.Font("Microsoft Sans Serif", 17.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.TextNome.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TextNome.Location = New System.Drawing.Point(440, 21)
        Me.TextNome.Margin = New System.Windows.Forms.Padding(4)
        Me.TextNome.MaxLength = 0
        Me.TextNome.Name = "TextBox0"
        Me.TextNome.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TextNome.Size = New System.Drawing.Size(528, 27)
        Me.TextNome.TabIndex = 6
        Me.TextNome.Text = " t10"
        '
        'Label_Nome
        '
        Me.Label_Nome.BackColor = System.Drawing.SystemColors.Control
        Me.Label_Nome.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label_Nome.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label_Nome.Font = New System.Drawing.Font("Microsoft Sans Serif", 17.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.Label_Nome.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label_Nome.Location = New System.Drawing.Point(5, 16)
        Me.Label_Nome.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label_Nome.Name = "Label0"
        Me.Label_Nome.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label_Nome.Size = New System.Drawing.Size(971, 32)
        Me.Label_Nome.TabIndex = 5
        Me.Label_Nome.Text = "nome"
        Me.Label_Nome.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TextCodice_utente
        '
        Me.TextCodice_utente.AcceptsReturn = True
        Me.TextCodice_utente.BackColor = System.Drawing.SystemColors.Window
        Me.TextCodice_utente.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TextCodice_utente.Font = New System.Drawing.Font("Microsoft Sans Serif", 17.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.TextCodice_utente.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TextCodice_utente.Location = New System.Drawing.Point(246, 531)
        Me.TextCodice_utente.Margin = New System.Windows.Forms.Padding(4)
        Me.TextCodice_utente.MaxLength = 0
        Me.TextCodice_utente.Name = "TextBox14"
        Me.TextCodice_utente.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TextCodice_utente.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TextCodice_utente.Size = New System.Drawing.Size(186, 27)
        Me.TextCodice_utente.TabIndex = 4
        Me.TextCodice_utente.Text = " t1"
        '
        'LabelCodice_utente
        '
        Me.LabelCodice_utente.BackColor = System.Drawing.SystemColors.Control
        Me.LabelCodice_utente.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LabelCodice_utente.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelCodice_utente.Font = New System.Drawing.Font("Microsoft Sans Serif", 17.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.LabelCodice_utente.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelCodice_utente.Location = New System.Drawing.Point(5, 529)
        Me.LabelCodice_utente.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelCodice_utente.Name = "Label14"
        Me.LabelCodice_utente.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelCodice_utente.Size = New System.Drawing.Size(433, 32)
        Me.LabelCodice_utente.TabIndex = 1
        Me.LabelCodice_utente.Text = "Codice utente "
        Me.LabelCodice_utente.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label_currency
        '
        Me.Label_currency.BackColor = System.Drawing.SystemColors.Control
        Me.Label_currency.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label_currency.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label_currency.Font = New System.Drawing.Font("Microsoft Sans Serif", 17.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.Label_currency.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label_currency.Location = New System.Drawing.Point(440, 531)
        Me.Label_currency.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label_currency.Name = "Label16"
        Me.Label_currency.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label_currency.Size = New System.Drawing.Size(536, 32)
        Me.Label_currency.TabIndex = 45
        Me.Label_currency.Text = "Carrency"
        Me.Label_currency.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'List_currency
        '
        Me.List_currency.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.List_currency.Font = New System.Drawing.Font("Microsoft Sans Serif", 17.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.List_currency.FormattingEnabled = True
        Me.List_currency.Location = New System.Drawing.Point(837, 534)
        Me.List_currency.Margin = New System.Windows.Forms.Padding(4)
        Me.List_currency.Name = "ListBox16"
        Me.List_currency.Size = New System.Drawing.Size(131, 28)
        Me.List_currency.TabIndex = 46
        '
        'UserData
        '
        Me.AcceptButton = Me.Cmd11
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(1012, 601)
        Me.Controls.Add(Me.Frame12)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.Name = "UserData"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "UserData"
        Me.Frame12.ResumeLayout(False)
        Me.Frame12.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents Cmd11 As System.Windows.Forms.Button
    Public WithEvents Frame12 As System.Windows.Forms.GroupBox
    Public WithEvents LabelCodice_utente As System.Windows.Forms.Label
    Public WithEvents TextCodice_utente As System.Windows.Forms.TextBox
    Public WithEvents TextNome As System.Windows.Forms.TextBox
    Public WithEvents Label_Nome As System.Windows.Forms.Label
    Public WithEvents LabelAgenzia As System.Windows.Forms.Label
    Public WithEvents LabelEmail As System.Windows.Forms.Label
    Public WithEvents LabelFax As System.Windows.Forms.Label
    Public WithEvents LabelTelefono As System.Windows.Forms.Label
    Public WithEvents LabelStato As System.Windows.Forms.Label
    Public WithEvents LabelProvincia As System.Windows.Forms.Label
    Public WithEvents LabelCitta As System.Windows.Forms.Label
    Public WithEvents LabelCAP As System.Windows.Forms.Label
    Public WithEvents LabelIndirizzo As System.Windows.Forms.Label
    Public WithEvents LabelSocieta As System.Windows.Forms.Label
    Public WithEvents Label_Cognome As System.Windows.Forms.Label
    Public WithEvents TextAgenzia As System.Windows.Forms.TextBox
    Public WithEvents TextEmail As System.Windows.Forms.TextBox
    Public WithEvents TextFax As System.Windows.Forms.TextBox
    Public WithEvents TextTelefono As System.Windows.Forms.TextBox
    Public WithEvents TextStato As System.Windows.Forms.TextBox
    Public WithEvents TextProvincia As System.Windows.Forms.TextBox
    Public WithEvents TextCitta As System.Windows.Forms.TextBox
    Public WithEvents TextCAP As System.Windows.Forms.TextBox
    Public WithEvents TextIndirizzo As System.Windows.Forms.TextBox
    Public WithEvents TextSocieta As System.Windows.Forms.TextBox
    Public WithEvents TextCognome As System.Windows.Forms.TextBox
    Public WithEvents TextArchiviazione As System.Windows.Forms.TextBox
    Public WithEvents LabelArchiviazione As System.Windows.Forms.Label
    Public WithEvents LabelDato_obbligatorio As System.Windows.Forms.Label
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Public WithEvents LabelEXCEL_lang As System.Windows.Forms.Label
    Friend WithEvents ListEXCEL_lang As System.Windows.Forms.ComboBox
    Friend WithEvents ChkInclude_user_data As System.Windows.Forms.CheckBox
    Public WithEvents LabelInclude_user_data As System.Windows.Forms.Label
    Friend WithEvents ListTolerance As System.Windows.Forms.ComboBox
    Public WithEvents LabelTolerance As System.Windows.Forms.Label
    Public WithEvents LabelExcel_export As System.Windows.Forms.Label
    Friend WithEvents ChkExcel_export As System.Windows.Forms.CheckBox
    Public WithEvents TXT_Decimal_Sep As System.Windows.Forms.Label
    Friend WithEvents lst_ExcelDecimalSeparator As System.Windows.Forms.ComboBox
    Public WithEvents Text_EUR_CHF As System.Windows.Forms.TextBox
    Public WithEvents Label_EUR_CHF As System.Windows.Forms.Label
    Public WithEvents Label_currency As System.Windows.Forms.Label
    Friend WithEvents List_currency As System.Windows.Forms.ComboBox
End Class
