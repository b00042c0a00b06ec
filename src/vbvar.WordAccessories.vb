' Appends to the active Word document a bordered two-column table listing accessory names,
' numbered consecutively under a header row. WORD_PrintAccessor moves the selection to the end of
' the story and inserts the table there. It fills the header from FrameParm(38) and FramLin, then
' walks accessory codes from 1 to GET_Num_Acc. For each selected code it loads the record with
' GetFileAcsry and reads accNam(2). It relies on module state (rng, tbl, CodAcc, AcsryRecNum, a2
' to a7) and leaves the selection after the table.
Imports System
Imports System.Data.OleDb
Imports System.Windows.Forms
Imports System.Drawing
Imports SpreadsheetLight
Imports System.Diagnostics.CodeAnalysis

Partial Module vbvar



    Private Sub WORD_PrintAccessor()
        Dim rowTable As Integer = 1
        Dim NumTableCol As Short = 2
        Dim wdCollapseEnd As Integer

        With Selection

            .EndOf(wdStory, wdMove)

            ' Word's collapse-to-end value is 0, so the insertion point lands after the last
            ' character rather than before it.
            wdCollapseEnd = 0
            .Collapse(Direction:=wdCollapseEnd)
            'La nouvelle ligne est OBLIGATOIRE.
            .TypeParagraph()
            'Ligne Impérativement obligatoire sinon le Tableau ne se met pas dans le cursor
            .TypeText(" ")
        End With

        rng = ThisDocument.Content
        ' Collapsing the whole content to its end places the new table after the paragraph and
        ' space just typed.
        rng.Collapse(wdCollapseEnd)
        tbl = Selection.Tables.Add(rng, 1, NumTableCol)

        With tbl

            .Rows.AllowBreakAcrossPages = True
            .LeftPadding = 4
            .RightPadding = 4
            .BottomPadding = 1
            .TopPadding = 1

            With .Borders
                .Enable = 1
                .InsideLineStyle = 1
                .OutsideLineStyle = 7
            End With

            Dim intPageWidth As Single = ThisDocument.PageSetup.PageWidth
            Dim intLeftMargins As Single = ThisDocument.PageSetup.LeftMargin
            Dim intRightMargins As Single = ThisDocument.PageSetup.RightMargin
            ' This is the usable width between margins; for example, 612 - 72 - 72 gives 468
            ' points.
            Dim intTotalTableWidth As Single = intPageWidth - intLeftMargins - intRightMargins

            .Spacing = 0

            .Cell(rowTable, 1).Range.ParagraphFormat.Alignment = 1 ' wdAlignParagraphCenter
            .Cell(rowTable, 2).Range.ParagraphFormat.Alignment = 0 ' wdAlignParagraphLeft

            .PreferredWidthType = 2 ' Width in percent
            'Fait Varier la largeur en % du Tableau

            Dim PreferredWidth As Single = 100
            Dim ColWidth(0 To 1) As Single
            ColWidth(0) = 5
            ColWidth(1) = 95

            For i = 1 To NumTableCol
                ' Columns take 5% and 95% of the usable width; with 468 points that is 23.4 and
                ' 444.6.
                .Columns(i).Width = intTotalTableWidth * ColWidth(i - 1) / 100
            Next

            .PreferredWidth = PreferredWidth

            '   Titre de la première colonne
            Call FrameParm(38)
            ' After FrameParm(38), FramLin is read in sequence: the first value, with "!"
            ' stripped, is the header and the next six fill a2 to a7.
            F = FramLin()
            F = F.Replace("!", "")
            .Cell(rowTable, 2).Range.Text = F

            a2 = FramLin()
            a3 = FramLin()
            a4 = FramLin()
            a5 = FramLin()
            a6 = FramLin()
            a7 = FramLin()

            Dim Num_Acc As Short = GET_Num_Acc()

            CodAcc = 1
            Dim Acc_Selected As Boolean
            Dim AccName As String

            Do While CodAcc <= Num_Acc
                Acc_Selected = IsAccSelected(CodAcc)
                ' Record numbers depend on the file layout: the new format sits two records past
                ' the code, and for GARRINIX every accessory is listed whatever IsAccSelected
                ' returned.
                If IS_NEW_ACC() Then
                    AcsryRecNum = CodAcc + 2
                ElseIf IsUser("GARRINIX") Then
                    AcsryRecNum = AcsoryRecno(CodAcc)
                    Acc_Selected = True
                Else
                    AcsryRecNum = CodAcc
                End If

                If Acc_Selected Then
                    GetFileAcsry()
                    AccName = accNam(2)

                    ' Records with an empty name add no row, so the number in column 1 counts
                    ' listed accessories, not codes. For example, names at codes 1 and 3 are
                    ' numbered 1 and 2.
                    If AccName <> "" Then
                        .Rows.Add()
                        rowTable += 1
                        .Cell(rowTable, 1).Range.Text = Format(rowTable - 1, "")

                        .Cell(rowTable, 2).Range.Text = AccName
                    End If
                End If

                CodAcc += 1
            Loop

            '   Shading First Line
            .Rows(1).Shading.BackgroundPatternColor = &HC4E4FF 'RGB(255, 228, 196)

            'AlternateRowColor for Newly Added

            Dim TblRow As Short

            ' Only odd row indexes from 3 upward are shaded, so every second listed accessory is
            ' grey.
            For TblRow = 2 To rowTable
                If (TblRow Mod 2) <> 0 Then .Rows(TblRow).Shading.BackgroundPatternColor = &HE0E0E0 'RGB(224, 224, 224)
            Next

            ' The header text sits in column 2, and merging makes it one centred bold cell
            ' spanning both columns.
            .Cell(1, 1).merge(.Cell(1, NumTableCol))
            .Cell(1, 1).Range.ParagraphFormat.Alignment = 1
            .Cell(1, 1).Range.Font.Bold = True
            .Rows.Alignment = 1
            .Cell(1, 1).Select()
            With Selection
                ' Repeats the header at the top of each page, since rows may break across pages.
                .Rows.HeadingFormat = True

                ' Moves the selection back to the story end so later output follows the table.
                .EndOf(wdStory, wdMove)

                .Collapse(Direction:=wdCollapseEnd)
            End With
        End With
    End Sub

End Module
