' Appends a per-speed operating-data table to the end of the Word document. The single method
' builds a header row, then adds one row per measure, with one column for each saved speed. Labels
' and format strings come from successive FramLin calls after FrameParm(84), with Split_Text
' between them, so the order of reads must match the order of rows. Some rows depend on the
' function (Fun), the air-side flags, the external-pressure index or the glycol index. Shading, a
' merged title cell and centring are applied after all rows exist.
Imports vb = Microsoft.VisualBasic
Imports System.Math
Imports System.Drawing.Imaging
Imports System.Drawing
Imports Xceed.Words.NET   ''\COILS\DocX.dll
Imports Xceed.Document.NET
Imports System.Xml.XPath

Partial Module vbvar

    Private Sub WORD_PrtOpDat3Speed()
        '//***********************************************************************
        '//    CHART3/CHART.PRT save curve: FUN Speed relations with other measures
        '//***********************************************************************
        Try
            ' cl is the index of the last row written. It starts at the header row and goes up by
            ' one after each Rows.Add, so at the end it equals the row count.
            Dim cl As Integer = 1
            Dim RowsNum As Short
            ' Despite its name, this value is used as the column count: one label column plus one
            ' column per speed.
            RowsNum = NumOfSpeeds + 1

            Dim leftp, pwid As Single
            Dim tw As String

            Dim par_fin As Integer
            ' The cursor is moved to the end of the story and a paragraph holding a space is
            ' typed. The table is then added on the collapsed whole-content range, so it always
            ' lands after any earlier output.
            Selection.EndOf(wdStory, wdMove)
            par_fin = 0
            Selection.Collapse(Direction:=par_fin)
            Selection.TypeParagraph()
            Selection.TypeText(" ")
            rng = ThisDocument.Content
            rng.Collapse(par_fin)
            tbl = Selection.Tables.Add(rng, 1, RowsNum)

            tbl.Rows(1).HeadingFormat = True
            tbl.Rows.AllowBreakAcrossPages = False
            Dim condition As Integer
            Dim condition_row As Integer
            ' The shared table style is created only on the first call while its name is empty.
            ' Later tables reuse it through the module-level name. Conditions 4 and 0 both get
            ' KeepWithNext.
            If MyTableStyleName = "" Then
                MyTableStyleName = "MyTableStyle"
                MyTableStyle = ThisDocument.Styles.Add(Name:=MyTableStyleName, Type:=3)

                condition = 4
                MyTableStyle.Table.Condition(condition).ParagraphFormat.KeepWithNext = True

                condition_row = 0
                MyTableStyle.Table.Condition(condition_row).ParagraphFormat.KeepWithNext = True
            End If

            tbl.Style = MyTableStyleName

            tbl.LeftPadding = 4
            tbl.RightPadding = 4
            tbl.BottomPadding = 1
            tbl.TopPadding = 1

            With tbl.Borders
                .Enable = 1
                .InsideLineStyle = 1
                .OutsideLineStyle = 7
            End With

            pwid = ThisDocument.PageSetup.PageWidth
            leftp = ThisDocument.PageSetup.LeftMargin
            Dim rightm As Single = ThisDocument.PageSetup.RightMargin
            Dim pw As Single
            ' Printable width in points. For example, a 595 pt page with 72 pt margins on each
            ' side gives pw = 451.
            pw = pwid - leftp - rightm ' points

            tbl.Spacing = 0

            tbl.Cell(cl, 1).Range.ParagraphFormat.Alignment = 0

            ' Column 1 of the header row gets one alignment and every speed column gets another.
            ' The header is merged and realigned at the end anyway.
            For i = 2 To RowsNum
                tbl.Cell(cl, i).Range.ParagraphFormat.Alignment = 1
            Next i

            tbl.PreferredWidthType = 2
            Dim tw2 As Single
            tw2 = 72
            ' Widths are percentages of pw, one per column, indexed from 0. With pw = 451, column
            ' 1 is 451*45/100 = 202.95 pt and each speed column is 40.59 pt.
            Dim widths As Single() = New Single(3) {45, 9, 9, 9}
            For i = 1 To RowsNum
                tbl.Columns(i).Width = pw * widths(i - 1) / 100
            Next
            tbl.PreferredWidth = tw2

            '*************************** FIRST COLUMN ******************************
            Dim resa_caption As String
            ' FrameParm(84) runs before the first FramLin read, so every label and format string
            ' below comes from the sequence it sets up.
            FrameParm(84)
            TabCharPitch = 6

            resa_caption = FramLin()
            Dim larghezze_first_col As Single() = New Single(3) {40, 10, 10, 10}
            resa_caption = resa_caption.Replace("\", "")
            ' Backslashes are stripped from the caption, and the name of the current function is
            ' appended to it.
            tbl.Cell(cl, 1).Range.Text = vb.Trim(resa_caption) + " " + FunzNam(Fun)
            '****** Unit of measure Cell (1,2) ******

            u = FramLin()
            ' Only the text before the first colon is kept. For example, "kW:abc" becomes "kW". A
            ' colon at position 0, or no colon at all, leaves the string whole.
            i = u.IndexOf(":")
            If (i > 0) Then
                u = u.Substring(0, i)
            End If
            u = u.Replace("\", "")

            tbl.Rows.Add()
            cl = cl + 1
            '**** Speed Name Cell(2,3,4,5,6) ******

            tbl.Cell(cl, 1).Range.Text = F
            For SpeedIdx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
                ' Saved speed index SpeedIdx goes to column SpeedIdx - FIRST_POS_OF_SPEEDS_SAVED +
                ' 2. The first saved speed therefore fills column 2, and each later one fills the
                ' next column.
                tbl.Cell(cl, SpeedIdx - FIRST_POS_OF_SPEEDS_SAVED + 2).Range.Text = H_SPEED_NAME(SpeedIdx)
            Next

            F = FramLin()
            F = F.Replace("\", "")

            '*************************** EXTERNAL PRESSIONE **************************************
            If IS_CRS_ECM() Then
                tbl.Rows.Add()
                cl = cl + 1

                tbl.Cell(cl, 1).Range.Text = F
                For SpeedIdx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
                    tbl.Cell(cl, SpeedIdx - FIRST_POS_OF_SPEEDS_SAVED + 2).Range.Text = H_SPEED_NAME(SpeedIdx)
                Next

            End If

            ' This read and Split_Text run even when the row below is skipped. The reads that
            ' follow therefore keep the same order whatever branch is taken.
            u = FramLin()
            Split_Text()

            ' The same external pressure value is written in every speed column.
            If ExtPressIdx > 0 Then

                v = EXT_PRESS_VAL()
                tbl.Rows.Add()
                cl = cl + 1

                tbl.Cell(cl, 1).Range.Text = F
                For SpeedIdx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
                    tw = vb.Format(v, u)
                    ' When ResaMax of the current input is -3, every column except SpeedIdx 2
                    ' shows "-" instead of the value.
                    If (inp(ActualPos).ResaMax = -3) AndAlso (SpeedIdx <> 2) Then tw = "-"
                    tbl.Cell(cl, SpeedIdx - FIRST_POS_OF_SPEEDS_SAVED + 2).Range.Text = tw
                Next

            End If
            '************************FROM RH ****************************

            u = FramLin()
            Split_Text()
            tbl.Rows.Add()
            cl = cl + 1

            tbl.Cell(cl, 1).Range.Text = F
            For SpeedIdx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
                ' TS is one value, so it repeats across all speed columns.
                tbl.Cell(cl, SpeedIdx - FIRST_POS_OF_SPEEDS_SAVED + 2).Range.Text = vb.Format(TS, u)
            Next

            u = FramLin()
            Split_Text()

            '************************FROM (R) ************************

            If (((Fun = FUN_COOLING) And IsAirRh) <> 0) Then
                tbl.Rows.Add()
                cl = cl + 1

                tbl.Cell(cl, 1).Range.Text = F
                For SpeedIdx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
                    tbl.Cell(cl, SpeedIdx - FIRST_POS_OF_SPEEDS_SAVED + 2).Range.Text = vb.Format(inp(ActualPos).UR1, u)
                Next
            End If

            u = FramLin()
            Split_Text()
            '************************ (W) FROM R --> (TH) water ************************

            If (((Fun = FUN_COOLING) And IsAirTh) <> 0) Then

                tbl.Rows.Add()
                cl = cl + 1

                tbl.Cell(cl, 1).Range.Text = F
                For SpeedIdx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
                    tbl.Cell(cl, SpeedIdx - FIRST_POS_OF_SPEEDS_SAVED + 2).Range.Text = vb.Format(inp(ActualPos).TH, u)
                Next
            End If

            u = FramLin()
            Split_Text()

            '************************ Temp. Esterna *********************************

            tbl.Rows.Add()
            cl = cl + 1

            tbl.Cell(cl, 1).Range.Text = F
            For SpeedIdx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
                tbl.Cell(cl, SpeedIdx - FIRST_POS_OF_SPEEDS_SAVED + 2).Range.Text = vb.Format(TE, u)
            Next

            u = FramLin()
            Split_Text()
            '************************ VELOCITY *******************************

            tbl.Rows.Add()
            cl = cl + 1

            tbl.Cell(cl, 1).Range.Text = F
            ' From this row on, the values are per-speed arrays indexed by SpeedIdx, so each
            ' column can differ.
            For SpeedIdx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
                tbl.Cell(cl, SpeedIdx - FIRST_POS_OF_SPEEDS_SAVED + 2).Range.Text = vb.Format(H_TU(SpeedIdx), u)
            Next

            u = FramLin()
            Split_Text()
            '************************ FLOW AIR **********************

            tbl.Rows.Add()
            cl = cl + 1

            tbl.Cell(cl, 1).Range.Text = F
            For SpeedIdx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
                tbl.Cell(cl, SpeedIdx - FIRST_POS_OF_SPEEDS_SAVED + 2).Range.Text = vb.Format(H_qw(SpeedIdx), u)
            Next

            u = FramLin()
            Split_Text()
            '************************ Power Motore **********************
            If Fun = FUN_COOLING Then
                tbl.Rows.Add()
                cl = cl + 1

                tbl.Cell(cl, 1).Range.Text = F
                For SpeedIdx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
                    tbl.Cell(cl, SpeedIdx - FIRST_POS_OF_SPEEDS_SAVED + 2).Range.Text = vb.Format(H_Power(SpeedIdx), u)
                Next
            End If
            u = FramLin()

            Split_Text()
            '***************** Static Pressure from units *****************
            If Fun = FUN_COOLING Then
                tbl.Rows.Add()
                cl = cl + 1

                tbl.Cell(cl, 1).Range.Text = F
                For SpeedIdx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
                    tbl.Cell(cl, SpeedIdx - FIRST_POS_OF_SPEEDS_SAVED + 2).Range.Text = vb.Format(H_PSE(SpeedIdx), u)
                Next
            End If
            u = FramLin()

            Split_Text()
            '********************* Motor Power ****************************

            If Fun <> FUN_COOLING Then
                tbl.Rows.Add()
                cl = cl + 1

                tbl.Cell(cl, 1).Range.Text = F
                For SpeedIdx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
                    tbl.Cell(cl, SpeedIdx - FIRST_POS_OF_SPEEDS_SAVED + 2).Range.Text = vb.Format(H_Power(SpeedIdx), u)
                Next


            End If
            u = FramLin()
            Split_Text()

            '******************* Static pressure from head loss ************

            tbl.Rows.Add()
            cl = cl + 1

            tbl.Cell(cl, 1).Range.Text = F
            For SpeedIdx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
                tbl.Cell(cl, SpeedIdx - FIRST_POS_OF_SPEEDS_SAVED + 2).Range.Text = vb.Format(H_dpw(SpeedIdx), u)
            Next

            u = FramLin()
            ' Two lines are read here. u is the default format and F is an alternative that
            ' replaces u when GlycolConcIdx is above 9.
            F = FramLin()
            '*********************** GLYCOL ****************
            v = GlycolConc_from_Index(GlycolConcIdx)
            If (GlycolConcIdx > 9) Then
                u = F
            End If
            ' With GlycolConcIdx at 0 no row is added and Split_Text is not called for this pair
            ' of reads.
            If GlycolConcIdx > 0 Then
                Split_Text()
                tbl.Rows.Add()
                cl = cl + 1
                tbl.Cell(cl, 1).Range.Text = F
                For SpeedIdx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
                    tbl.Cell(cl, SpeedIdx - FIRST_POS_OF_SPEEDS_SAVED + 2).Range.Text = vb.Format(v, u)
                Next
            End If
            u = FramLin()

            Split_Text()
            tbl.Rows.Add()
            cl = cl + 1

            ' The last data row is written unconditionally and is not followed by another read.
            tbl.Cell(cl, 1).Range.Text = F
            For SpeedIdx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
                tbl.Cell(cl, SpeedIdx - FIRST_POS_OF_SPEEDS_SAVED + 2).Range.Text = vb.Format(H_LAT(SpeedIdx), u)
            Next


            '************************** End Table *************************************

            With tbl.Rows(1).Shading
                .BackgroundPatternColor = 12903679
            End With

            ' Only odd rows from 3 upward are shaded, for example rows 3, 5 and 7. Row 2 and the
            ' other even rows keep the style default, and row 1 has its own colour set above.
            For r As Short = 2 To cl
                If r Mod 2 <> 0 Then
                    With tbl.Rows(r).Shading
                        .BackgroundPatternColor = 14737632
                    End With
                End If
            Next
            ' Merging spans the caption across all RowsNum columns. The following lines then
            ' centre and bold the merged cell.
            tbl.Cell(1, 1).merge(tbl.Cell(1, RowsNum))

            tbl.Cell(1, 1).Range.ParagraphFormat.Alignment = 1
            tbl.Cell(1, 1).Range.Font.Bold = True

            tbl.Rows.Alignment = 1
            ' The cursor is parked after the table so that later output is appended below it.
            Selection.EndOf(wdStory, wdMove)
            Selection.Collapse(Direction:=par_fin)

        Catch ex As Exception
            ' The error is only shown, not rethrown, so the caller continues and any rows added
            ' before the failure stay in the document.
            MsgBox(ex.Message + vbCr + ex.ToString + vbCr + ex.Source)
        End Try
    End Sub

End Module
