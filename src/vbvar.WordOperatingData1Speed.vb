' Appends a one-speed operating-data table to the end of the Word document. It reads successive
' text lines from FramLin and splits each with the local lambda into a row label (F) and a number
' format (u). It then adds a row only when the matching value applies to the current function
' (Fun) or inputs. Every FramLin line is read even when its row is skipped, so the order of reads
' must stay in step with the lines FramLin returns. The lambda, tbl, rng, F, u and ValToPrint
' share module-level state.
Partial Module vbvar

    Private Sub WORD_PrtOpDat1Speed()
        ' Splits u at the first "#": the text before it becomes label F, and the first
        ' space-delimited token from "#" on becomes format u. For example, "Temperature: #0.0 °C"
        ' gives F = "Temperature" and u = "0.0". With no "#", u becomes empty and F keeps the raw
        ' line uncleaned.
        Dim WORD_WrtTextBlock As LAMBDA_GOSUB = Sub()
                                                    Dim ln As Integer = u.IndexOf("#")
                                                    If ln < 0 Then
                                                        F = u
                                                        u = ""
                                                        Exit Sub
                                                    End If
                                                    ' When "#" is the first character, F is empty and u
                                                    ' is not cut at a space, so the whole line becomes
                                                    ' the format.
                                                    If ln = 0 Then
                                                        F = ""
                                                    Else
                                                        F = u.Substring(0, ln)
                                                        u = u.Substring(ln)
                                                        ln = u.IndexOf(" ")
                                                        If ln > 0 Then
                                                            u = u.Substring(0, ln)
                                                        End If
                                                    End If
                                                    ' Turns each "#" into a space and trims, so the
                                                    ' leading "#" marker disappears from the format
                                                    ' string.
                                                    u = Trim(u.Replace("#", " "))
                                                    F = F.Replace(":", " ")
                                                    F = F.Replace("\", " ")
                                                    ' Ten passes of replacing double spaces with single
                                                    ' ones collapse the gaps left after ":" and "\"
                                                    ' become spaces.
                                                    For ln = 1 To 10
                                                        F = F.Replace("  ", " ")
                                                    Next ln
                                                    F = Trim(F)
                                                End Sub
        Dim RowIdx As Integer = 1
        Dim NumOfColumns As Short = NumOfSpeeds + 1
        Dim RowTV As Short
        Dim Str2 As String
        Dim Str3 As String
        Dim StyleIdx As Integer
        Dim StyleRow As Integer
        Dim PageW As Single
        Dim k As Single
        Dim m As Single
        Dim l As Single
        Dim Str9 As String

        ' Moves the insertion point to the end of the story so the table follows any earlier
        ' content.
        Selection.EndOf(wdStory, wdMove)
        Dim wdCollapseEnd As Integer = 0
        Selection.Collapse(Direction:=wdCollapseEnd)

        Selection.TypeParagraph()
        Selection.TypeText(" ")
        rng = ThisDocument.Content
        rng.Collapse(wdCollapseEnd)
        ' The table starts with one header row; data rows are appended one at a time below.
        tbl = Selection.Tables.Add(rng, 1, NumOfColumns)
        tbl.Rows(1).HeadingFormat = True
        tbl.Rows.AllowBreakAcrossPages = False

        ' The shared table style is created only on the first call; later tables reuse it by name.
        If MyTableStyleName = "" Then
            MyTableStyleName = "MyTableStyle"
            MyTableStyle = ThisDocument.Styles.Add(Name:=MyTableStyleName, Type:=3)
            StyleIdx = 4
            MyTableStyle.Table.Condition(StyleIdx).ParagraphFormat.KeepWithNext = True
            StyleRow = 0
            MyTableStyle.Table.Condition(StyleRow).ParagraphFormat.KeepWithNext = True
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

        PageW = ThisDocument.PageSetup.PageWidth
        k = ThisDocument.PageSetup.LeftMargin
        m = ThisDocument.PageSetup.RightMargin
        ' Printable width is page width minus both margins, which is the base for the column
        ' percentages below.
        l = PageW - k - m
        tbl.Spacing = 0

        tbl.Cell(RowIdx, 1).Range.ParagraphFormat.Alignment = 0

        For i = 2 To NumOfColumns
            tbl.Cell(RowIdx, i).Range.ParagraphFormat.Alignment = 1

        Next i

        tbl.PreferredWidthType = 2
        SetVarOneSpeed()

        FrameParm(27)
        F = FramLin()
        Str2 = FramLin() + " " + FunzNam(Fun)
        Str3 = FramLin() + " " + Speed_Range_Names_in_input_2(True)

        ' The header combines the function name line and the speed-range line, and later spans all
        ' columns after the merge.
        tbl.Cell(RowIdx, 1).Range.Text = Trim(Str2) + " " + Trim(Str3)

        ' Consumes the next frame line; F is overwritten by the next WORD_WrtTextBlock call before
        ' it is used.
        F = FramLin()

        Dim WidthTotal As Single = 54

        Dim col_width_pc() As Single = {38, 16}

        ' Each column width is a percentage of the printable width. For example, with l = 455,
        ' column 1 gets 4.55 × 38 = 172.9 and column 2 gets 4.55 × 16 = 72.8.
        For i = 1 To NumOfColumns
            tbl.Columns(i).Width = l / 100 * col_width_pc(i - 1)
        Next i

        tbl.PreferredWidth = WidthTotal

        ' Each block follows the same pattern: read a frame line, split it into label and format,
        ' then optionally add a row with the formatted value.
        u = FramLin()
        WORD_WrtTextBlock()

        ' The line is always read above, so skipping the row keeps later labels aligned.
        If ExtPressIdx > 0 Then
            ValToPrint = EXT_PRESS_VAL()
            tbl.Rows.Add()
            RowIdx = RowIdx + 1
            tbl.Cell(RowIdx, 1).Range.Text = F
            tbl.Cell(RowIdx, 2).Range.Text = Format(ValToPrint, u)
        End If

        u = FramLin()
        WORD_WrtTextBlock()

        tbl.Rows.Add()
        RowIdx = RowIdx + 1
        tbl.Cell(RowIdx, 1).Range.Text = F
        tbl.Cell(RowIdx, 2).Range.Text = Format(TS, u)

        u = FramLin()
        WORD_WrtTextBlock()

        If (Fun = 2) And (IsAirRh) Then
            ValToPrint = inp(ActualPos).UR1
            tbl.Rows.Add()
            RowIdx = RowIdx + 1
            tbl.Cell(RowIdx, 1).Range.Text = F
            tbl.Cell(RowIdx, 2).Range.Text = Format(ValToPrint, u)
        End If

        u = FramLin()
        WORD_WrtTextBlock()

        If (Fun = 2) And (IsAirTh) Then
            ValToPrint = inp(ActualPos).TH
            tbl.Rows.Add()
            RowIdx = RowIdx + 1
            tbl.Cell(RowIdx, 1).Range.Text = F
            tbl.Cell(RowIdx, 2).Range.Text = Format(ValToPrint, u)
        End If

        u = FramLin()
        WORD_WrtTextBlock()

        tbl.Rows.Add()
        RowIdx = RowIdx + 1
        tbl.Cell(RowIdx, 1).Range.Text = F
        tbl.Cell(RowIdx, 2).Range.Text = Format(TE, u)

        u = FramLin()
        WORD_WrtTextBlock()

        tbl.Rows.Add()
        RowIdx = RowIdx + 1
        tbl.Cell(RowIdx, 1).Range.Text = F
        tbl.Cell(RowIdx, 2).Range.Text = Format(TU, u)

        u = FramLin()
        WORD_WrtTextBlock()

        ' QW is divided by F3600 before printing.
        ValToPrint = QW / F3600
        tbl.Rows.Add()
        RowIdx = RowIdx + 1
        tbl.Cell(RowIdx, 1).Range.Text = F
        tbl.Cell(RowIdx, 2).Range.Text = Format(ValToPrint, u)

        u = FramLin()
        WORD_WrtTextBlock()

        If (Fun = 2) Then
            ValToPrint = Power / F860
            tbl.Rows.Add()
            RowIdx = RowIdx + 1
            tbl.Cell(RowIdx, 1).Range.Text = F
            tbl.Cell(RowIdx, 2).Range.Text = Format(ValToPrint, u)
        End If

        u = FramLin()
        WORD_WrtTextBlock()

        If (Fun = 2) Then
            ValToPrint = PSE / F860
            tbl.Rows.Add()
            RowIdx = RowIdx + 1
            tbl.Cell(RowIdx, 1).Range.Text = F
            tbl.Cell(RowIdx, 2).Range.Text = Format(ValToPrint, u)
        End If

        u = FramLin()
        WORD_WrtTextBlock()

        ' Power is printed here only when Fun is not 2; for Fun = 2 it was printed in the earlier
        ' block.
        If Fun <> 2 Then
            ValToPrint = Power / F860
            tbl.Rows.Add()
            RowIdx = RowIdx + 1
            tbl.Cell(RowIdx, 1).Range.Text = F
            tbl.Cell(RowIdx, 2).Range.Text = Format(ValToPrint, u)
        End If

        u = FramLin()
        WORD_WrtTextBlock()

        ValToPrint = dpw * F10
        tbl.Rows.Add()
        RowIdx = RowIdx + 1
        tbl.Cell(RowIdx, 1).Range.Text = F
        tbl.Cell(RowIdx, 2).Range.Text = Format(ValToPrint, u)

        ' Two frame lines are read. When GlycolConcIdx exceeds 9, the second line supplies the
        ' label and format instead of the first.
        u = FramLin()
        Str9 = FramLin()

        If GlycolConcIdx > 9 Then
            u = Str9
        End If
        WORD_WrtTextBlock()

        ' An index of zero adds no glycol row, but both lines have still been consumed.
        If GlycolConcIdx > 0 Then
            ValToPrint = GlycolConc_from_Index(GlycolConcIdx)
            tbl.Rows.Add()
            RowIdx = RowIdx + 1
            tbl.Cell(RowIdx, 1).Range.Text = F
            tbl.Cell(RowIdx, 2).Range.Text = Format(ValToPrint, u)
        End If

        u = FramLin()
        WORD_WrtTextBlock()

        ValToPrint = L_A_T
        tbl.Rows.Add()
        RowIdx = RowIdx + 1
        tbl.Cell(RowIdx, 1).Range.Text = F
        tbl.Cell(RowIdx, 2).Range.Text = Format(ValToPrint, u)

        tbl.Rows(1).Shading.BackgroundPatternColor = 12903679

        ' Data rows start at row 2, and only odd-numbered rows (3, 5, ...) get the alternate
        ' shading.
        For RowTV = 2 To RowIdx
            If ((RowTV Mod 2) <> 0) Then tbl.Rows(RowTV).Shading.BackgroundPatternColor = 14737632
            tbl.Rows(RowTV).Alignment = 1
        Next RowTV

        ' Merging runs after all rows are filled, because cell(1, i) addressing above relies on
        ' the header row still having every column.
        tbl.Cell(1, 1).merge(tbl.Cell(1, NumOfColumns))
        tbl.Cell(1, 1).Range.ParagraphFormat.Alignment = 1

        tbl.Cell(1, 1).Range.Font.Bold = True

        tbl.Rows.Alignment = 1

        ' Leaves the selection after the table so the next output is appended below it.
        Selection.EndOf(wdStory, wdMove)
        Selection.Collapse(Direction:=wdCollapseEnd)

    End Sub

End Module
