Imports System.IO
Imports System.Windows.Forms
Imports DocumentFormat.OpenXml.Packaging
Imports PELNEDOR

''' <summary>
''' Positions (AskMoreGrid), offer header (AskOffData) and offer output (OfferShow) from the
''' program's start: a new project with two positions, CRR with one accessory and SKJ ECM
''' ("Office") with another, the units the result grid proposes.
''' </summary>
Public Class OfferTests
    ' CRR 2 at 820.00 and its valve kit at 95.00, net after "10+5+3": 820 x 0.9 x 0.95 x 0.97.
    Private Const CrrPriceLine As String = "CRR 2 MV (CRR2-2T)" & vbTab & "820.00" & vbTab & "1" & vbTab & "820.00" & vbTab & "17.07" & vbTab & "680.00"
    ''' <summary>
    ''' Columns are description, list price, quantity, list total, discount percent and net. The
    ''' chained factor 0.82935 gives 17.065, shown as 17.07. Both nets appear rounded to whole
    ''' units: 680.07 shows as 680.00, and 915 x 0.82935 = 758.86 shows as 759.00.
    ''' </summary>
    Private Const CrrTotalLine As String = "Total" & vbTab & vbTab & vbTab & "915.00" & vbTab & vbTab & "759.00"

    ''' <summary>Up to the positions page with both positions; then the given steps.</summary>
    Private Shared Function TwoPositions(ParamArray steps As RunStep()) As RunStep()
        ' Set_Default_Input runs on the START page before option 0 is picked, and both steps match
        ' that same page, so the new project does not start from the previous test's input.
        Return {Page(Of START)(Sub(f) Set_Default_Input()), StartOption(0),
            Page(Of AskMobil)(
                Sub(f)
                    ' Index 0 of lst3 picks the CRR series for the first position; the combo is
                    ' found by name, searching nested containers too.
                    CType(f.Controls.Find("lst3", True)(0), ComboBox).SelectedIndex = 0
                    f.CmdNext.PerformClick()
                End Sub),
            Page(Of AskOperData2)(Sub(f) f.Cmd11.PerformClick()),
            Page(Of CalcGrid)(Sub(f) f.Cmd_NEXT.PerformClick()),
            Page(Of AccGrid)(
                Sub(f)
                    ' Ticks the first accessory row for the CRR position, which the offer then
                    ' lists with its 95.00 price.
                    ClickCell(f.g, 0, 0)
                    f.Cmd_NEXT.PerformClick()
                End Sub),
            Page(Of AskMoreGrid)(Sub(f) f.CmdNewPos.PerformClick()),
            Page(Of AskMobil)(
                Sub(f)
                    ' The reference typed here is what the offer shows as "Position: Office" and
                    ' what the Word export must contain.
                    f.Text1.Text = "Office"
                    ' Index 1 picks SKJ ECM, whose accessories open in AccGrid_NEW rather than
                    ' AccGrid; a step typed for the wrong page never matches and the run ends in
                    ' the timeout.
                    CType(f.Controls.Find("lst3", True)(0), ComboBox).SelectedIndex = 1
                    f.CmdNext.PerformClick()
                End Sub),
            Page(Of AskOperData2)(Sub(f) f.Cmd11.PerformClick()),
            Page(Of CalcGrid)(Sub(f) f.Cmd_NEXT.PerformClick()),
            Page(Of AccGrid_NEW)(
                Sub(f)
                    ' Row 1 is the accessory kept for the second position; the reopen test relies
                    ' on it, since it requires a nonzero entry in inp(2).AccSelected.
                    ClickCell(f.g, 1, 0)
                    f.Cmd_NEXT.PerformClick()
                End Sub)}.Concat(steps).ToArray()
    End Function

    ''' <summary>On to the offer page, with the customer, the discount and every print option.</summary>
    Friend Shared Function ToOffer(discount As String, ParamArray steps As RunStep()) As RunStep()
        ' Next on the positions page leaves the list with both positions for the offer header
        ' page; the steps a caller adds come after that page.
        Return TwoPositions(Page(Of AskMoreGrid)(Sub(f) f.Cmd_Next.PerformClick()),
            Page(Of AskOffData)(
                Sub(f)
                    ' Row 2 takes the customer and row 6 the discount text; each value is typed
                    ' into t1 only after its label (L12, then L16) has been clicked, in that
                    ' order.
                    For Each row In {(2, "Rossi Srl"), (6, discount)}
                        Click(f.Controls.Find("L1" & row.Item1, True)(0))
                        f.t1.Text = row.Item2
                    Next
                    ' Only visible boxes are ticked, so options the page hides for this project
                    ' stay untouched.
                    For Each box In f.Controls.Find("Frame2", True)(0).Controls.OfType(Of CheckBox).Where(Function(c) c.Visible)
                        box.Checked = True
                    Next
                    ' Cmd11 confirms the header; the discount text entered here is what the first
                    ' offer test later finds in Sconto as a factor.
                    f.Cmd11.PerformClick()
                End Sub)).Concat(steps).ToArray()
    End Function

    <Fact>
    Public Sub The_offer_on_screen_holds_both_positions_with_prices_and_the_discounted_totals()
        ' Steps run on the program's UI thread, so the offer text is copied into this local inside
        ' the step and asserted only after Run has come back to the START page.
        Dim text As String = ""
        ProgramRun.Run(ToOffer("10+5+3", Page(Of OfferShow)(Sub(f) text = f.Rich_Text.Text)))
        ' Discounts chain rather than add: 10, 5 and 3 give 0.9 x 0.95 x 0.97 = 0.82935, not 0.82,
        ' compared to five decimals.
        Assert.Equal(0.9 * 0.95 * 0.97, Sconto, 5)
        Assert.Contains("Rossi Srl", text)
        Assert.Contains(CrrPriceLine, text)
        Assert.Contains(CrrTotalLine, text)
        Assert.Contains("Position: Office", text)
        Assert.Contains("SKJ-EC 1 Base (SKJ-EC1-2T)" & vbTab & "1150.00", text)
    End Sub

    <Fact>
    Public Sub The_offer_is_written_as_xlsx_docx_PDF_and_printed()
        ' PROVA.PDF in the current folder is where the output of Cmd_PRINT is looked for; both
        ' files are deleted first so only this run's writing can pass.
        Dim xlsx, docx As String, pdf = Path.Combine(Path.GetTempPath(), "offer.pdf"), printed = Path.Combine(CurDir(), "PROVA.PDF")
        File.Delete(pdf) : File.Delete(printed)
        Dim offer As OfferShow = Nothing
        ProgramRun.Run(ToOffer("10+5+3",
            Page(Of OfferShow)(
                Sub(f)
                    offer = f
                    f.CmdExportXLS.PerformClick()
                    ' ProjArchiv holds the name of the file written last, so it is read right
                    ' after each export, before the next export replaces it.
                    xlsx = ProjArchiv
                    f.Cmd_WORD_EXPORT_VISIB.PerformClick()
                    docx = ProjArchiv
                    f.Cmd_PRINT.PerformClick()
                    f.Cmd_PDF.PerformClick()
                End Sub),
            FileDialogStep(Function() offer.SaveFileDialog1, pdf)))
        Using x = SpreadsheetDocument.Open(xlsx, False)
            ' Texts may sit in the shared string table or inline in the sheet, and the table part
            ' may be absent, so both sources are joined before searching.
            Dim cells = x.WorkbookPart.SharedStringTablePart?.SharedStringTable.InnerText & x.WorkbookPart.WorksheetParts.First().Worksheet.InnerText
            Assert.Contains("CRR2-2T", cells)
            Assert.Contains("SKJ-EC1-2T", cells)
            Assert.Contains("Rossi Srl", cells)
            Assert.DoesNotContain("(GRL)", cells) ' the description column holds no accessory code
        End Using
        Using w = WordprocessingDocument.Open(docx, False)
            Dim body = w.MainDocumentPart.Document.Body.InnerText
            ' InnerText joins the runs with no separators, so the tab-separated price line is
            ' expected with its values run together.
            Assert.Contains("CRR 2 MV (CRR2-2T)820.001820.0017.07680.00", body)
            Assert.Contains("Office", body)
        End Using
        ' The saved PDF and the printed one must both carry the two positions and the 759.00 net
        ' total.
        For Each written In {pdf, printed}
            Dim t = PdfText(written)
            Assert.Contains("CRR 2 MV (CRR2-2T)", t)
            Assert.Contains("759.00", t)
            Assert.Contains("SKJ-EC 1 Base (SKJ-EC1-2T)", t)
        Next
    End Sub

    <Fact>
    Public Sub A_saved_project_reopens_whole()
        Dim file = Path.Combine(Path.GetTempPath(), "offers.2026", "two positions.vco") ' a folder with a dot
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        ' Removing an earlier copy makes sure the file reopened below is the one this save writes.
        IO.File.Delete(file)
        Dim offer As OfferShow = Nothing, start As START = Nothing
        ProgramRun.Run(ToOffer("5",
            Page(Of OfferShow)(
                Sub(f)
                    offer = f
                    f.CmdSave.PerformClick()
                End Sub),
            FileDialogStep(Function() offer.SaveFileDialog1, file)))
        ' The values to compare against, read right after the save while the project is still in
        ' memory.
        Dim saved = {inp(1), inp(2)}
        Dim savedRow = Values_For_Proj_Saving(2, inp(2).SELECTED_SPEED_COLUMN)
        Dim savedOffer = InOff

        ProgramRun.Run(Page(Of START)(
                Sub(f)
                    start = f
                    ' Both positions are blanked and the count set to 1, so matching values
                    ' afterwards can only come from the file; option 1 is acted on inside this
                    ' step, so the reset and the open happen on the same START page.
                    inp(1) = New InpDatEachUnit : inp(2) = New InpDatEachUnit : InOff.NumOfPositions = 1
                    StartOption(1).Act(f)
                End Sub),
            FileDialogStep(Function() start.CommonDialog1Open, file))
        Assert.Equal(2, InOff.NumOfPositions)
        Assert.Equal(savedOffer.Customer, RTrim(InOff.Customer)) ' fixed-length texts come back padded
        Assert.Equal(savedOffer.ScontoInp, RTrim(InOff.ScontoInp))
        For p = 1 To 2
            Assert.Equal(saved(p - 1).FanType, inp(p).FanType)
            Assert.Equal(RTrim(saved(p - 1).Posiz), RTrim(inp(p).Posiz))
            Assert.Equal(saved(p - 1).Raff.TE, inp(p).Raff.TE)
            Assert.Equal(saved(p - 1).SelectedUnit, inp(p).SelectedUnit)
            Assert.Equal(saved(p - 1).AccSelected, inp(p).AccSelected)
        Next
        ' Keeps the accessory comparison above from passing on two empty selections.
        Assert.True(inp(2).AccSelected.Any(Function(n) n > 0))
        Assert.Equal(RTrim(savedRow.ActualModelName), RTrim(Values_For_Proj_Saving(2, inp(2).SELECTED_SPEED_COLUMN).ActualModelName))
    End Sub

    <Fact>
    Public Sub A_cancelled_save_leaves_the_project_unsaved()
        ' Closing the dialog form cancels it; two are queued, one for Save and one for the save
        ' offered again when Back is pressed.
        Dim cancel As New RunStep With {.WindowType = GetType(CommonDialog).GetNestedType("DialogForm", Reflection.BindingFlags.NonPublic), .Act = Sub(f) f.Close()}
        ProgramRun.Run(ToOffer("5",
            Page(Of OfferShow)(
                Sub(f)
                    f.CmdSave.PerformClick()
                    f.CmdBACK.PerformClick()
                End Sub),
            cancel, cancel))
        Assert.Equal(2, Messages.Where(Function(m) m = "NOT SAVED!").Count()) ' Back asks to save again
    End Sub

    <Fact>
    Public Sub Positions_move_and_are_deleted_with_their_data()
        Dim officeRow As SavDatEachSpeed
        ProgramRun.Run(TwoPositions(
            Page(Of AskMoreGrid)(
                Sub(f)
                    Assert.All(f.lst.Columns.Cast(Of DataGridViewColumn), Sub(c) Assert.InRange(c.Width, 50, f.lst.Width)) ' No., Units and Reference readable
                    ' Position 2's saved row is read before the move, to show that its data moves
                    ' with it.
                    officeRow = Values_For_Proj_Saving(2, 1)
                    ' Grid rows count from 0 while inp counts from 1, so row 1 is the Office
                    ' position.
                    f.lst.Rows(1).Selected = True
                    f.CmdPosUp.PerformClick()
                    Assert.Equal("Office", Trim(inp(1).Posiz))
                    Assert.Equal(officeRow.ActualModelName, Values_For_Proj_Saving(1, 1).ActualModelName)
                    ' After the move, row 1 holds the CRR position; deleting it leaves the moved
                    ' position as inp(1), whose FanType the test checks after the run.
                    f.lst.Rows(1).Selected = True
                    f.CmdDelPos.PerformClick()
                End Sub)))
        Assert.Equal(1, InOff.NumOfPositions)
        Assert.Equal(22, inp(1).FanType)
    End Sub

    <Fact>
    Public Sub A_third_position_leaves_the_others_whole_and_revise_opens_the_chosen_one()
        ' Each position as reference|unit count|model name, for example "Hall|3|SKJ-EC ..." for
        ' the third position added below.
        Dim units = Function() Enumerable.Range(1, InOff.NumOfPositions).Select(Function(p) Trim(inp(p).Posiz) & "|" & inp(p).NumUnit & "|" & Trim(Values_For_Proj_Saving(p, inp(p).SelectSpeedValue).ActualModelName)).ToArray()
        Dim before(), after() As String, shown As String = "", revised As String = ""
        ProgramRun.Run(TwoPositions(
            Page(Of AskMoreGrid)(
                Sub(f)
                    before = units()
                    f.CmdNewPos.PerformClick()
                End Sub),
            Page(Of AskMobil)(
                Sub(f)
                    f.Text1.Text = "Hall"
                    ' Three units, which the third entry of units() must show as its count.
                    f.Text2.Text = "3"
                    CType(f.Controls.Find("lst3", True)(0), ComboBox).SelectedIndex = 1
                    f.CmdNext.PerformClick()
                End Sub),
            Page(Of AskOperData2)(Sub(f) f.Cmd11.PerformClick()),
            Page(Of CalcGrid)(Sub(f) f.Cmd_NEXT.PerformClick()),
            Page(Of AccGrid_NEW)(Sub(f) f.Cmd_NEXT.PerformClick()),
            Page(Of AskMoreGrid)(
                Sub(f)
                    after = units()
                    shown = f.Frame1.Text
                    ' Revision then reopens the input page of the position named in Frame1, whose
                    ' reference the next step reads.
                    f.CmdPosRevision.PerformClick()
                End Sub),
            Page(Of AskMobil)(Sub(f) revised = f.Text1.Text)))
        ' Adding the third position must leave the first two entries exactly as they were.
        Assert.Equal(before, after.Take(2))
        Assert.StartsWith("Hall|3|SKJ-EC", after(2))
        Assert.Equal("Hall", revised)
        Assert.EndsWith("(Rif= Hall)", shown)
    End Sub
End Class
