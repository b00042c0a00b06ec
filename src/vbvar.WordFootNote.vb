' Puts the same bold, centered certification text into two footers of the first section, and adds
' a page break at the end of the document when one to two inches remain above the bottom margin.
Partial Module vbvar

    Private Sub WORD_PRINT_FOOT_NOTE()

        Dim oFoot As Object
        oFoot = ThisDocument.Sections(1).Footers(1)
        ' Only this footer gets page numbers; the second footer gets the text alone.
        oFoot.PageNumbers.Add(2)

        With oFoot.Range
            .Font.Bold = -1
            .Font.Size = 10
            .Text = EUROVENT_CERTIFIED & " - Software " & ProgramVersionEUROVENT & vbCr & Certif_Message_EUROVENT & " http://" & Certif_Link_EUROVENT
            .ParagraphFormat.Alignment = 1 'wdAlignParagraphCenter
        End With

        Dim oFoot2 As Object
        oFoot2 = ThisDocument.Sections(1).Footers(2)

        With oFoot2.Range
            .Text = EUROVENT_CERTIFIED & " - Software " & ProgramVersionEUROVENT & vbCr & Certif_Message_EUROVENT & " http://" & Certif_Link_EUROVENT
            .Font.Bold = -1
            .Font.Size = 10
            .ParagraphFormat.Alignment = 1 'wdAlignParagraphCenter
        End With

    End Sub


    Private Sub WORD_CHK_PAGE_BREAK()
        Selection.EndOf(wdStory, wdMove)
        Selection.TypeParagraph()
        Selection.TypeText(" ")
        ' The pauses let Word update its layout before the position of the selection is read.
        System.Windows.Forms.Application.DoEvents()
        Threading.Thread.Sleep(100)
        System.Windows.Forms.Application.DoEvents()
        Dim CMEJ As Single
        Dim RESTE As Single
        CMEJ = Selection.Information(6) / 72.0F
        ' In inches: a 792-point page, a 72-point margin and a CMEJ of 8.5 give a RESTE of 1.5, so
        ' a break is inserted.
        RESTE = CSng(ThisDocument.PageSetup.PageHeight / 72.0F) - ThisDocument.PageSetup.BottomMargin / 72.0F - CMEJ
        If RESTE >= 1 AndAlso RESTE < 2 Then
            Dim wdPageBreak As Integer = 7
            Selection.InsertBreak(wdPageBreak)
        End If
    End Sub
End Module
