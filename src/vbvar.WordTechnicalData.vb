' Appends a technical data table to the end of the Word document held in ThisDocument, with one
' label column plus one column per saved speed. WORD_PrintDatiTec adds the table at the end of the
' story and applies a table style that is built once and cached in MyTableStyleName. It then fills
' rows in a fixed order: title, speed names, airflow, motor power, optional current, noise,
' dimensions, connections and a closing line. Row labels come from successive Wtabelle2.FramLin
' calls made after FrameParm, so the order of those calls decides which text lands in which row.
' Column widths depend on the selected speed range, and shading and cell merges are applied only
' after every row exists.
Option Strict Off
Option Explicit On
Imports System.Array
Imports VB = Microsoft.VisualBasic
Partial Module vbvar

    Private Sub WORD_PrintDatiTec()

        Dim iRow As Integer
        Dim totCols As Short
        Dim appo_stringa_1 As String
        Dim Sel_Index As Integer
        Dim PresVelPrint As String
        Const spazio_tra_colonne As Short = 0
        Dim appo_stringa As String
        Dim larghezza_pagina As Single
        Dim margine_sinistro As Single
        Dim margine_destro As Single
        Dim larghezza_testo As Single
        Dim larghezza_tabella As Single
        Dim Colonne_vel_preferenziale() As Single

        iRow = 1
        ' One label column plus one per speed, so two speeds give three columns. Every width
        ' array, loop and merge below is sized from this value.
        totCols = NumOfSpeeds + 1

        ' The new paragraph and space give the table a point after any existing content.
        ' Collapsing with direction 0 (wdCollapseEnd) puts both the selection and rng at the end
        ' before Tables.Add.
        Selection.EndOf(wdStory, wdMove)
        Sel_Index = 0
        Selection.Collapse(Direction:=Sel_Index)
        Selection.TypeParagraph()
        Selection.TypeText(" ")
        rng = ThisDocument.Content
        rng.Collapse(Sel_Index)
        tbl = Selection.Tables.Add(rng, 1, totCols)
        ' The header row repeats on each new page, and no row is split across a page break.
        tbl.Rows(1).HeadingFormat = True
        tbl.Rows.AllowBreakAcrossPages = False

        Dim cond_first_col As Integer
        Dim cond_first_row As Integer
        ' The style is created only when the cached name is empty, so later calls reuse the same
        ' style instead of adding it again.
        If MyTableStyleName = "" Then

            MyTableStyleName = "MyTableStyle"

            ' Type 3 is wdStyleTypeTable, which is what makes the Table.Condition settings below
            ' available.
            MyTableStyle = ThisDocument.Styles.Add(Name:=MyTableStyleName, Type:=3)

            ' Keep the first column and the first row with the next paragraph.
            cond_first_col = 4
            MyTableStyle.Table.Condition(cond_first_col).ParagraphFormat.KeepWithNext = True

            cond_first_row = 0
            MyTableStyle.Table.Condition(cond_first_row).ParagraphFormat.KeepWithNext = True

        End If

        tbl.Style = MyTableStyleName
        tbl.LeftPadding = 4
        tbl.RightPadding = 4

        tbl.BottomPadding = 1
        tbl.TopPadding = 1
        ' Set borders.
        With tbl.Borders
            .Enable = 1
            .InsideLineStyle = 1
            .OutsideLineStyle = 7
        End With

        ' FrameParm(34) must run before any FramLin call in this method, because every row label
        ' below is read through FramLin after it.
        Dim appo As Short = 34

        Wtabelle2.FrameParm(appo)

        appo_stringa_1 = Wtabelle2.FramLin()
        ' The backslash and exclamation characters are removed from the title text before it goes
        ' into the merged header cell.
        appo_stringa_1 = appo_stringa_1.Replace("\", "")
        appo_stringa_1 = appo_stringa_1.Replace("!", "")
        tbl.Cell(iRow, 1).Range.Text = appo_stringa_1

        ' This line is the label for the speed-name row. Left(..., Len - 1) drops its last
        ' character, so the line must not be empty: a length of 0 would ask Left for -1
        ' characters.
        appo_stringa = Wtabelle2.FramLin()
        appo_stringa = Left(appo_stringa, Len(appo_stringa) - 1)
        Str_TTL = Wtabelle2.FramLin()
        ' This line labels the optional second row that is printed only when IS_CRS_ECM is true.
        appo_stringa_1 = Wtabelle2.FramLin()
        Str_TTL = Str_TTL.Replace("\", "")

        larghezza_pagina = ThisDocument.PageSetup.PageWidth
        margine_sinistro = ThisDocument.PageSetup.LeftMargin
        margine_destro = ThisDocument.PageSetup.RightMargin
        ' The usable text width drives every column width below. For example, a width of 595 with
        ' margins of 72 on each side gives 451.
        larghezza_testo = larghezza_pagina - margine_sinistro - margine_destro
        tbl.Spacing = spazio_tra_colonne

        ' Alignment 0 is left for the label cell and 1 is centred for the speed cells. Both i and
        ' SpeedIdx are not local to this method, so these loops change shared variables.
        tbl.Cell(iRow, 1).Range.ParagraphFormat.Alignment = 0
        appo = totCols
        i = 2
        While i <= appo
            tbl.Cell(iRow, i).Range.ParagraphFormat.Alignment = 1
            i = CShort(i + 1)
        End While

        ' Type 2 is wdPreferredWidthPercent, so each larghezza_tabella value is a percentage. In
        ' every branch it equals the sum of that branch's column percentages: 45 + 6×9 = 99, 45 +
        ' 3×9 = 72 and 40 + 14 = 54.
        tbl.PreferredWidthType = 2
        Dim totCols_appo As Short

        If (Selected_Speed_Range = InpPosSpeed_ALL Or Selected_Speed_Range = InpPosSpeed_5Standard) And SCELTA() = False Then
            larghezza_tabella = 99
            ' The loop reads one percentage per column, so this branch needs totCols of seven or
            ' fewer. With a text width of 451, column 1 gets 202.95 and each speed column gets
            ' 40.59.
            Colonne_vel_preferenziale = New Single() {45, 9, 9, 9, 9, 9, 9}
            totCols_appo = totCols
            i = 1
            While i <= totCols_appo
                tbl.Columns(i).Width = larghezza_testo * Colonne_vel_preferenziale(i - 1) / 100
                i = CShort(i + 1)
            End While

            tbl.PreferredWidth = larghezza_tabella

            COLUMN_SELECTED = SELECTED_COLUMN
            tbl.Rows.Add()
            iRow = iRow + 1
            tbl.Cell(iRow, 1).Range.Text = Trim(appo_stringa)

            For SpeedIdx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
                ' This maps a speed index to a table column. With FIRST_POS_OF_SPEEDS_SAVED = 1,
                ' speed 1 goes to column 2 and speed 3 to column 4. The same mapping is used by
                ' every per-speed loop.
                tbl.Cell(iRow, SpeedIdx - FIRST_POS_OF_SPEEDS_SAVED + 2).Range.Text = H_SPEED_NAME(SpeedIdx)
            Next
            ' Column 1 holds labels, hence the +1. A zero or out-of-range selection leaves the
            ' speed names plain.
            If COLUMN_SELECTED > 0 And COLUMN_SELECTED <= LAST_POS_OF_SPEEDS_SAVED Then
                tbl.Cell(iRow, COLUMN_SELECTED + 1).Range.Font.Bold = True
            End If

            If IS_CRS_ECM() Then
                tbl.Rows.Add()
                iRow = iRow + 1
                tbl.Cell(iRow, 1).Range.Text = appo_stringa_1

                For SpeedIdx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
                    ' The speed name is converted by DecP and shown with one decimal.
                    PresVelPrint = Format(DecP(H_SPEED_NAME(SpeedIdx)), "0.0")
                    tbl.Cell(iRow, SpeedIdx - FIRST_POS_OF_SPEEDS_SAVED + 2).Range.Text = PresVelPrint
                Next

            End If
        ElseIf (Selected_Speed_Range = InpPosSpeed_3Standard And SCELTA() = False) Or inp(ActualPos).ResaMax = -3 Then
            larghezza_tabella = 72
            Colonne_vel_preferenziale = New Single() {45, 9, 9, 9}
            totCols_appo = totCols
            i = 1
            While i <= totCols_appo
                tbl.Columns(i).Width = larghezza_testo * Colonne_vel_preferenziale(i - 1) / 100
                i = CShort(i + 1)
            End While

            tbl.PreferredWidth = larghezza_tabella
            tbl.Rows.Add()
            iRow = iRow + 1
            tbl.Cell(iRow, 1).Range.Text = Trim(appo_stringa)

            For SpeedIdx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
                tbl.Cell(iRow, SpeedIdx - FIRST_POS_OF_SPEEDS_SAVED + 2).Range.Text = H_SPEED_NAME(SpeedIdx)
            Next

            If IS_CRS_ECM() Then
                tbl.Rows.Add()
                iRow = iRow + 1
                tbl.Cell(iRow, 1).Range.Text = appo_stringa_1
                For SpeedIdx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
                    tbl.Cell(iRow, SpeedIdx - FIRST_POS_OF_SPEEDS_SAVED + 2).Range.Text = H_SPEED_NAME(SpeedIdx)
                Next

            End If
        Else
            larghezza_tabella = 54
            ' Only two percentages exist here, so this layout assumes totCols is at most 2. The
            ' second cell holds a single range name instead of one name per speed.
            Colonne_vel_preferenziale = New Single() {40, 14}

            totCols_appo = totCols
            i = 1
            While i <= totCols_appo
                tbl.Columns(i).Width = larghezza_testo * Colonne_vel_preferenziale(i - 1) / 100
                i = CShort(i + 1)
            End While
            tbl.PreferredWidth = larghezza_tabella

            tbl.Rows.Add()
            iRow = iRow + 1
            tbl.Cell(iRow, 1).Range.Text = Trim(appo_stringa)
            tbl.Cell(iRow, 2).Range.Text = Speed_Range_Names_in_input_2(True)
        End If

        Str_TTL = Wtabelle2.FramLin()
        tbl.Rows.Add()
        iRow = iRow + 1
        tbl.Cell(iRow, 1).Range.Text = Str_TTL

        For SpeedIdx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
            ' SpeedIdx is not a local loop variable, and the cell shows whatever ValToPrint holds
            ' once GiveAirFlow returns.
            GiveAirFlow()
            tbl.Cell(iRow, SpeedIdx - FIRST_POS_OF_SPEEDS_SAVED + 2).Range.Text = Format(ValToPrint, "0")
        Next

        Str_TTL = Wtabelle2.FramLin()


        tbl.Rows.Add()
        iRow = iRow + 1
        tbl.Cell(iRow, 1).Range.Text = Str_TTL

        For SpeedIdx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
            ' With a single speed, MotorW_1speed is printed instead of the per-speed H_MotorW
            ' entry.
            If (NumOfSpeeds = 1) Then
                ValToPrint = MotorW_1speed
            Else
                ValToPrint = H_MotorW(SpeedIdx)
            End If
            tbl.Cell(iRow, SpeedIdx - FIRST_POS_OF_SPEEDS_SAVED + 2).Range.Text = Format(ValToPrint, "0")
        Next
        ' This label is read unconditionally, even though only the current row below uses it, so
        ' later FramLin calls stay aligned with their rows.
        Str_TTL = Wtabelle2.FramLin()

        Dim Motor_power_real As Single
        Dim Mot_power_amp As Single

        If IsUser("MELREMEX") And (IS_CRSO() Or IS_CRS_ECM() Or IS_CRSL() Or IS_CRSL_ECM() Or IS_MTL() Or IS_MTL_ECM()) Then
            tbl.Rows.Add()
            iRow = iRow + 1
            tbl.Cell(iRow, 1).Range.Text = Str_TTL
            For SpeedIdx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
                If (NumOfSpeeds = 1) Then
                    Motor_power_real = MotorW_1speed
                Else
                    Motor_power_real = H_MotorW(SpeedIdx)
                End If
                If IS_CRSO() Or IS_CRSL() Or IS_MTL() Then
                    ' For example, 115 W gives 115 / 230 / 0.96 ≈ 0.52 here, and 115 / 230 / 0.54
                    ' ≈ 0.93 in the other case.
                    Mot_power_amp = Motor_power_real / 230 / 0.96F
                Else
                    Mot_power_amp = Motor_power_real / 230 / 0.54F
                End If
                ValToPrint = Mot_power_amp
                tbl.Cell(iRow, SpeedIdx - FIRST_POS_OF_SPEEDS_SAVED + 2).Range.Text = Format(ValToPrint, "0.00")
            Next
        End If

        ' DEFINE_DBA_OUT runs first because the flags, DBA_TEXT and DBA_VALS read below are used
        ' only after it.
        DEFINE_DBA_OUT()
        If DBA_LINE_RQRD Then
            tbl.Rows.Add()
            iRow = iRow + 1
            ' Each group of noise rows is printed in the order of second index 1, then 3, then 2,
            ' first for first index 2 and then for 1. Moving a block changes the row order.
            tbl.Cell(iRow, 1).Range.Text = DBA_TEXT(2, 1)
            For SpeedIdx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
                tbl.Cell(iRow, SpeedIdx - FIRST_POS_OF_SPEEDS_SAVED + 2).Range.Text = Format(DBA_VALS(2, 1, SpeedIdx), "0")
            Next
        End If

        If DBA_InOut_LINES_RQRD Then
            tbl.Rows.Add()
            iRow = iRow + 1
            tbl.Cell(iRow, 1).Range.Text = DBA_TEXT(2, 3)
            For SpeedIdx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
                tbl.Cell(iRow, SpeedIdx - FIRST_POS_OF_SPEEDS_SAVED + 2).Range.Text = Format(DBA_VALS(2, 3, SpeedIdx), "0")
            Next
        End If

        If DBA_InOut_LINES_RQRD Then
            tbl.Rows.Add()
            iRow = iRow + 1
            tbl.Cell(iRow, 1).Range.Text = DBA_TEXT(2, 2)
            For SpeedIdx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
                tbl.Cell(iRow, SpeedIdx - FIRST_POS_OF_SPEEDS_SAVED + 2).Range.Text = Format(DBA_VALS(2, 2, SpeedIdx), "0")
            Next
        End If

        If DBA_LINE_RQRD Then
            tbl.Rows.Add()
            iRow = iRow + 1
            tbl.Cell(iRow, 1).Range.Text = DBA_TEXT(1, 1)
            For SpeedIdx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
                tbl.Cell(iRow, SpeedIdx - FIRST_POS_OF_SPEEDS_SAVED + 2).Range.Text = Format(DBA_VALS(1, 1, SpeedIdx), "0")
            Next
        End If

        If DBA_InOut_LINES_RQRD Then
            tbl.Rows.Add()
            iRow = iRow + 1
            tbl.Cell(iRow, 1).Range.Text = DBA_TEXT(1, 3)
            For SpeedIdx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
                tbl.Cell(iRow, SpeedIdx - FIRST_POS_OF_SPEEDS_SAVED + 2).Range.Text = Format(DBA_VALS(1, 3, SpeedIdx), "0")
            Next
        End If

        If DBA_InOut_LINES_RQRD Then
            tbl.Rows.Add()
            iRow = iRow + 1
            tbl.Cell(iRow, 1).Range.Text = DBA_TEXT(1, 2)
            For SpeedIdx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
                tbl.Cell(iRow, SpeedIdx - FIRST_POS_OF_SPEEDS_SAVED + 2).Range.Text = Format(DBA_VALS(1, 2, SpeedIdx), "0")
            Next
        End If

        Dim OBJ_TEXT As String
        Dim OBJ_TEXT_PRINT As String
        Dim OBJ_Pos_R As Integer
        OBJ_Pos_R = 0
        OBJ_TEXT = ""
        OBJ_TEXT_PRINT = ""
        ' An empty Str_Dim skips the row, and OBJ_Pos_R then stays 0, which later means there is
        ' no row to merge. When OBJ_TEXT is set it goes on a second line in the label cell.
        Give_Dimensions(OBJ_TEXT_PRINT, Str_Dim, OBJ_TEXT)
        If Str_Dim <> "" Then
            Str_TTL = OBJ_TEXT_PRINT
            If OBJ_TEXT <> "" Then
                Str_TTL = Str_TTL & vbCr & OBJ_TEXT
            End If
            tbl.Rows.Add()
            iRow = iRow + 1
            tbl.Cell(iRow, 1).Range.Text = Str_TTL
            tbl.Cell(iRow, 2).Range.Text = Str_Dim
            OBJ_Pos_R = iRow
        End If

        Dim CON_R_POS_ctrl As Integer
        Dim CON_R_POS As Integer
        CON_R_POS_ctrl = 0
        CON_R_POS = 0
        ' The row numbers are recorded so that the value cell can later be merged across the speed
        ' columns. A second row is added only when there are exactly two coils.
        If IsUser("OEM") Then
            Dim CON_TEXT As String
            Dim CON_TEXT_R As String
            Dim CON_TEXT_1 As String
            Dim CON_TEXT_R_1 As String

            CON_TEXT = ""
            CON_TEXT_R = ""
            CON_TEXT_1 = ""
            CON_TEXT_R_1 = ""

            Give_Connections(CON_TEXT_1, CON_TEXT, CON_TEXT_R_1, CON_TEXT_R)
            tbl.Rows.Add()
            iRow = iRow + 1
            tbl.Cell(iRow, 1).Range.Text = CON_TEXT_1
            tbl.Cell(iRow, 2).Range.Text = CON_TEXT
            CON_R_POS_ctrl = iRow
            If NumOfCoils = 2 Then
                tbl.Rows.Add()
                iRow = iRow + 1
                tbl.Cell(iRow, 1).Range.Text = CON_TEXT_R_1
                tbl.Cell(iRow, 2).Range.Text = CON_TEXT_R
                CON_R_POS = iRow
            End If
        End If

        ' This closing line is later merged across every column.
        Str_TTL = Wtabelle2.FramLin()

        tbl.Rows.Add()
        iRow = iRow + 1
        tbl.Cell(iRow, 1).Range.Text = Str_TTL

        ' Shade the header row and every other row.
        tbl.Rows(1).Shading.BackgroundPatternColor = 12903679
        Dim i_row As Short
        ' Only odd rows from 3 up are shaded. In a six-row table, rows 3 and 5 are shaded while
        ' rows 2, 4 and 6 keep no fill.
        For i_row = 2 To iRow
            If (i_row Mod 2) <> 0 Then
                tbl.Rows(i_row).Shading.BackgroundPatternColor = 14737632
            End If
            tbl.Rows(i_row).Alignment = 1
        Next

        ' Merging changes the cell count of a row, so it happens only after all rows and shading
        ' are done, using the recorded row numbers. The value-cell merges need more than two
        ' columns, because with two columns the value cell already is the last cell.
        tbl.Cell(1, 1).merge(tbl.Cell(1, totCols))
        If totCols > 2 Then

            If OBJ_Pos_R > 0 Then
                tbl.Cell(OBJ_Pos_R, 2).merge(tbl.Cell(OBJ_Pos_R, totCols))
            End If
            If CON_R_POS_ctrl > 0 Then
                tbl.Cell(CON_R_POS_ctrl, 2).merge(tbl.Cell(CON_R_POS_ctrl, totCols))
            End If
            If CON_R_POS > 0 Then
                tbl.Cell(CON_R_POS, 2).merge(tbl.Cell(CON_R_POS, totCols))
            End If
        End If

        tbl.Cell(iRow, 1).merge(tbl.Cell(iRow, totCols))
        tbl.Cell(1, 1).Range.ParagraphFormat.Alignment = 1
        tbl.Cell(1, 1).Range.Font.Bold = True
        tbl.Rows.Alignment = 1

        ' The selection is returned to the end of the story so that later output goes after the
        ' table.
        Selection.EndOf(wdStory, wdMove)
        Selection.Collapse(Direction:=Sel_Index)
    End Sub

End Module
