' Appends a price table to the end of the Word document, with a row for the model, a row for each
' selected accessory and a totals row. The flags InOff.StampoPrezNet and InOff.StampoPrezGross
' choose a six-, four- or three-column layout. The same filter is applied to the title fields and
' to every price row, so kept values land in consecutive cells. Label text comes from successive
' Wtabelle2.FramLin calls after FrameParm(33), so the order of those calls fixes which text goes
' where. Running totals are left in PREZ_TOT_LIST and PREZ_TOT_NET, and the selection ends after
' the table.
Partial Module vbvar
#Region "PREZZI"

    Private Sub WORD_PrtPrez()

        Dim riga0, riga As Integer
        Dim col() As Integer
        ' Widths are percentages of the usable page width: the basic set sums to 100, and the
        ' narrower sets to 98 and 88.
        Dim colBasic() As Integer = {50, 10, 6, 12, 10, 12}
        Dim colNoSconto() As Integer = {70, 10, 6, 12}
        Dim colOnlySconto() As Integer = {70, 6, 12}
        Dim num_col As Short
        Dim r As Short
        Dim max_acc_rows As Integer
        Dim p_mov As Integer
        Dim cond1, cond2 As Integer
        Dim j As Short
        Dim c, num_tit As Short
        Dim pLIN_Net As String

        riga0 = 0
        riga = 1
        max_acc_rows = 6
        col = colBasic

        num_col = 6
        ' (StampoPrezNet And StampoPrezGross) = 0 holds unless both flags are set. Gross-only then
        ' keeps item, unit price, quantity and total (4 columns), and net-only keeps item,
        ' quantity and net total (3 columns). With both flags set, or neither, the six-column
        ' layout stays.
        If (InOff.StampoPrezNet And InOff.StampoPrezGross) = 0 Then
            If InOff.StampoPrezGross Then
                col = colNoSconto
                num_col = 4
            ElseIf InOff.StampoPrezNet Then
                col = colOnlySconto
                num_col = 3
            End If
        End If

        ' Moves to the end of the document and adds a paragraph holding a space, so the table
        ' starts after any earlier content; p_mov is reused for every collapse below.
        Selection.EndOf(wdStory, wdMove)
        p_mov = 0
        Selection.Collapse(Direction:=p_mov)
        Selection.TypeParagraph()
        Selection.TypeText(" ")

        'set docRange after last content (e.g. bullet or image)
        rng = ThisDocument.Content
        rng.Collapse(p_mov)

        'Insert Table at selection that we just made
        tbl = Selection.Tables.Add(rng, 1, num_col)

        tbl.Rows(1).HeadingFormat = True
        tbl.Rows.AllowBreakAcrossPages = False
        ' The table style is created only on the first call and its name kept in MyTableStyleName,
        ' so later tables reuse it. Setting KeepWithNext on two of its conditional formats keeps
        ' those rows with the rows that follow.
        If MyTableStyleName = "" Then
            MyTableStyleName = "MyTableStyle"
            'Create Table Style
            MyTableStyle = ThisDocument.Styles.Add(Name:=MyTableStyleName, Type:=3)
            cond1 = 4
            MyTableStyle.Table.Condition(cond1).ParagraphFormat.KeepWithNext = True
            cond2 = 0
            MyTableStyle.Table.Condition(cond2).ParagraphFormat.KeepWithNext = True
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

        Dim PAGEWIDTH, MARGIN_L, MARGIN_R, CM As Single

        PAGEWIDTH = ThisDocument.PageSetup.PageWidth
        MARGIN_L = ThisDocument.PageSetup.LeftMargin
        MARGIN_R = ThisDocument.PageSetup.RightMargin
        CM = PAGEWIDTH - MARGIN_L - MARGIN_R

        ' CM becomes one hundredth of the space between the margins, so each col entry reads as a
        ' percent; for example, 450 points of usable width gives 4.5 per unit, so the entry 50
        ' makes a 225-point column.
        CM /= 100

        tbl.Spacing = 0
        For i = 1 To num_col
            tbl.Columns(i).Width = CM * col(i - 1)

        Next
        ' Word alignment 0 is left and 1 is center: the first column is left-aligned and the
        ' others are centered.
        tbl.Cell(riga, 1).Range.ParagraphFormat.Alignment = 0

        For i = 2 To num_col
            tbl.Cell(riga, i).Range.ParagraphFormat.Alignment = 1
        Next

        '-----------------------------------

        Call Wtabelle2.FrameParm(33)

        StrDum = "0.00"

        ' Two lines are read and both consumed; the second is shown when net prices are printed,
        ' otherwise the first, and a leading "!" is dropped.
        pLIN = Wtabelle2.FramLin() & " " & Valuta
        pLIN_Net = Wtabelle2.FramLin() & " " & Valuta
        If InOff.StampoPrezNet Then pLIN = pLIN_Net
        If Left(pLIN, 1) = "!" Then pLIN = Mid(pLIN, 2)

        tbl.Cell(riga, 1).Range.Text = pLIN
        tbl.Rows.Add()
        riga += 1


        ' Three FramLin lines are split on "@", and each needs at least six fields, with field c
        ' feeding column c. Only the fields kept by the layout filter are stored, in order, so
        ' num_tit ends equal to num_col. The third line first passes through
        ' REPLACE_CARRENCY_SYMBOLS.
        Dim arr_titoli(max_acc_rows, 3) As String
        For j = 1 To 3

            pLIN = Wtabelle2.FramLin()
            If j = 3 Then
                pLIN = REPLACE_CARRENCY_SYMBOLS(pLIN)
            End If
            Dim arr() As String = Split(pLIN, "@")
            num_tit = 0

            For c = 1 To max_acc_rows
                Dim TOTO As Boolean = True
                '---
                If (InOff.StampoPrezNet And InOff.StampoPrezGross) = 0 Then
                    If InOff.StampoPrezGross Then
                        If c > 4 Then TOTO = False
                    ElseIf InOff.StampoPrezNet Then
                        If c = 2 Then TOTO = False
                        If c = 4 Then TOTO = False
                        If c = 5 Then TOTO = False
                    End If
                End If
                '---
                If TOTO Then
                    num_tit += 1
                    arr_titoli(num_tit, j) = Trim(arr(c - 1))
                End If
            Next
        Next

        Dim row_added As Short = num_tit
        ' Column titles join the three stored parts with spaces, but a part ending in "-" is glued
        ' to the next part without the hyphen; for example, "Unit-" and "price" give "Unitprice ".
        ' Column 1 gets no title here.
        For c = 2 To row_added
            pLIN = ""
            For j = 1 To 3
                Dim str As String = arr_titoli(c, j)
                If str.EndsWith("-") Then
                    str = str.Substring(0, str.Length - 1)
                    pLIN &= str
                Else
                    pLIN &= str & " "
                End If
            Next
            tbl.Cell(riga, c).Range.Text = pLIN

        Next

        Dim u As String = "0.00"
        ' With AccesoriesSelection set, the model row is skipped and the totals start from zero;
        ' otherwise they start from the model's amounts.
        If AccesoriesSelection Then
            PREZ_TOT_LIST = 0
            PREZ_TOT_NET = 0
        Else

            '---- row 3

            pLIN = MODEL_NAME_TO_PREZ()

            Call GiveModelPrice()

            ' The stock code is appended to the model name except for one specific user.
            If Not IsUser("JALRAREL MELREMEX") Then
                pLIN &= " (" & CodiceMagaz & ")"
            End If
            tbl.Rows.Add()
            riga += 1
            tbl.Cell(riga, 1).Range.Text = pLIN

            tbl.Cell(riga, 1).BottomPadding = riga0
            Dim PREZ, QT, TOT_PREZ, TOT_PREZ_NET As Single

            PREZ = ValToPrint
            QT = NumUnit
            TOT_PREZ = PREZ * QT
            TOT_PREZ_NET = SetDecimals(TOT_PREZ * Sconto)
            PREZ_TOT_LIST = TOT_PREZ
            PREZ_TOT_NET = TOT_PREZ_NET

            ' Values are built for columns 2 to 6 in the basic order, and r advances only for kept
            ' ones. The discount column shows 100 - Sconto*100, so a Sconto of 0.85 prints 15.00,
            ' and the net total is total × Sconto. In the net-only layout, quantity goes to column
            ' 2 and the net total to column 3.
            r = 1
            For i = 2 To 6
                If i = 2 Then pLIN = Format(PREZ, u)
                If i = 3 Then pLIN = Format(QT, "0")
                If i = 4 Then pLIN = Format(TOT_PREZ, u)
                If i = 5 Then pLIN = Format(100 - Sconto * 100, u)
                If i = 6 Then pLIN = Format(TOT_PREZ_NET, u)

                Dim TOTO As Boolean = True
                '---
                If (InOff.StampoPrezNet And InOff.StampoPrezGross) = 0 Then
                    If InOff.StampoPrezGross Then
                        If i > 4 Then TOTO = False
                    ElseIf InOff.StampoPrezNet Then
                        If i = 2 Then TOTO = False
                        If i = 4 Then TOTO = False
                        If i = 5 Then TOTO = False
                    End If
                End If
                '---
                If TOTO Then
                    r += 1
                    tbl.Cell(riga, r).Range.Text = pLIN
                End If
            Next
        End If

        For CodAcc = 1 To GET_Num_Acc()

            ' Each selected accessory's price is scaled by FattPrezzo except in MTL or CCN cases,
            ' then passed through Set_CHANGE and rounded with SetDecimals before its cells are
            ' filled like the model row.
            If AccessoriesCalcs.IsAccSelected(CodAcc) Then
                ValToPrint = AcsrPrice(CodAcc)   '1.12A
                If Not IS_MTL() AndAlso Not (IS_CCN() Or IS_CCN_ECM()) Then
                    ValToPrint = ValToPrint * FattPrezzo
                End If
                ValToPrint = Set_CHANGE(ValToPrint)
                ValToPrint = SetDecimals(ValToPrint)

                tbl.Rows.Add()
                riga += 1
                tbl.Cell(riga, 1).BottomPadding = riga0
                pLIN = accNam(2)
                tbl.Cell(riga, 1).Range.Text = pLIN

                Dim PREZ, QT, TOT_PREZ, TOT_PREZ_NET As Single

                PREZ = ValToPrint
                QT = AccessoriesCalcs.Give_Acc_Pieces(CodAcc)
                TOT_PREZ = PREZ * QT
                TOT_PREZ_NET = SetDecimals(TOT_PREZ * Sconto)
                ' Accessory amounts add to the totals begun by the model row, or to zero.
                PREZ_TOT_LIST += TOT_PREZ
                PREZ_TOT_NET += TOT_PREZ_NET

                r = 1
                For i = 2 To 6
                    If i = 2 Then pLIN = Format(PREZ, u)
                    If i = 3 Then pLIN = Format(QT, "0")
                    If i = 4 Then pLIN = Format(TOT_PREZ, u)
                    If i = 5 Then pLIN = Format(100 - Sconto * 100, u)
                    If i = 6 Then pLIN = Format(TOT_PREZ_NET, u)
                    Dim TOTO As Boolean = True

                    '---
                    If (InOff.StampoPrezNet And InOff.StampoPrezGross) = 0 Then
                        If InOff.StampoPrezGross Then
                            If i > 4 Then TOTO = False
                        ElseIf InOff.StampoPrezNet Then
                            If i = 2 Then TOTO = False
                            If i = 4 Then TOTO = False
                            If i = 5 Then TOTO = False
                        End If
                    End If

                    If TOTO Then
                        r += 1
                        tbl.Cell(riga, r).Range.Text = pLIN
                    End If
                Next

            End If

        Next


        tbl.Rows.Add()
        riga += 1

        ' The totals row takes its label from the next FramLin line. The gross total goes under
        ' column 4, and the net total under column 6 when both flags are set or column 3 in the
        ' net-only layout, matching where those values sit in the rows above.
        tbl.Cell(riga, 1).Range.Text = Wtabelle2.FramLin()

        r = 4

        If InOff.StampoPrezGross Then tbl.Cell(riga, r).Range.Text = Format(PREZ_TOT_LIST, StrDum)

        If (InOff.StampoPrezNet And InOff.StampoPrezGross) Then
            r = 6
        ElseIf InOff.StampoPrezNet Then
            r = 3
        End If
        If InOff.StampoPrezNet Then tbl.Cell(riga, r).Range.Text = Format(PREZ_TOT_NET, StrDum)

        tbl.Rows(1).Shading.BackgroundPatternColor = &HC4E4FF
        ' Odd-numbered rows from 3 onward are shaded grey, banding the rows below the titles row;
        ' row 1 has its own color.
        For j = 2 To riga
            If (j Mod 2) Then
                tbl.Rows(j).Shading.BackgroundPatternColor = &HE0E0E0
            End If
            tbl.Rows(j).Alignment = 1
        Next

        'set first cell (1,1)
        'column range property not available use instead
        tbl.Cell(1, 1).merge(tbl.Cell(1, num_col))

        ' After the merge, cell (1,1) spans the whole first row, and its title is centered and
        ' bold.
        tbl.Cell(1, 1).Range.ParagraphFormat.Alignment = 1
        tbl.Cell(1, 1).Range.Font.Bold = True
        tbl.Rows.Alignment = 1

        ' Leaves the selection at the end of the document so later output follows the table.
        Selection.EndOf(wdStory, wdMove)
        Selection.Collapse(Direction:=p_mov)

    End Sub
#End Region

End Module
