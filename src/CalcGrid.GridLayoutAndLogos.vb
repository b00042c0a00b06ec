' Produces the report-side output of the results grid form. It chooses a per-user logo and header
' lines for spreadsheet export, writes text lines into merged worksheet cells, and lays out and
' colours the on-screen DataGridView. Excel_DOCX_Logo_Parameters picks the logo resource, its
' scale and the first data row for the current user; for non-DOCX output Save_Bitmap extracts that
' resource to a JPEG, and XLSX_InsertLogo shrinks it and places it in XLSX_Document.
' XLSX_PrintLine0 writes the shared field a to the next row by advancing XlsRow, so a must be set
' before each call. COLUMN_WIDS fills Col_Wid with relative widths, zero meaning hidden, and
' FORMAT_GRID must run after it to turn them into pixel widths.
Imports SpreadsheetLight
Partial Friend Class CalcGrid
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Values after an explicit assignment continue from it, so EXCEL_xlsx follows LABEL = 7 and
    ''' becomes 8, and DOCX becomes 9, while WORD (5) and PDF2 (6) sit out of declaration order.
    ''' </summary>
    Private Enum OUT_TYPE
        FILE
        PRINT
        EXCEL
        PRINT_NEW
        PDF
        PDF2 = 6
        WORD = 5
        LABEL = 7
        EXCEL_xlsx
        DOCX
    End Enum
    ''' <summary>
    ''' For CARRIER users it first writes three header lines across columns 10 to 18. It then
    ''' fetches the logo file and scale, shrinks the image in memory and inserts it into the
    ''' worksheet as a PNG.
    ''' </summary>
    Private Sub XLSX_InsertLogo()
        Dim File_Path As String
        Dim Scale_Factor As Single
        If IsUser("CARRIER") Then
            ' XLSX_PrintLine0 increments XlsRow before writing, so starting at 1 puts the three
            ' header lines on rows 2, 3 and 4.
            XlsRow = 1
            a = "Date: " + Date.Today.ToShortDateString
            XLSX_PrintLine0(10, 18)
            a = "Software " + ProgramVersionEUROVENT
            XLSX_PrintLine0(10, 18)
            a = EUROVENT_CERTIFIED
            XLSX_PrintLine0(10, 18)
        End If

        File_Path = ""
        Scale_Factor = 1
        ' This call also resets XlsRow for the body. For CARRIER, XlsFirstRow is 4 + 3 = 7, so
        ' body output begins on row 7, below the header rows.
        Excel_DOCX_Logo_Parameters(File_Path, Scale_Factor)
        If File_Path <> "" Then
            ' A name still in resource form ("PELNEDOR.") was not extracted to disk, so the
            ' file-existence check is skipped for it.
            If File_Path.Contains("PELNEDOR.") = False Then
                ' Dir returns an empty string when the file is absent, and the logo is then
                ' skipped entirely rather than inserted.
                If Dir(File_Path) = "" Then
                    MsgBox("MISSING file for LOGO")
                    Exit Sub
                End If
            End If
            ' The per-user factor is softened by 1.4 before dividing. For example, ZENVORO's 5
            ' becomes about 3.57, so a 1000-pixel-wide logo is reduced to CInt(1000 / 3.571) = 280
            ' pixels.
            Scale_Factor = Scale_Factor / 1.4
            Dim OrigImage As Bitmap = New Bitmap(File_Path)
            Dim ReducedImage As New Bitmap(CInt(OrigImage.Width / Scale_Factor), CInt(OrigImage.Height / Scale_Factor))
            Using g As Graphics = Graphics.FromImage(ReducedImage)
                g.DrawImage(OrigImage, 0, 0, ReducedImage.Width + 1,
                                ReducedImage.Height + 1)
            End Using
            OrigImage.Dispose()
            Dim ImageByteArray As Byte()
            ' MemoryStream.ToArray still returns the written bytes after Close, so closing before
            ' reading the array is harmless.
            Using ms As New System.IO.MemoryStream()
                ReducedImage.Save(ms, System.Drawing.Imaging.ImageFormat.Png)
                ms.Close()
                ImageByteArray = ms.ToArray()
            End Using
            ReducedImage.Dispose()

            Dim p As SpreadsheetLight.Drawing.SLPicture = New SpreadsheetLight.Drawing.SLPicture(ImageByteArray, DocumentFormat.OpenXml.Packaging.ImagePartType.Png)
            p.SetPosition(1, 1)
            XLSX_Document.InsertPicture(p)
        End If
    End Sub

    ''' <summary>
    ''' XlsRow advances even when a is empty, so an empty a leaves a blank row. Text goes into the
    ''' first cell of a range merged from Col to col_end on that row, and is styled bold when
    ''' XSL_Bold is set.
    ''' </summary>
    Private Sub XLSX_PrintLine0(Optional ByVal Col As Integer = 2, Optional ByVal col_end As Integer = 16)
        XlsRow += 1
        If a <> "" Then
            XLSX_Document.MergeWorksheetCells(XlsRow, Col, XlsRow, col_end)
            XLSX_Document.SetCellValue(XlsRow, Col, a)
            ' Both Lucida Console styles are created on the first non-empty line and then kept in
            ' the form's fields, so later lines reuse them instead of creating new styles.
            If OPT_DATS_STYLE Is Nothing Then
                OPT_DATS_STYLE = XLSX_Document.CreateStyle()
                OPT_DATS_STYLE.SetFont("Lucida Console", 12)
                OPT_DATS_STYLE_BOLD = XLSX_Document.CreateStyle()
                OPT_DATS_STYLE_BOLD.SetFont("Lucida Console", 12)
                OPT_DATS_STYLE_BOLD.Font.Bold = True
            End If
            If XSL_Bold Then
                XLSX_Document.SetCellStyle(XlsRow, Col, OPT_DATS_STYLE_BOLD)
            Else
                XLSX_Document.SetCellStyle(XlsRow, Col, OPT_DATS_STYLE)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Leaves one row empty, then sets a for each of three footer lines and hands each to
    ''' PrintOneLin0.
    ''' </summary>
    Private Sub XLSX_FOOT_NOTE()
        XlsRow += 1
        a = EUROVENT_CERTIFIED & " - Software " & ProgramVersionEUROVENT
        PrintOneLin0()
        a = Certif_Message_EUROVENT
        PrintOneLin0()
        a = "http://" + Certif_Link_EUROVENT
        PrintOneLin0()
    End Sub
    ''' <summary>
    ''' On return File_Path holds either the path of the extracted file or an empty string when no
    ''' resource has that name. The empty string makes XLSX_InsertLogo skip the logo.
    ''' </summary>
    Private Sub Save_Bitmap(ByRef File_Path As String)
        Dim stream As System.IO.Stream
        ' Manifest resource names are namespace-qualified, which is why every logo name starts
        ' with "PELNEDOR.".
        stream = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(File_Path)
        If stream Is Nothing Then
            File_Path = ""
            Exit Sub
        End If
        Dim bmp As New System.Drawing.Bitmap(stream)
        ' Every logo is written to this same LOGO.jpg, overwriting the previous one. It is
        ' re-encoded as JPEG whatever the resource's format, including the .bmp used for QUAVEVEL.
        File_Path = IO.Path.Combine(My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData, "LOGO.jpg")
        bmp.Save(File_Path, System.Drawing.Imaging.ImageFormat.Jpeg)
        bmp.Dispose()
        stream.Dispose()
    End Sub
    ''' <summary>
    ''' The IsUser tests run in order and the first match wins. For DOCX output the name is returned
    ''' in resource form and left unextracted. A user matching no branch gets an empty File_Path, an
    ''' unchanged Scale_Factor and XlsFirstRow 4.
    ''' </summary>
    Private Sub Excel_DOCX_Logo_Parameters(ByRef File_Path As String, ByRef Scale_Factor As Single)
        File_Path = ""
        ' Row 4 is the base first data row, and each branch adds rows to leave room for its logo's
        ' height.
        XlsFirstRow = 4
        If IsUser("ZENVORO") Then
            File_Path = "PELNEDOR.logo_medio.jpg"
            If OutType <> OUT_TYPE.DOCX Then Save_Bitmap(File_Path)
            Scale_Factor = 5
            XlsFirstRow += 4
        ElseIf IsUser("QUAVEVEL") Then
            File_Path = "PELNEDOR.logo.bmp"
            If OutType <> OUT_TYPE.DOCX Then Save_Bitmap(File_Path)
            Scale_Factor = 4
            XlsFirstRow += 2
        ElseIf IsUser("MILAZO") Then
            File_Path = "PELNEDOR.HO_Logo_4c_rot.jpg"
            If OutType <> OUT_TYPE.DOCX Then Save_Bitmap(File_Path)
            Scale_Factor = 2
            XlsFirstRow += 2
        ElseIf IsUser("WELNOTIA") Then
            File_Path = "PELNEDOR.Logo_Welnotia_nr_4.jpg"
            If OutType <> OUT_TYPE.DOCX Then Save_Bitmap(File_Path)
            Scale_Factor = 4
            XlsFirstRow += 2
        ElseIf IsUser("SYTANIX") Then
            File_Path = "PELNEDOR.MARCHIO_SYTANIX.jpg"
            If OutType <> OUT_TYPE.DOCX Then Save_Bitmap(File_Path)
            Scale_Factor = 12.5
            XlsFirstRow += 6
        ElseIf IsUser("MTA") Then
            File_Path = "PELNEDOR.MTA_logo.jpg"
            If OutType <> OUT_TYPE.DOCX Then Save_Bitmap(File_Path)
            Scale_Factor = 10
            XlsFirstRow += 2
        ElseIf IsUser("ZENROBEX") Then
            File_Path = "PELNEDOR.Logo_Zenrobex.jpg"
            If OutType <> OUT_TYPE.DOCX Then Save_Bitmap(File_Path)
            Scale_Factor = 4
            XlsFirstRow += 2
        ElseIf IsUser("RENSALIO") Then
            File_Path = "PELNEDOR.Logo Rensalio Yatay.jpg"
            If OutType <> OUT_TYPE.DOCX Then Save_Bitmap(File_Path)
            Scale_Factor = 4
            XlsFirstRow += 3
        ElseIf IsUser("CARRIER") Then
            File_Path = "PELNEDOR.Carrier_Standard_CMYK.jpg"
            If OutType <> OUT_TYPE.DOCX Then Save_Bitmap(File_Path)
            Scale_Factor = 6
            XlsFirstRow += 3
        ElseIf IsUser("CYBETEC") Then
            File_Path = "PELNEDOR.Logo_CYBETEC.jpg"
            If OutType <> OUT_TYPE.DOCX Then Save_Bitmap(File_Path)
            Scale_Factor = 5
            XlsFirstRow += 2
        ElseIf IsUser("GARREREL") Then
            File_Path = "PELNEDOR.LOGO_CATALOGO.JPG"
            If OutType <> OUT_TYPE.DOCX Then Save_Bitmap(File_Path)
            Scale_Factor = 4
            XlsFirstRow += 2
        ElseIf IsUser("SYROTOR") Then
            File_Path = "PELNEDOR.Syrotor.jpg"
            If OutType <> OUT_TYPE.DOCX Then Save_Bitmap(File_Path)
            Scale_Factor = 4
            XlsFirstRow += 2
        ElseIf IsUser("MELREMEX") Then
            File_Path = "PELNEDOR.LOGO_MELREMEX.jpg"
            If OutType <> OUT_TYPE.DOCX Then Save_Bitmap(File_Path)
            Scale_Factor = 4
            XlsFirstRow += 2
        ElseIf IsUser("GARRINIX") Then
            File_Path = "PELNEDOR.Logo_Obrevel.jpg"
            If OutType <> OUT_TYPE.DOCX Then Save_Bitmap(File_Path)
            Scale_Factor = 3
            XlsFirstRow += 2
        ElseIf IsUser("JALRAREL") Then
            ' This user gets the DRAVIRIA logo but keeps the JALRAREL scale factor and row offset.
            If PROG_USER2 = "DRAVIRIA" Then
                File_Path = "PELNEDOR.logo DRAVIRIA.jpg"
            Else
                File_Path = "PELNEDOR.MarchioJALRAREL-1.jpg"
            End If
            If OutType <> OUT_TYPE.DOCX Then Save_Bitmap(File_Path)
            ' 100 / 11 is about 9.09, which XLSX_InsertLogo reduces to about 6.49 when it divides
            ' by 1.4.
            Scale_Factor = 100 / 11
            XlsFirstRow += 4
        ElseIf IsUser("DRAVIRIA") Then
            File_Path = "PELNEDOR.logo DRAVIRIA.jpg"
            If OutType <> OUT_TYPE.DOCX Then Save_Bitmap(File_Path)
            Scale_Factor = 100 / 11
            XlsFirstRow += 4
        End If
        ' The first XLSX_PrintLine0 call increments XlsRow before writing, so starting one below
        ' lands the first line on XlsFirstRow. For example, ZENVORO gives 4 + 4 = 8, so XlsRow is
        ' 7 and output starts on row 8.
        XlsRow = XlsFirstRow - 1
    End Sub
    Private Sub PDF_RESET_ORIENTATION()
    End Sub
    ''' <summary>
    ''' QualiFun 1 gives red only and 2 gives blue only. Values 3 and 5 give blue then red, and 4
    ''' and 6 give red then blue. For any other value both colours stay Color.Empty, which leaves
    ''' the rows' foreground colour inherited.
    ''' </summary>
    Private Sub SetColorsByFunction()
        Dim CL0 As Color = Color.Red
        Dim CL1 As Color = Color.Blue
        Dim MyCol As Color = Nothing
        Dim MyCol2 As Color = Nothing
        If inp(ActualPos).QualiFun = 1 Then MyCol = CL0
        If inp(ActualPos).QualiFun = 2 Then MyCol = CL1
        If inp(ActualPos).QualiFun = 3 Then
            MyCol = CL1
            MyCol2 = CL0
        End If
        If inp(ActualPos).QualiFun = 4 Then
            MyCol = CL0
            MyCol2 = CL1
        End If
        If inp(ActualPos).QualiFun = 5 Then
            MyCol = CL1
            MyCol2 = CL0
        End If
        If inp(ActualPos).QualiFun = 6 Then
            MyCol = CL0
            MyCol2 = CL1
        End If
        Dim MyCol3 As Color
        ' In couples mode, even-indexed rows get the first colour and odd-indexed rows the second.
        ' With NumOfRows = 5, i takes 1, 3 and 5, and the i < NumOfRows test stops i = 5 from
        ' touching a sixth row.
        If ByCouples Then
            For i = 1 To NumOfRows Step 2
                grd.Rows(i - 1).DefaultCellStyle.ForeColor = MyCol
                If i < NumOfRows Then grd.Rows(i).DefaultCellStyle.ForeColor = MyCol2
            Next
        Else
            ' Otherwise the first ymax rows take the first colour and the rest the second. For
            ' example, with ymax = 3 and 5 rows, rows 0 to 2 are the first colour and rows 3 to 4
            ' the second.
            For i = 1 To grd.RowCount
                If i <= ymax Then
                    MyCol3 = MyCol
                Else
                    MyCol3 = MyCol2
                End If
                grd.Rows(i - 1).DefaultCellStyle.ForeColor = MyCol3
            Next
        End If
    End Sub
    ''' <summary>
    ''' Widths are relative units that FORMAT_GRID later scales to the grid. Later assignments
    ''' override earlier ones, so order matters: Modello starts at 1200, becomes 1400 for CRSL_ECM,
    ''' and user-specific branches may then replace that.
    ''' </summary>
    Private Sub COLUMN_WIDS()
        If IsUser("SYTANIX") And inp(ActualPos).ResaMax = -2 Then
            Col_Wid(CCols.Selection) = 160
        Else
            Col_Wid(CCols.Selection) = 0
        End If
        Col_Wid(CCols.num) = 400
        If IsUser("SYTANIX") And inp(ActualPos).ResaMax = -2 Then
            Col_Wid(CCols.num) = 0
        End If
        If IsUser("QUAVEVEL") Then
            Col_Wid(CCols.num) = 0
        End If
        Col_Wid(CCols.Modello) = 1200
        If IS_CRSL_ECM() Then
            Col_Wid(CCols.Modello) = 1400
        End If
        If IsUser("MELREMEX") Then
            Col_Wid(CCols.Modello) = 1800
        ElseIf IsUser("SYROTOR MILAZO") Then
            Col_Wid(CCols.Modello) = 1400
            If IS_CVP() Then Col_Wid(CCols.Modello) = 1600
        ElseIf IsUser("WELNOTIA") Then
            If IS_CVP() Then
                Col_Wid(CCols.Modello) = 2700
            ElseIf IS_CVP_ECM() Then
                Col_Wid(CCols.Modello) = 2600
            ElseIf FanType = 5 Or FanType = 13 Or IS_SKJECM() Then
                Col_Wid(CCols.Modello) = 3500
            End If
        ElseIf IsUser("CYBETEC") Then
            If IS_CCN_ECM() Then
                Col_Wid(CCols.Modello) = 1600
            ElseIf IS_CRC_ECM() Then
                Col_Wid(CCols.Modello) = 1400
            ElseIf IS_CRSO() Then
                Col_Wid(CCols.Modello) = 1600
            ElseIf IS_CRS_ECM() Then
                Col_Wid(CCols.Modello) = 1800
            End If
        ElseIf IsUser("RENSALIO OEM MTA") Then
            If FanType = 11 Then
                Col_Wid(CCols.Modello) = 1600
            End If
        ElseIf IsUser("SYTANIX") Then
            If FanType = 10 Then
                Col_Wid(CCols.Modello) = 1600
            End If
        ElseIf IsUser("FAIR") Then
            If FanType = 10 Then
                Col_Wid(CCols.Modello) = 1800
            ElseIf FanType = 5 Or FanType = 13 Or IS_SKJECM() Then
                Col_Wid(CCols.Modello) = 2000
            ElseIf IS_CCN() Then
                Col_Wid(CCols.Modello) = 2200
            ElseIf IS_CCN_ECM() Then
                Col_Wid(CCols.Modello) = 2400
            Else
                Col_Wid(CCols.Modello) = 1600
            End If
        End If

        ' The margin column is shown only when ResaMax is 0 and the selected speed range is not
        ' InpPosSpeed_VOLTS_From_Performance.
        If inp(ActualPos).ResaMax = 0 Then
            If Selected_Speed_Range = InpPosSpeed_VOLTS_From_Performance Then
                Col_Wid(CCols.Marg) = 0
            Else
                Col_Wid(CCols.Marg) = 750
            End If
        Else
            Col_Wid(CCols.Marg) = 0
        End If
        Col_Wid(CCols.AcquaTu) = 690
        Col_Wid(CCols.Acquadm3s) = 750
        Col_Wid(CCols.AcquakPa) = 720
        Col_Wid(CCols.Ariam3s) = 660
        ' This column, and the inlet and outlet noise columns below, are sized only when their
        ' CCols index is positive.
        If CCols.Ext_Press > 0 Then
            Col_Wid(CCols.Ext_Press) = 500
        End If

        Col_Wid(CCols.TotaleW) = 720
        Col_Wid(CCols.SensibW) = 660
        Col_Wid(CCols.AirLeavingT) = 690
        Col_Wid(CCols.mgm3) = 0
        Col_Wid(CCols.LWdBA) = 540
        Col_Wid(CCols.LpdBA) = 540
        If CCols.LWdBA_in > 0 Then
            Col_Wid(CCols.LWdBA_in) = 440
            Col_Wid(CCols.LpdBA_in) = 440
            Col_Wid(CCols.LWdBA_out) = 440
            Col_Wid(CCols.LpdBA_out) = 440
        End If
        Col_Wid(CCols.Listino) = 690
        If WITHOUT_PRICES Then Col_Wid(CCols.Listino) = 0
        ' The price column can be hidden in four places: WITHOUT_PRICES, this user list, DRAVIRIA
        ' as secondary user, and the ATLAS check further down. Any one of them is enough.
        If IsUser("SYROTOR DRAVIRIA CARRIER TALTAVIO ZENROBEX WELNOTIA ZENVORO SYTANIX ROVER QUAVEVEL FAIR GARRINIX MTA") Then
            Col_Wid(CCols.Listino) = 0
        End If
        If PROG_USER2 = "DRAVIRIA" Then Col_Wid(CCols.Listino) = 0
        Col_Wid(CCols.DIMENSION) = 0
        If IsUser("CARRIER") Then
            If inp(ActualPos).ResaMax = 0 Then
                Col_Wid(CCols.DIMENSION) = 1300
            Else
                Col_Wid(CCols.DIMENSION) = 1200
            End If
        End If

        Col_Wid(CCols.Speed) = 650
        If FanType = 9 Then Col_Wid(CCols.Speed) = 750

        If IsUser("MELREMEX") Then
            If IS_CRC() Then Col_Wid(CCols.Speed) = 900
            Col_Wid(CCols.NoiseCriteria) = 360
            Col_Wid(CCols.NoiseRating) = 360
            Col_Wid(CCols.ThrowDistance) = 360
            If IS_CRC() Or IS_CRC_ECM() Then Col_Wid(CCols.ThrowDistance) = 0
        Else
            Col_Wid(CCols.NoiseCriteria) = 0
            Col_Wid(CCols.NoiseRating) = 0
            Col_Wid(CCols.ThrowDistance) = 0
        End If
        ' Coming after every user-specific setting, this hides these three columns regardless of
        ' what was chosen above.
        If ATLAS_PROGRAM_VERSION Then
            Col_Wid(CCols.SensibW) = 0
            Col_Wid(CCols.Listino) = 0
            Col_Wid(CCols.DIMENSION) = 0
        End If

        Col_Wid(CCols.motorW) = 0
    End Sub

    ''' <summary>
    ''' Rescales Col_Wid in place so all columns together take 90% of the grid's client width. For
    ''' example, widths 400, 1200 and 400 (total 2000) on a 1000-pixel grid become 180, 540 and 180.
    ''' It then applies the widths and styles to grd.
    ''' </summary>
    Private Sub FORMAT_GRID()
        Dim rwtot As Single
        Dim GridWidth0 As Single
        For i = 0 To LastTxts
            rwtot += Col_Wid(i)
        Next i
        GridWidth0 = grd.ClientSize.Width
        For i = 0 To LastTxts
            Col_Wid(i) = GridWidth0 * Col_Wid(i) / rwtot * 0.9
        Next i

        ' One grid column per Col_Wid entry, so column i always matches Col_Wid(i).
        grd.ColumnCount = LastTxts + 1


        ' All columns are made visible before the final loop hides the narrow ones, so a column
        ' hidden by an earlier layout reappears once its width becomes non-zero.
        For i = 0 To grd.ColumnCount - 1
            grd.Columns(i).Visible = True
        Next i
        grd.BackgroundColor = System.Drawing.Color.White
        grd.RowsDefaultCellStyle.Font = New Font(grd.RowsDefaultCellStyle.Font, FontStyle.Bold)
        grd.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill

        With grd.ColumnHeadersDefaultCellStyle
            .BackColor = Color.LightCyan
            .Font = New Font(grd.Font.FontFamily, 15, FontStyle.Bold, GraphicsUnit.Pixel)

            .WrapMode = DataGridViewTriState.True
            .Alignment = DataGridViewContentAlignment.MiddleCenter
        End With
        grd.ColumnHeadersHeight = 32
        ' Users cannot edit cells directly; only code can change their values.
        grd.EditMode = DataGridViewEditMode.EditProgrammatically
        grd.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells
        grd.ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Raised
        grd.CellBorderStyle = DataGridViewCellBorderStyle.Single
        grd.GridColor = Color.Black
        grd.DefaultCellStyle.BackColor = Color.White
        grd.RowHeadersVisible = False
        grd.SelectionMode = DataGridViewSelectionMode.CellSelect
        grd.MultiSelect = False
        With grd.RowsDefaultCellStyle
            .WrapMode = DataGridViewTriState.True
            .BackColor = Color.White
        End With
        grd.DefaultCellStyle.SelectionBackColor = Color.LightCyan
        grd.DefaultCellStyle.SelectionForeColor = Color.Black
        grd.DefaultCellStyle.WrapMode = DataGridViewTriState.True

        Dim ff As New FontFamily("Arial")
        grd.RowsDefaultCellStyle.Font = New Font(ff, 15, FontStyle.Bold, GraphicsUnit.Pixel)

        ' The loop starts at 1, so column 0 keeps its default cell template while every other
        ' column gets centred white text cells.
        For i = 1 To grd.ColumnCount - 1
            Dim TextBoxColumn As DataGridViewCell = New DataGridViewTextBoxCell
            TextBoxColumn.Style.BackColor = Color.White
            TextBoxColumn.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            grd.Columns(i).CellTemplate = TextBoxColumn
        Next

        For i = 0 To grd.ColumnCount - 1
            ' Each width is raised to at least the column's MinimumWidth.
            grd.Columns(i).Width = System.Math.Max(Col_Wid(i), grd.Columns(i).MinimumWidth)
            ' The test uses the scaled width, so a small non-zero relative width can also hide its
            ' column. For example, 40 out of a total of 50000 on a 1000-pixel grid scales to 0.72
            ' and is hidden.
            If Col_Wid(i) < 1 Then
                grd.Columns(i).Visible = False
            End If
            ' Programmatic sort mode means clicking a header does not sort the rows by itself;
            ' sorting happens only when code requests it.
            grd.Columns(i).SortMode = DataGridViewColumnSortMode.Programmatic
        Next i

    End Sub
End Class
