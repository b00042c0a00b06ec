' Builds a Word table of operating data for several fan speeds and appends it at the end of the
' document, with one label column plus one column per saved speed. After FrameParm(94), each
' FramLin call returns the next label line into the shared F, and the local gosubproc cleans that
' label. Rows are added top to bottom, and each data row is filled from either one scalar or a
' per-speed H_ array. Every label line is read even when its row is skipped, so the label sequence
' must stay in the same order as the rows. The routine ends by styling, banding and merging the
' header and parking the selection after the table.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports SpreadsheetLight
Imports DocumentFormat.OpenXml.Drawing.Charts
Imports DocumentFormat.OpenXml.Office2010.CustomUI
Imports DocumentFormat.OpenXml.Bibliography
Imports DocumentFormat.OpenXml.Office.CustomUI

Partial Module vbvar

    Private Sub WORD_PrtOpDat6Speed()

        Dim j, y, z As Integer
        Dim t As String
        Dim h As Short

        Dim tc_value As Single
        Dim j1 As Integer
        Dim j2 As Short

        Dim MyPageWidth, MyLeftMargin, MyRightMargin, MyMaxWidth As Single

        'Remove all these chars from the title row
        Dim gosubproc As LAMBDA_GOSUB = Sub()
                                            ' Mutates the shared F in place. For example "Air temp
                                            ' : \ C" becomes "Air temp C" after the colon and
                                            ' backslash turn into spaces, the doubled spaces
                                            ' collapse and the result is trimmed.
                                            F = F.Replace(":", " ")
                                            F = F.Replace("\", " ")
                                            ' Each pass halves runs of spaces, so ten passes
                                            ' collapse any realistic run to a single space.
                                            For i = 1 To 10
                                                F = F.Replace("  ", " ")
                                            Next
                                            F = Trim(F)
                                        End Sub

        Try

            j1 = 1
            ' One label column plus one column per speed, for example 7 columns for 6 speeds.
            h = NumOfSpeeds + 1

            Selection.EndOf(wdStory, wdMove)
            j = 0
            ' j is 0, which is the Word collapse-to-end direction, so the cursor sits after the
            ' last character before a new paragraph is typed.
            Selection.Collapse(Direction:=j)
            Selection.TypeParagraph()
            Selection.TypeText(" ")

            rng = ThisDocument.Content
            rng.Collapse(j)
            ' rng is the whole document content collapsed to its end, so the table starts with one
            ' row after the paragraph just typed, and rows are appended later.
            tbl = Selection.Tables.Add(rng, 1, h)

            tbl.Rows(1).HeadingFormat = True
            tbl.Rows.AllowBreakAcrossPages = False

            'Create a custom table style, here trying to keep Header Row together with next row,
            ' without losing functionality of autonumbered TOC
            If MyTableStyleName = "" Then
                ' The style is created only once per run because the name is kept in shared state,
                ' so later tables reuse it instead of adding a duplicate style.
                MyTableStyleName = "MyTableStyle"
                'Customize "Heading" table paragraphs to "KeepWithNext" (thus keeping header with 1st row)
                MyTableStyle = ThisDocument.Styles.Add(Name:=MyTableStyleName, Type:=3)

                y = 4
                ' Turns on KeepWithNext for two conditional areas of the table style.
                MyTableStyle.Table.Condition(y).ParagraphFormat.KeepWithNext = True

                z = 0
                MyTableStyle.Table.Condition(z).ParagraphFormat.KeepWithNext = True

            End If
            'Add style name to table object
            tbl.Style = MyTableStyleName
            'Now set some cell paddings for the Table
            tbl.LeftPadding = 4
            tbl.RightPadding = 4
            tbl.BottomPadding = 1
            tbl.TopPadding = 1
            With tbl.Borders
                .Enable = 1
                .InsideLineStyle = 1
                .OutsideLineStyle = 7
            End With

            ' The usable width in points is the page width minus both margins. It is used below to
            ' turn column percentages into absolute widths.
            MyPageWidth = ThisDocument.PageSetup.PageWidth
            MyLeftMargin = ThisDocument.PageSetup.LeftMargin
            MyRightMargin = ThisDocument.PageSetup.RightMargin

            MyMaxWidth = MyPageWidth - MyLeftMargin - MyRightMargin

            tbl.Spacing = 0

            ' Row 1 label cell is left aligned, and the speed cells of row 1 are centred.
            tbl.Cell(j1, 1).Range.ParagraphFormat.Alignment = 0

            For i = 2 To h
                tbl.Cell(j1, i).Range.ParagraphFormat.Alignment = 1
            Next i

            ' Width type 2 is a percentage, so together with tc_value 100 the table asks for the
            ' full text width.
            tbl.PreferredWidthType = 2
            tc_value = 100
            Dim MyColumnWidthsArray() As Single
            'Column %ages below sum has to be 100%
            ' to print table exactly on right side of Page
            MyColumnWidthsArray = New Single() {46, 9, 9, 9, 9, 9, 9}
            If NumOfSpeeds = 5 Then
                ' Five speeds give h = 6, so a 6-entry array summing to 100 is used and indices 0
                ' to 5 are read by the loop below.
                MyColumnWidthsArray = New Single() {50, 10, 10, 10, 10, 10}
            End If

            For i = 1 To h

                tbl.Columns(i).Width = MyMaxWidth * MyColumnWidthsArray(i - 1) / 100

            Next

            tbl.PreferredWidth = tc_value

            'The user "puts your finger" on a speed, and the value is turned into an index
            ' (Actually it's really an Offset of user-finger-chosen-speed in relation to FIRST_POS_OF_SPEEDS_SAVED)
            COLUMN_SELECTED = SELECTED_COLUMN

            ' Must run before the first FramLin, since the FramLin calls that follow walk through
            ' the label lines it prepares.
            FrameParm(94)

            'field: CHANGET cause changes in MSAFRAME 
            'temperature is external parameter to FrameX
            F = FramLin()   '1st line  F is actually defined in FrameX and used here
            gosubproc()
            ' Row 1 holds the title with the FunzNam text appended. Its cells are merged into one
            ' header at the end.
            tbl.Cell(j1, 1).Range.Text = Trim(F) & " " & FunzNam(Fun)

            F = FramLin()   '2nd line
            gosubproc()
            tbl.Rows.Add()
            j1 = j1 + 1
            tbl.Cell(j1, 1).Range.Text = F

            For SpeedIdx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
                ' Maps a saved speed slot to a table column. FIRST_POS_OF_SPEEDS_SAVED lands in
                ' column 2, right after the label column.
                tbl.Cell(j1, (SpeedIdx - FIRST_POS_OF_SPEEDS_SAVED) + 2).Range.Text = H_SPEED_NAME(SpeedIdx)
            Next

            If COLUMN_SELECTED > 0 And COLUMN_SELECTED <= LAST_POS_OF_SPEEDS_SAVED Then
                ' The bold cell is one column right of the offset because column 1 holds labels,
                ' so an offset of 2 bolds column 3 of the speed-name row.
                tbl.Cell(j1, COLUMN_SELECTED + 1).Range.Font.Bold = True
            End If

            'write each input
            F = FramLin()

            ' Only backslashes are stripped from this label. Colons and spacing are kept because
            ' gosubproc is not applied here.
            F = F.Replace("\", "") 'remove "\" kluge characters

            ' The label line above was consumed either way, so the next FramLin stays aligned
            ' whether or not this row is written.
            If IS_CRS_ECM() Then
                u = "0.0"

                tbl.Rows.Add()
                j1 = j1 + 1
                tbl.Cell(j1, 1).Range.Text = F

                For SpeedIdx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
                    ' Converts each speed name through DecP and prints it with one decimal.
                    tbl.Cell(j1, (SpeedIdx - FIRST_POS_OF_SPEEDS_SAVED) + 2).Range.Text = Format(DecP(H_SPEED_NAME(SpeedIdx)), "0.0")
                Next

            End If

            F = FramLin()
            gosubproc()

            If ExtPressIdx > 0 Then
                ' Every speed column gets the same external-pressure value v, so this row is
                ' constant across the row.
                v = EXT_PRESS_VAL()

                tbl.Rows.Add()
                j1 = j1 + 1
                tbl.Cell(j1, 1).Range.Text = F

                For SpeedIdx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
                    tbl.Cell(j1, (SpeedIdx - FIRST_POS_OF_SPEEDS_SAVED) + 2).Range.Text = Format(v, "0")
                Next
            End If

            F = FramLin()
            gosubproc()
            tbl.Rows.Add()
            j1 = j1 + 1
            tbl.Cell(j1, 1).Range.Text = F
            'write each output
            For SpeedIdx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
                ' TS is one scalar, so every speed column repeats the same value.
                tbl.Cell(j1, (SpeedIdx - FIRST_POS_OF_SPEEDS_SAVED) + 2).Range.Text = Format(TS, "0.0")
            Next


            F = FramLin()
            gosubproc()
            'write adimensional groups
            If Fun = 2 And IsAirRh Then
                tbl.Rows.Add()
                j1 = j1 + 1
                tbl.Cell(j1, 1).Range.Text = F
                For SpeedIdx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED

                    ' Every column repeats the value from the single entry inp(ActualPos), not a
                    ' per-speed entry.
                    tbl.Cell(j1, (SpeedIdx - FIRST_POS_OF_SPEEDS_SAVED) + 2).Range.Text = Format(inp(ActualPos).UR1, "0")

                Next
            End If

            F = FramLin()
            gosubproc()
            If Fun = 2 And IsAirTh Then
                tbl.Rows.Add()
                j1 = j1 + 1
                tbl.Cell(j1, 1).Range.Text = F
                For SpeedIdx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
                    tbl.Cell(j1, (SpeedIdx - FIRST_POS_OF_SPEEDS_SAVED) + 2).Range.Text = Format(inp(ActualPos).TH, "0.0")
                Next
            End If
            F = FramLin()
            gosubproc()
            tbl.Rows.Add()
            j1 = j1 + 1
            tbl.Cell(j1, 1).Range.Text = F
            For SpeedIdx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
                ' TE is a single value, repeated in every speed column.
                tbl.Cell(j1, (SpeedIdx - FIRST_POS_OF_SPEEDS_SAVED) + 2).Range.Text = Format(TE, "0.0")
            Next
            F = FramLin()
            gosubproc()

            tbl.Rows.Add()
            j1 = j1 + 1
            tbl.Cell(j1, 1).Range.Text = F
            For SpeedIdx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
                ' From here, rows read per-speed arrays indexed by SpeedIdx, so each column can
                ' differ.
                tbl.Cell(j1, (SpeedIdx - FIRST_POS_OF_SPEEDS_SAVED) + 2).Range.Text = Format(H_TU(SpeedIdx), "0.0")
            Next
            F = FramLin()
            gosubproc()

            tbl.Rows.Add()
            j1 = j1 + 1
            tbl.Cell(j1, 1).Range.Text = F
            For SpeedIdx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
                tbl.Cell(j1, (SpeedIdx - FIRST_POS_OF_SPEEDS_SAVED) + 2).Range.Text = Format(H_qw(SpeedIdx), "0.000")
            Next

            F = FramLin()
            gosubproc()

            'write of power in 't'
            If Fun = 2 Then
                tbl.Rows.Add()
                j1 = j1 + 1
                tbl.Cell(j1, 1).Range.Text = F
                For SpeedIdx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
                    ' When Fun is 2, power comes before noise. Otherwise the power row further
                    ' down uses its own label line, and exactly one of the two power rows is
                    ' written.
                    tbl.Cell(j1, (SpeedIdx - FIRST_POS_OF_SPEEDS_SAVED) + 2).Range.Text = Format(H_Power(SpeedIdx), "0")
                Next
            End If
            F = FramLin()
            gosubproc()

            'write of noise in 't'
            If Fun = 2 Then
                tbl.Rows.Add()
                j1 = j1 + 1
                tbl.Cell(j1, 1).Range.Text = F
                For SpeedIdx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED

                    tbl.Cell(j1, (SpeedIdx - FIRST_POS_OF_SPEEDS_SAVED) + 2).Range.Text = Format(H_PSE(SpeedIdx), "0")
                Next
            End If
            F = FramLin()
            gosubproc()

            'write of power in 't'
            If Not (Fun = 2) Then
                ' This power row is written when Fun is not 2, and its label line was read
                ' regardless of Fun.
                tbl.Rows.Add()
                j1 = j1 + 1
                tbl.Cell(j1, 1).Range.Text = F
                For SpeedIdx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
                    tbl.Cell(j1, (SpeedIdx - FIRST_POS_OF_SPEEDS_SAVED) + 2).Range.Text = Format(H_Power(SpeedIdx), "0")
                Next
            End If
            F = FramLin()
            gosubproc()

            'Print DpW, Pdrop info
            tbl.Rows.Add()
            j1 = j1 + 1
            tbl.Cell(j1, 1).Range.Text = F
            For SpeedIdx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
                tbl.Cell(j1, (SpeedIdx - FIRST_POS_OF_SPEEDS_SAVED) + 2).Range.Text = Format(H_dpw(SpeedIdx), "0.0")
            Next

            F = FramLin()
            ' Two candidate label lines are always consumed. The second one is used only when
            ' GlycolConcIdx is above 9, and the row is omitted entirely when the index is 0 or
            ' below.
            t = FramLin()
            v = GlycolConc_from_Index(GlycolConcIdx)
            If (GlycolConcIdx > 9) Then F = t
            If GlycolConcIdx > 0 Then
                gosubproc()
                tbl.Rows.Add()
                j1 = j1 + 1
                tbl.Cell(j1, 1).Range.Text = F
                For SpeedIdx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
                    tbl.Cell(j1, (SpeedIdx - FIRST_POS_OF_SPEEDS_SAVED) + 2).Range.Text = Format(v, "0")
                Next
            End If


            F = FramLin()
            gosubproc()
            tbl.Rows.Add()
            j1 = j1 + 1
            tbl.Cell(j1, 1).Range.Text = F
            For SpeedIdx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
                tbl.Cell(j1, (SpeedIdx - FIRST_POS_OF_SPEEDS_SAVED) + 2).Range.Text = Format(H_LAT(SpeedIdx), "0.0")
            Next


            ' From row 2 onward, only odd rows (3, 5, 7 and so on) get the band colour, so the
            ' speed-name row stays unshaded.
            tbl.Rows(1).Shading.BackgroundPatternColor = 12903679
            For j2 = 2 To j1
                If (j2 Mod 2) <> 0 Then tbl.Rows(j2).Shading.BackgroundPatternColor = 14737632
            Next

            'merge Table TOP header row
            tbl.Cell(1, 1).merge(tbl.Cell(1, h))
            tbl.Cell(1, 1).Range.ParagraphFormat.Alignment = 1
            tbl.Cell(1, 1).Range.Font.Bold = True
            'TBL Rows align
            tbl.Rows.Alignment = 1
            ' Moves the cursor back to the end of the document so that later output follows the
            ' table rather than landing inside it.
            Selection.EndOf(wdStory, wdMove)
            Selection.Collapse(Direction:=j)

        Catch ex As Exception
            ' Any Word automation failure is shown to the user and the routine returns, leaving
            ' whatever part of the table was already built.
            MsgBox(ex.Message & Chr(13) & ex.ToString & Chr(13) & ex.Source)
        End Try

    End Sub

End Module
