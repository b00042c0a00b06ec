' Builds the printed text of an offer: the page header, and for each position the model, required
' conditions, accessories, operating data, price, description, terms and drawing. Output can go to
' PDF (PdfFileWriter), DOCX (Novacode), Word automation, an RTF box or the plain SendPrn path.
' Text comes from FrameParm, which picks a text frame, followed by successive FramLin calls that
' return its lines in order. Reordering or dropping a FramLin call therefore shifts every later
' label. The methods talk only through shared module state: F, X, Paragraf, USE_TABS, the section
' types, ActualPos and the current PDF or DOCX table.
Option Strict Off
Option Explicit On
Partial Module vbvar

	''' <summary>
	''' Prints the page header block and resets the page counters and section types. The header is
	''' printed only when InOff.StampoIntestaz is set; otherwise the routine stops after the top
	''' margin.
	''' </summary>
	Private Sub Titolo()
        PDF2_SECTION_TYPE = PDF2_SECTION.Simple_Text
        DOCX_SECTION_TYPE = DOCX_SECTION.Simple_Text
        PDF2_PAGE_NUMBER = 1
        ' Both FunzNam reads must stay ahead of the header reads, because FramLin returns the
        ' lines of frame 29 strictly in order.
        FrameParm(29)
        FunzNam(1) = FramLin()
        FunzNam(2) = FramLin()
        ' NLM is the usable line count, for example BottomMarg = 6 gives 66 - 6 = 60.
        NLM = 66 - BottomMarg
        If InOff.StampoIntestaz = True Then PG = 1
        Indent = 0
        Paragraf = 0
        ' Builds TopMarg1 backslashes, so TopMarg1 = 3 gives "\\\". SendPrn sends it only for
        ' targets other than PDF2 and DOCX. PDF2 instead moves PDF_Y down by 0.4.
        F = New String("\", TopMarg1)
        If OutType = OUT_TYPE.PDF2 Then
            PDF_Y -= 0.4
        Else
            If OutType <> OUT_TYPE.DOCX Then SendPrn()
        End If

        ' Without the header flag the section types and page number are still set, but no header
        ' text is printed.
        If InOff.StampoIntestaz = 0 Then Exit Sub

        If OutType <> OUT_TYPE.DOCX Then
            F = ""
            SendPrn()
            F = "\"
            SendPrn()
        End If

        F = FramLin()
        SendPrn()

        ' This line is read but never sent, because F is overwritten before the next SendPrn.
        ' Reading it keeps the label reads below on the lines they expect.
        F = FramLin()

        If OutType = OUT_TYPE.PDF2 Then
            F = "\"
            SendPrn()

            ' PDF2 lays the labels out on two tab columns, widths 25 and 100, aligned -1 and 1.
            PDF2_SECTION_TYPE = PDF2_SECTION.Simple_Text_With_Tabs
            Dim PDF2_COLS() As Single = {25, 100}
            Dim PDF2_ALIGN() As Integer = {-1, 1}
            PDF2_SET_TABLE_COLUMNS(PDF2_COLS, PDF2_ALIGN)

        ElseIf OutType = OUT_TYPE.DOCX Then
            DOCX_SECTION_TYPE = DOCX_SECTION.Simple_Text_With_Tabs

            Dim DOCX_COLS() As Single = {25, 55, 20}
            DOCX_TABS_ALIGN = {-1, -1, 1}

            ' DOCX places the header lines in a borderless table with three columns, inserted
            ' after the current paragraph. DOCX_TABLE_ROW restarts at 0 so rows fill from the top.
            DOCX_Current_Table = DOCX_Current_Paragraph.InsertTableAfterSelf(1, DOCX_COLS.Length)
            DOCX_Current_Table.SetWidths(DOCX_COLS)
            DOCX_Current_Table.Design = Novacode.TableDesign.None
            DOCX_TABLE_ROW = 0
        Else
            If OutType = OUT_TYPE.RTF_Box Then
                SetTabStops_RTFBox(20, 80)
            Else
                SetTabStops_WORD(20, "l", 95, "r", 100, "l", 100, "l", 100, "l", 100, "l", 100, "l", 100, "l")
            End If
        End If

        ' USE_TABS stays True only while the tab-separated label lines are sent, and is set back
        ' to False after the block.
        USE_TABS = True

        F = "\"
        SendPrn()

        TCustomer = FramLin() & " "
        TAgente = FramLin() & " "
        TJob = FramLin() & " "
        TOff = FramLin() & " "
        TPag = FramLin()

        ' Each pass halves every run of spaces, because Replace works left to right without
        ' overlap. Four spaces become 2, then 1. Five passes collapse runs of up to 32 spaces to
        ' one, while 33 spaces still leave 2.
        For I As Integer = 1 To 5
            TCustomer = Replace(TCustomer, "  ", " ")
            TAgente = Replace(TAgente, "  ", " ")
            TJob = Replace(TJob, "  ", " ")
            TOff = Replace(TOff, "  ", " ")
        Next I

        ' GARRINIX gets no customer block and no separation line. The labels are still read above.
        If Not IsUser("GARRINIX") Then

            F = TCustomer & vbTab & InOff.Customer & vbTab & InOff.Dat
            SendPrn()

            F = "\"
            SendPrn()

            F = TAgente & vbTab & InOff.Agente
            SendPrn()

            F = "\"
            SendPrn()

            F = TJob & vbTab & InOff.Job
            SendPrn()

            F = "\"
            SendPrn()

            ' VB Str puts a leading space before a positive number, so Str(1) yields " 1" after
            ' the page label.
            F = TOff & vbTab & InOff.NumOff & vbTab & TPag & Str(PG)
            SendPrn()

            F = "\"
            SendPrn()

            Insert_Separation_Line()

        End If

        USE_TABS = False

        ' For DOCX the header table is stretched to the window and closed. A new paragraph after
        ' it becomes the insertion point, so later text lands below the table.
        If OutType = OUT_TYPE.DOCX Then
            DOCX_Current_Table.AutoFit = Novacode.AutoFit.Window
            DOCX_Current_Paragraph = DOCX_Current_Table.InsertParagraphAfterSelf(" ")
            DOCX_SECTION_TYPE = DOCX_SECTION.Simple_Text
            DOCX_Current_Table = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Prints one position, ActualPos, in a fixed order. The order is: common description (first
    ''' position only), model, required conditions, accessories, operating data, technical data,
    ''' price, own description, terms, and finally the drawing.
    ''' </summary>
    Private Sub DoOnePos()
        SetDataOfOnePos()

        PDF2_2COLUMNS_TEXT = False

        PDF2_DrawStyle = PdfFileWriter.DrawStyle.Normal
        PDF2_FONT = ArialNormal
        SelFontName = SelFontNameProp

        ' When AccesoriesSelection is set, only the accessory list and the price (if enabled) are
        ' printed for the position.
        If Not AccesoriesSelection Then
            'print descr and model name in right order
            If InOff.StampoDescr AndAlso IsCommonDescr AndAlso ActualPos = 1 Then
                PrtDescr()
                Is_First_Page_And_Descr_Printed = True
            End If

            ' DoEvents between blocks lets the window process pending messages during long output.
            System.Windows.Forms.Application.DoEvents()

            PrintModel()

            If (SCELTA()) Then PrintReqCondit()

        End If

        PrintAccessor()

        'Print Op char
        System.Windows.Forms.Application.DoEvents()
        ' QFun decides which PrtOpDat passes run and in what order. QFun 1 runs Fun 1, and 2 runs
        ' Fun 2. 3 or 5 runs Fun 2 then 1, while 4 or 6 runs 1 then 2. Any other value prints no
        ' operating data.
        If Not AccesoriesSelection Then
            If QFun = 1 Then
                Fun = 1
                PrtOpDat()
            End If
            If QFun = 2 Then
                Fun = 2
                PrtOpDat()
            End If
            If QFun = 3 Or QFun = 5 Then
                Fun = 2
                PrtOpDat()
                Fun = 1
                PrtOpDat()
            End If
            If QFun = 4 Or QFun = 6 Then
                Fun = 1
                PrtOpDat()
                Fun = 2
                PrtOpDat()
            End If
            System.Windows.Forms.Application.DoEvents()

            If InOff.PrintDatiTec Then PrintDatiTec()
        End If

        ' Under this user check neither the price block nor the terms (StampoCondiz) are printed.
        If Not IsUser("ROVER") Then
            If (InOff.StampoPrezGross Or InOff.StampoPrezNet) Then PrtPrez()
        End If

        'print descr
        System.Windows.Forms.Application.DoEvents()
        If Not AccesoriesSelection Then
            ' A description that is not common is printed per position here, after the price. This
            ' complements the first-position print above.
            If InOff.StampoDescr AndAlso IsCommonDescr = 0 Then
                PrtDescr()
            End If
            If Not IsUser("ROVER") Then
                StampoCondiz()
            End If
        End If

        System.Windows.Forms.Application.DoEvents()

        ' The drawing is added only for this user and only when DRAWING_at_Position marks the
        ' position.
        If IsUser("MELREMEX") AndAlso DRAWING_at_Position(ActualPos) _
        Then

            If OutType = OUT_TYPE.MS_WORD_INVISIB Or OutType = OUT_TYPE.MS_WORD_VISIB Then
                WORD_Add_Picture()
            ElseIf OutType = OUT_TYPE.PDF2 Then
                PDF2_Add_Picture()
                ' In PDF2 a page break follows the picture unless this is the last position, so no
                ' empty page ends the document.
                If ActualPos < InOff.NumOfPositions Then
                    PDF2_PAGE_BREAK()
                End If
            ElseIf OutType = OUT_TYPE.DOCX Then
                DOCX_Add_Picture()
            End If

        End If

    End Sub

    ''' <summary>
    ''' Terms are printed once, after the last position only, and never for GARRINIX.
    ''' </summary>
    Private Sub StampoCondiz()
        ' Prints the terms text from frame 20. This happens only once, when ActualPos reaches the
        ' last position.
        If Not IsUser("GARRINIX") Then
            If InOff.StampoCondiz = True Then
                If ActualPos = InOff.NumOfPositions Then
                    PDF2_SECTION_TYPE = PDF2_SECTION.Box_AddText
                    If OutType = OUT_TYPE.DOCX Then DOCX_SECTION_TYPE = DOCX_SECTION.Simple_Text
                    FrameParm(20)
                    F = "\"
                    SendPrn()
                    If IsUser("MELREMEX") Then
                        ' MELREMEX reads this text but does not send it, which keeps the later
                        ' texts in their places.
                        F = FramLin()
                    Else
                        F = FramLin()
                        SendPrn()
                        ' Each of the six text lines is preceded by a backslash line. Outside PDF2
                        ' it is also followed by one.
                        If OutType <> OUT_TYPE.PDF2 Then
                            F = "\"
                            SendPrn()
                        End If

                    End If
                    F = "\"
                    SendPrn()
                    F = FramLin()
                    SendPrn()
                    If OutType <> OUT_TYPE.PDF2 Then
                        F = "\"
                        SendPrn()
                    End If

                    F = "\"
                    SendPrn()
                    F = FramLin()
                    SendPrn()
                    If OutType <> OUT_TYPE.PDF2 Then
                        F = "\"
                        SendPrn()
                    End If

                    F = "\"
                    SendPrn()
                    F = FramLin()
                    SendPrn()
                    If OutType <> OUT_TYPE.PDF2 Then
                        F = "\"
                        SendPrn()
                    End If

                    F = "\"
                    SendPrn()
                    F = FramLin()
                    SendPrn()
                    If OutType <> OUT_TYPE.PDF2 Then
                        F = "\"
                        SendPrn()
                    End If

                    F = "\"
                    SendPrn()
                    F = FramLin()
                    SendPrn()
                    If OutType <> OUT_TYPE.PDF2 Then
                        F = "\"
                        SendPrn()
                    End If

                    F = "\"
                    SendPrn()
                    ' The PDF2 text box collects all the lines above, and the commit writes them
                    ' out as one block.
                    If OutType = OUT_TYPE.PDF2 Then
                        PDF2_Commit_TextBox()
                    End If

                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Prints a position description by setting X to a text number and calling PrintAll. Paragraf =
    ''' -1 comes before each PrintAll. The whole text goes into one PDF2 text box that is committed
    ''' at the end.
    ''' </summary>
    Private Sub PrtDescr()

        PDF2_SECTION_TYPE = PDF2_SECTION.Box_AddText
        If OutType = OUT_TYPE.DOCX Then
            DOCX_SECTION_TYPE = DOCX_SECTION.Simple_Text
            DOCX_Current_Paragraph.Alignment = Novacode.Alignment.left
        End If

        If IsUser("SYROTOR") Then
            PDF2_2COLUMNS_TEXT = True
            ' The PDF2 text box is created only when box2 does not already exist, so an open box
            ' is reused.
            If OutType = OUT_TYPE.PDF2 AndAlso (box2 Is Nothing) Then Call PDF2_CREATE_TEXTBOX()

            Paragraf = -1
            ' These tests run in sequence, so when more than one is true the last matching one
            ' sets X.
            If (IS_CVP() Or IS_CVP_ECM()) Then X = 110
            If (IS_SK() Or IS_SKECM()) Then X = 111
            If (IS_SKJECM()) Then X = 129
            If (IS_CRC() Or IS_CRC_ECM()) Then X = 112
            If (IS_CRT() Or IS_CRTECM()) Then X = 113
            If (IS_MTL() Or IS_MTL_ECM()) Then X = 114
            If (IS_CRSO() Or IS_CRS_ECM() Or IS_CRSL() Or IS_CRSL_ECM()) Then X = 115
            PrintAll()

        Else

            TYPE_OFFERED_PRODUCT_LINE()

            'general sentence
            Paragraf = -1
            ' Text 21 is the general sentence printed before any product-line text.
            X = 21
            PrintAll()

            If IS_SKJECM() Then

                ' SK_Version_MB above 0 selects text 127, otherwise 126. Text 128 follows in both
                ' cases.
                If inp(ActualPos).SK_Version_MB > 0 Then
                    X = 127
                Else
                    X = 126
                End If
                PrintAll()

                X = 128
                Paragraf = -1
                PrintAll()


            ElseIf (IS_CFF_ECM()) Then

                ' The loop prints texts 117, 119, 120, 121, 123, 124 and 125, seven in all. It
                ' skips 118 and 122.
                For X = 117 To 125
                    'skip end of working text lines
                    If X <> 118 And X <> 122 Then
                        Paragraf = -1
                        PrintAll()
                    End If

                Next

            ElseIf (IS_CVP() Or IS_CVP_ECM()) Then
                Paragraf = -1
                X = 106
                PrintAll()

                ' The plain line takes text 107 and the ECM line takes 108. Texts 106 and 109
                ' frame it on both sides.
                If IS_CVP() Then
                    X = 107
                Else
                    X = 108
                End If
                Paragraf = -1
                PrintAll()

                Paragraf = -1
                X = 109
                PrintAll()

            ElseIf IS_MTL() Or IS_MTL_ECM() Then
                PrtDescrMT()
            ElseIf IS_CCN() Or IS_CCN_ECM() Then
                PrtDescrCCN()
            Else
                'description texts of termic surfaces
                PrtOneDescr()
            End If

        End If

        If OutType = OUT_TYPE.PDF2 Then
            PDF2_Commit_TextBox()
        End If

    End Sub

    ''' <summary>
    ''' Prints the position heading and the model name, then the model description (ModelDescr or
    ''' its per-user variant).
    ''' </summary>
    Private Sub PrintModel()
        PDF2_SECTION_TYPE = PDF2_SECTION.Box_AddText
        FrameParm(30)
        Dim is_page_break_just_done As Boolean = False

        ' Since PDF_Y decreases down the page, a value below the header line means the page
        ' already holds text. The break happens only after the common description, and the flag is
        ' cleared so it happens at most once.
        If OutType = OUT_TYPE.PDF2 And (PDF_Y < PDF_Y_UNDER_HEADER - 0.1F) Then
            If Is_First_Page_And_Descr_Printed Then
                PDF2_PAGE_BREAK()
                is_page_break_just_done = True
            End If
            Is_First_Page_And_Descr_Printed = False
        ElseIf OutType = OUT_TYPE.MS_WORD_VISIB Or OutType = OUT_TYPE.MS_WORD_INVISIB Then
            If Is_First_Page_And_Descr_Printed Then
                Dim wdPageBreak As Integer = 7
                Selection.InsertBreak(wdPageBreak)
                is_page_break_just_done = True
            End If
            Is_First_Page_And_Descr_Printed = False
        ElseIf OutType = OUT_TYPE.DOCX Then
            If Is_First_Page_And_Descr_Printed Then
                DOCX_PAGE_BREAK()
                is_page_break_just_done = True
            End If
            Is_First_Page_And_Descr_Printed = False
            DOCX_Current_Paragraph.Alignment = Novacode.Alignment.left
        End If
        ' After a page break the two leading blank lines are left out, so the heading starts at
        ' the top of the new page.
        If Not is_page_break_just_done Then
            F = "\"
            SendPrn()

            F = "\"
            SendPrn()
        End If

        ' The heading label is followed by the position name taken from inp(ActualPos).Posiz.
        F = FramLin() & " " & inp(ActualPos).Posiz
        SendPrn()

        F = "\"
        SendPrn()

        F = "\"
        SendPrn()

        'print model name
        F = FramLin()
        SendPrn()

        F = "\"
        SendPrn()

        ' ModelP is set before ModelDescr runs. MODEL_NAME_TO_PREZ also builds its name from
        ' ModelP.
        ModelP = ActualModelName_1speed

        If IsUser("QUAVEVEL") Then
            ModelDescrQuavevel()
        Else
            ModelDescr()
        End If

        If OutType = OUT_TYPE.PDF2 Then
            PDF2_Commit_TextBox()
        End If

    End Sub

    ''' <summary>
    ''' Prints the requested conditions of the position: a label, a capacity value with its unit,
    ''' and the speed range names.
    ''' </summary>
    Private Sub PrintReqCondit()
        PDF2_SECTION_TYPE = PDF2_SECTION.Box_AddText
        USE_TABS = False

        ' QFun 2, 3 or 5 uses frame 31 and the Raff value. Every other QFun uses frame 32 and
        ' Risc.PS. The same grouping is tested again below.
        If QFun = 2 Or QFun = 3 Or QFun = 5 Then
            FrameParm(31)
        Else
            FrameParm(32)
        End If

        F = FramLin()
        a2 = FramLin()

        ' Both labels are always read so that the following FramLin calls stay aligned. The second
        ' label replaces the first for these product lines.
        If (IS_CRSO() Or IS_CRS_ECM() Or IS_CRSL() Or IS_CRSL_ECM() Or IS_MTL() Or IS_MTL_ECM()) Then F = a2

        SendPrn()


        If QFun = 2 Or QFun = 3 Or QFun = 5 Then

            F = FramLin()
            ' IsSensPower selects the PS value instead of PR.
            If inp(ActualPos).IsSensPower Then
                isng = inp(ActualPos).Raff.PS
                SendPrn()
            Else
                isng = inp(ActualPos).Raff.PR
            End If


            F = FramLin()
            SendPrn()

            u = "#####0"
            ' The value is divided by F860 and printed with "#####0", so no decimals appear. The
            ' unit is W when UniMis is set, otherwise kcal/h.
            ValToPrint = isng / F860
            Print2()

            If UniMis Then F = "W" Else F = "kcal/h"
            SendPrn()

        Else

            F = FramLin()
            SendPrn()

            u = "#####0"
            ValToPrint = inp(ActualPos).Risc.PS / F860
            Print2()

            If UniMis Then F = "W" Else F = "kcal/h"
            SendPrn()

        End If

        F = Speed_Range_Names_in_input_2(False)

        ' The speed range names are appended to the last label, ended by the same backslash marker
        ' that is sent alone elsewhere.
        F = FramLin() & " " & F & ".\"
        SendPrn()
        If OutType = OUT_TYPE.PDF2 Then
            PDF2_Commit_TextBox()
        End If

    End Sub

    ''' <summary>
    ''' Prints the selected accessories as a numbered list. PDF2 and DOCX get a two-column table
    ''' with a header row, Word output has its own routine, and other targets get plain lines.
    ''' </summary>
    Private Sub PrintAccessor()
        Dim Table_Header_Operation_Name As String
        ' GARRINIX prints the accessory block whenever terms are enabled, with no check for selected
        ' accessories.
        If IsUser("GARRINIX") Then
            If InOff.StampoCondiz = 0 Then Exit Sub
        Else
            ' trov is -1 (True in VB) once any accessory is selected. The scan stops at the first
            ' hit, and the routine exits when none is found. These product lines scan codes up to
            ' 1000 instead of NumAcc.
            trov = 0
            Dim Max_Accessory_Number As Integer = NumAcc
            If IS_SKJECM() Or IS_CFR() Or IS_CFF_ECM() Then Max_Accessory_Number = 1000

            For CodAcc = 1 To Max_Accessory_Number
                If IsAccSelected(CodAcc) Then
                    trov = -1
                    Exit For
                End If
            Next CodAcc

            If Not trov Then Exit Sub
        End If

        If OutType = OUT_TYPE.MS_WORD_INVISIB Or OutType = OUT_TYPE.MS_WORD_VISIB Then
            WORD_PrintAccessor()
            Exit Sub
        End If

        FrameParm(38)

        ' The first line of frame 38 is the list title. Plain targets send it as text. PDF2 and
        ' DOCX put it in the table header after removing a leading "!".
        Table_Header_Operation_Name = FramLin()

        If Not (OutType = OUT_TYPE.PDF2 Or OutType = OUT_TYPE.DOCX) Then
            ' Spaziatura prima del testo per gli accessori
            ' accessories text format
            F = "\"
            SendPrn()
            Paragraf = -1
            F = Table_Header_Operation_Name
            SendPrn()
        End If

        a2 = FramLin()
        a3 = FramLin()
        a4 = FramLin()
        a5 = FramLin()
        a6 = FramLin()
        a7 = FramLin()

        Dim Is_Selected As Boolean

        PDF_JUSTIFY = True
        If OutType = OUT_TYPE.PDF2 Then
            ' Two columns of 5 and 95 hold the item number and the accessory name. The table ends
            ' 0.6 short of the page width and is centred.
            PDF2_SECTION_TYPE = PDF2_SECTION.Table_Box_AddText
            Dim PDF2_COLS() As Single = {5, 95}
            Dim PDF2_ALIGN() As Integer = {0, -1}
            PDF2_SET_TABLE_COLUMNS(PDF2_COLS, PDF2_ALIGN)

            TableAreaRight = PDF2_PageWidth - 0.6
            PDF2_TABLE_CENTER_PAGE_WIDTH = True
            PDF2_Create_TABLE()

            If Table_Header_Operation_Name.StartsWith("!") Then
                Table_Header_Operation_Name = Table_Header_Operation_Name.Substring(1)
            End If
            PDF2_Table.DefaultHeaderStyle.Alignment = System.Drawing.ContentAlignment.MiddleCenter
            PDF2_Table.DefaultHeaderStyle.TextBoxTextJustify = PdfFileWriter.TextBoxJustify.Center
            PDF2_Table.DefaultHeaderStyle.Font = ArialBold
            PDF2_Table.Header(1).Value = Table_Header_Operation_Name

            PDF2_start_col = 0
            PDF2_end_col = 1
            PDF2_MERGE_text = Table_Header_Operation_Name
            ' The row markers are set to -1 before the rows are drawn.
            CONNECTION2_row = -1
            CONNECTION_row = -1
            DIMENSIONS_row = -1

        ElseIf OutType = OUT_TYPE.DOCX Then
            DOCX_SECTION_TYPE = DOCX_SECTION.Simple_Text_With_Tabs
            Dim DOCX_COLS() As Single = {5, 95}
            DOCX_TABS_ALIGN = {0, -1}

            DOCX_Current_Table = DOCX_Current_Paragraph.InsertTableAfterSelf(1, DOCX_COLS.Length)
            DOCX_Current_Table.SetWidths(DOCX_COLS)
            DOCX_Current_Table.Design = Novacode.TableDesign.TableGrid

            DOCX_TABLE_ROW = 0

            If Table_Header_Operation_Name.StartsWith("!") Then
                Table_Header_Operation_Name = Table_Header_Operation_Name.Substring(1)
            End If
            DOCX_Current_Table.Rows(0).Cells(0).Paragraphs.First().InsertText(Table_Header_Operation_Name, False, DOCX_Current_Formatting)
            ' Row 0 becomes a single merged, centred header cell. Merging leaves a second
            ' paragraph in the row, which is removed. DOCX_TABLE_ROW then starts at 1 for the
            ' numbering.
            DOCX_Current_Table.Rows(0).MergeCells(0, 1)
            DOCX_TABLE_ROW = 1
            DOCX_Current_Table.Rows(0).Paragraphs(1).Remove(False)

            DOCX_Current_Table.Rows(0).Cells(0).Paragraphs.First().Alignment = Novacode.Alignment.center
            DOCX_Current_Table.Rows(0).Cells(0).FillColor = System.Drawing.Color.Bisque
        End If

        For CodAcc = 1 To GET_Num_Acc()

            If IS_NEW_ACC() Then
                'NEW WAY OF SELECTION
                Is_Selected = IsAccSelected(CodAcc)
                ' In the new scheme the record number is CodAcc + 2. In the old one GARRINIX maps
                ' codes through AcsoryRecno and prints every one.
                AcsryRecNum = CodAcc + 2
            Else
                'OLD WAY 
                If IsUser("GARRINIX") Then
                    AcsryRecNum = AcsoryRecno(CodAcc)
                    Is_Selected = True
                Else
                    AcsryRecNum = CodAcc
                    Is_Selected = IsAccSelected(CodAcc)
                End If
            End If

            If Is_Selected Then

                GetFileAcsry()

                Dim accNam2 As String
                accNam2 = accNam(2)

                ' Spaziatura prima dell'accessorio corrente
                If accNam2 <> "" Then
                    If OutType = OUT_TYPE.PDF2 Then
                        ' RowNumber + 1 turns the table's current row index into the item number
                        ' shown in the first column.
                        PDF2_Table.Cell(0).Value = Format(PDF2_Table.RowNumber + 1, "")
                        PDF2_Table.Cell(1).Value = accNam2
                        PDF2_Table_Draw_Row()

                    ElseIf OutType = OUT_TYPE.DOCX Then
                        DOCX_TypeText(Format(DOCX_TABLE_ROW, "0") & "." & vbTab & accNam2)
                    Else
                        F = "\"
                        SendPrn()

                        F = accNam2
                        SendPrn()
                    End If
                End If
            End If
        Next CodAcc

        ' The PDF2 table is closed and released, and Table_Closed records that state. Plain
        ' targets end with a blank line and turn justification and indent back off.
        If OutType = OUT_TYPE.PDF2 Then
            Table_Closed = True
            PDF2_Table.Close()
            PDF2_Table = Nothing
        ElseIf OutType = OUT_TYPE.DOCX Then
            DOCX_Current_Table.AutoFit = Novacode.AutoFit.Window
            DOCX_REFINE_TABLE()
        Else
            F = "\"
            SendPrn()
            PDF_JUSTIFY = False
            PDF2_TEXTBOX_INDENT = 0
        End If
    End Sub

    ''' <summary>
    ''' Picks the execution description. The RTF box gets an empty text, a single-speed model gets
    ''' the 1speed value, and other models take the first entry of the per-speed array.
    ''' </summary>
    Private Sub Give_MODEL_DESCR_BY_EXECUTION()

        If OutType = OUT_TYPE.RTF_Box Then
            MODEL_DESCR_BY_EXECUTION = ""

        ElseIf NumOfSpeeds_Full = 1 Then
            MODEL_DESCR_BY_EXECUTION = MODEL_DESCR_BY_EXECUTION_1speed
        Else
            MODEL_DESCR_BY_EXECUTION = H_MODEL_DESCR_BY_EXECUTION(1)

        End If

    End Sub

    ''' <summary>
    ''' Sets ValToPrint to the model price and CodiceMagaz to the stock code, taking them from the
    ''' 1speed values or from entry 1 of the per-speed arrays.
    ''' </summary>
    Private Sub GiveModelPrice()

        If NumOfSpeeds_Full = 1 Then
            ValToPrint = PREZ_1speed
            CodiceMagaz = CodiceMagaz_1speed
        Else
            ValToPrint = H_PREZ(1)
            CodiceMagaz = H_CodiceMagaz(1)
        End If

        ' For example, a price of 100 with FattPrezzo 0.9 gives 90 before Set_CHANGE.
        ValToPrint = ValToPrint * FattPrezzo
        ValToPrint = Set_CHANGE(ValToPrint)
        If IsUser("GARREREL") Then

            Try
                Dim result As String = ""
                ' For GARREREL the price list value replaces the converted price, so FattPrezzo
                ' and Set_CHANGE do not apply to it. A code missing from the list gives Val("") =
                ' 0 with no message.
                If WTAB_DATITEC2.SorteList_PRICES.ContainsKey(CodiceMagaz) Then result = WTAB_DATITEC2.SorteList_PRICES(CodiceMagaz)
                ValToPrint = Val(result)

            Catch ex As Exception
                FANCOIL_SELECTION_ERROR_CODE = 64
                Dim my_msg As String
                If IsNothing(CodiceMagaz) Then
                    my_msg = "Product code not defined, so cannot find price" & vbCr & "At position number: " & ActualPos
                    DoMsgBox(my_msg, 30000)
                Else
                    my_msg = "Cannot find price list" & vbCr & "At position number: " & ActualPos
                    DoMsgBox(my_msg, 30000)
                End If
            End Try
        End If
        ' SetDecimals runs on every path, including the price list value and the path that raised
        ' an exception.
        ValToPrint = SetDecimals(ValToPrint)

    End Sub

    ''' <summary>
    ''' Builds the model name used with the price: ModelP plus an execution or version suffix chosen
    ''' by user and product line. The branches are tested in order, so the first match wins.
    ''' </summary>
    Private Function MODEL_NAME_TO_PREZ() As String
        Dim ModlNamToPrz As String

        ' GARRINIX and JALRAREL get the bare model name for every product line.
        If IsUser("GARRINIX") Then
            ModlNamToPrz = ModelP
        ElseIf IsUser("JALRAREL") Then
            ModlNamToPrz = ModelP
        Else
            If IS_CVP() Or IS_CVP_ECM() Then
                ModlNamToPrz = ModelP & " " & CVP_EsecuzName()
            ElseIf IS_CFF_ECM() Then
                ModlNamToPrz = ModelP & " " & CFF_EsecuzName()

            ElseIf (IS_MTL() Or IS_MTL_ECM()) Then
                ModlNamToPrz = ModelP & " " & MTO_EsecuzName()
            ElseIf (IS_SKJECM()) Then
                If IsUser("MELREMEX") Then
                    Dim SK_Version_MB As Integer = inp(ActualPos).SK_Version_MB
                    Dim SK_Version_Eectric_Res As Integer = inp(ActualPos).SK_Version_Eectric_Res
                    ' The language code maps to an index: IT 1, FR 2, GE 3, RU 4, and anything
                    ' else 0.
                    Dim Lang As Integer = 0
                    If Lang_Name_Code = "IT" Then Lang = 1
                    If Lang_Name_Code = "FR" Then Lang = 2
                    If Lang_Name_Code = "GE" Then Lang = 3
                    If Lang_Name_Code = "RU" Then Lang = 4
                    ' mdIdx and CoilType are reduced by 1 to give zero-based indexes into the
                    ' description table.
                    ModlNamToPrz = MELREMEX_SKJ_MODELDESCR(Lang, mdIdx - 1, CoilType - 1, SK_Version_MB, SK_Version_Eectric_Res)
                Else
                    ModlNamToPrz = ModelP & " " + GET_SK_VERSION_NAME(mdIdx)
                End If


            ElseIf (IS_SK() Or IS_SKECM()) Then

                ModlNamToPrz = ModelP & " " + GET_SK_VERSION_NAME(mdIdx)

            ElseIf IS_CCN() Or IS_CCN_ECM() Then
                If IsUser("FAIR") Then
                    ModlNamToPrz = ModelP & " " & DescrOfVERSIONS_CCN_FAIR(Esec)
                Else
                    ModlNamToPrz = ModelP
                End If

            ElseIf IsUser("MELREMEX") And (IS_CRSO() Or IS_CRS_ECM() Or IS_CRSL() Or IS_CRSL_ECM()) Then
                ModlNamToPrz = ModelP & " " & VERSIONS_CRS_MELREMEX()

            Else
                ' Product lines not listed above get the execution name for Esec.
                ModlNamToPrz = ModelP & " " & ExecNam(Esec)

            End If

        End If
        Return ModlNamToPrz
    End Function


End Module
