Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports DocumentFormat.OpenXml.Packaging
Imports PELNEDOR

''' <summary>
''' The result grid (CalcGrid, phase 65) as the program shows it from its start: a new project,
''' series 0 (CRR) or 1 (SKJ ECM) of the input page, the default operating data (cooling, then
''' heating), the calculation; then the grid's buttons and clicks as a user uses them.
''' </summary>
Public Class ResultGridTests
    ''' <summary>
    ''' Set by the CalcGrid step so that a FileDialogStep, built before the grid exists, can reach
    ''' the grid's SaveFileDialog1 through its lambda.
    ''' </summary>
    Private Shared grid As CalcGrid
    Private Shared Function ToGrid(act As Action(Of CalcGrid), ParamArray more As RunStep()) As RunStep()
        ' With no series given, the grid is built for series 0, CRR.
        Return ToGrid(0, act, more)
    End Function
    Private Shared Function ToGrid(series As Integer, act As Action(Of CalcGrid), ParamArray more As RunStep()) As RunStep()
        Return {StartOption(0), Page(Of AskMobil)(
            Sub(f)
                ' The series combo is found by an item it lists rather than by name; the index
                ' chosen is the series number.
                ComboWith(f, "SKJ ECM").SelectedIndex = series
                f.CmdNext.PerformClick()
            End Sub),
            Page(Of AskOperData2)(Sub(f) f.Cmd11.PerformClick()),
            Page(Of CalcGrid)(Sub(f)
                                  ' The grid is stored before act runs, so the steps in more,
                                  ' which run afterwards, see this run's grid.
                                  grid = f
                                  act(f)
                              End Sub)}.Concat(more).ToArray()
    End Function

    Private Shared Function Column(f As CalcGrid, c As Integer) As String()
        ' Cell values of column c in display order, as strings; after a sort or a pairing this
        ' order no longer follows the Txts rows.
        Return f.grd.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(c).Value)).ToArray()
    End Function

    ''' <summary>A user's click on a column header of the grid.</summary>
    Private Shared Sub ClickHeader(f As CalcGrid, col As Integer)
        ' Row index -1 marks a header; the event goes through the grid's own handler, as a
        ' left-button click would.
        GetType(DataGridView).GetMethod("OnColumnHeaderMouseClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f.grd, {New DataGridViewCellMouseEventArgs(col, -1, 0, 0, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))})
    End Sub

    ''' <summary>Model and total power of each calculated row, as each export must hold them.</summary>
    Private Shared Function RowTexts() As String()
        ' Rows with an empty model name are skipped; each remaining row gives two texts, its model
        ' and its total power, so three rows give six.
        Return Enumerable.Range(1, NumOfRows).Where(Function(r) Txts(CCols.Modello, r) <> "").SelectMany(Function(r) {Txts(CCols.Modello, r), Txts(CCols.TotaleW, r)}).ToArray()
    End Function

    <Fact>
    Public Sub The_grid_of_each_series_shows_its_calculated_rows()
        Dim crr(), skj() As String
        ProgramRun.Run(ToGrid(Sub(f) crr = Column(f, CCols.Modello)))
        ' Before any sort, grid row i-1 shows Txts row i, in order, for every calculated row.
        Assert.Equal(Enumerable.Range(1, NumOfRows).Select(Function(r) Txts(CCols.Modello, r)), crr)
        Assert.Contains("CRR 1", crr)
        ProgramRun.Run(ToGrid(1, Sub(f) skj = Column(f, CCols.Modello)))
        Assert.Equal(Enumerable.Range(1, NumOfRows).Select(Function(r) Txts(CCols.Modello, r)), skj)
        Assert.Contains("SKJ-EC 1", skj)
    End Sub

    <Fact>
    Public Sub A_header_click_sorts_the_units_and_a_second_click_reverses_them()
        Dim first(), second() As String
        ProgramRun.Run(ToGrid(
            Sub(f)
                ' Two header clicks come before the first reading, and the assertion below expects
                ' that order to be descending by value.
                ClickHeader(f, CCols.TotaleW)
                ClickHeader(f, CCols.TotaleW)
                ' Only the first ymax rows are compared.
                first = Column(f, CCols.TotaleW).Take(ymax).ToArray()
                ClickHeader(f, CCols.TotaleW)
                second = Column(f, CCols.TotaleW).Take(ymax).ToArray()
            End Sub))
        ' Val compares the texts as numbers: descending puts 1150.00 before 950.00, where a plain
        ' text sort would put "950.00" first.
        Assert.Equal(first.OrderByDescending(Function(v) Val(v)), first)
        ' A third click must give exactly the reverse of the order after the second.
        Assert.Equal(first.Reverse(), second)
    End Sub

    <Fact>
    Public Sub Pairing_by_model_puts_each_cooling_line_above_its_heating_line()
        Dim shown() As String
        ProgramRun.Run(ToGrid(
            Sub(f)
                f.GrupLinesByModel.PerformClick()
                shown = Column(f, CCols.Modello)
            End Sub))
        ' Rows 1 and y2min are the cooling and heating lines of the first model, rows 2 and y2min
        ' + 1 those of the second; pairing interleaves them in that order.
        Assert.Equal({Txts(CCols.Modello, 1), Txts(CCols.Modello, y2min), Txts(CCols.Modello, 2), Txts(CCols.Modello, y2min + 1)}, shown.Take(4))
    End Sub

    <Fact>
    Public Sub The_3_speeds_view_shows_the_chosen_unit_at_3_speeds_and_saves_them()
        Dim speeds() As String
        ' The second grid opens within the button's click: a timer reads it and presses its Next.
        ProgramRun.Run(ToGrid(
            Sub(f)
                ' The timer ticks on this UI thread while the button's click is still running; it
                ' stops as soon as it finds the grid, so it reads the rows and presses Next only
                ' once.
                Dim t As New Timer With {.Interval = 100}
                AddHandler t.Tick,
                    Sub()
                        ' SHOW_DETAILS_3SPEEDS tells the second grid apart from f, which is also a
                        ' CalcGrid and still open.
                        Dim d = Application.OpenForms.OfType(Of CalcGrid).FirstOrDefault(Function(g) g.SHOW_DETAILS_3SPEEDS AndAlso g.Visible)
                        If d Is Nothing Then Exit Sub
                        t.Stop()
                        speeds = Column(d, CCols.Speed).Take(ymax).ToArray()
                        d.Cmd_NEXT.PerformClick()
                    End Sub
                t.Start()
                f.Cmd_Melremex_View_3Speeds.PerformClick()
            End Sub))
        ' The three rows must name three different speeds, matching in order the speed names saved
        ' for position 1 at speed columns 1, 2 and 3.
        Assert.Equal(3, speeds.Distinct().Count())
        Assert.Equal(speeds, {1, 2, 3}.Select(Function(s) Values_For_Proj_Saving(1, s).SPEED_NAME))
    End Sub

    <Fact>
    Public Sub Only_the_chosen_unit_is_highlighted_and_a_click_moves_the_highlight()
        ' A row counts as highlighted when the back colour of its model cell is yellow.
        Dim highlighted = Function(f As CalcGrid) f.grd.Rows.Cast(Of DataGridViewRow).Where(Function(r) r.Cells(CCols.Modello).Style.BackColor = Drawing.Color.Yellow).Select(Function(r) CStr(r.Cells(CCols.Modello).Value)).ToArray()
        Dim first(), second() As String
        ProgramRun.Run(ToGrid(
            Sub(f)
                ' Row 0 is the first unit; its heating line must be highlighted together with it.
                ClickCell(f.grd, 0, CCols.Modello)
                first = highlighted(f)
                ClickCell(f.grd, 1, CCols.Modello)
                second = highlighted(f)
            End Sub))
        Assert.Equal({"CRR 1", "CRR 1"}, first) ' its cooling and its heating line
        Assert.Equal({"CRR 2", "CRR 2"}, second)
    End Sub

    <Fact>
    Public Sub Next_saves_the_chosen_unit()
        ProgramRun.Run(ToGrid(
            Sub(f)
                ClickCell(f.grd, 0, CCols.Modello)
                f.Cmd_NEXT.PerformClick()
            End Sub))
        ' Clicking row 0 and then Next makes unit 1 the chosen one.
        Assert.Equal(1, inp(1).SelectedUnit)
        ' The saved row is looked up at the speed column the calculation chose, then compared by
        ' model name and by cooling power.
        Dim saved = Values_For_Proj_Saving(1, Values_From_Calc(1).ForTo_Speed_Value)
        Assert.Equal(Txts(CCols.Modello, 1), Trim(saved.ActualModelName))
        Assert.Equal(Values_From_Calc(1).Power, saved.RaffPower)
    End Sub

    <Fact>
    Public Sub The_xlsx_export_holds_the_grid_rows()
        ProgramRun.Run(ToGrid(Sub(f) f.CmdExcel.PerformClick()))
        ' ProjArchiv names the workbook the export has just written.
        Using x = SpreadsheetDocument.Open(ProjArchiv, False)
            Dim text = x.WorkbookPart.WorksheetParts.First().Worksheet.InnerText
            Assert.All(RowTexts(), Sub(t) Assert.Contains(t, text))
        End Using
    End Sub

    <Fact>
    Public Sub The_text_export_holds_the_grid_rows()
        Dim name = Path.Combine(Path.GetTempPath(), "grid_rows.txt")
        ' The file is read with the extension .TXT in place of .txt, so that name is deleted first
        ' to keep an earlier export from passing.
        File.Delete(Path.ChangeExtension(name, ".TXT"))
        ' The export opens a save dialog, answered by the step queued after the grid step.
        ProgramRun.Run(ToGrid(Sub(f) f.CmdExport.PerformClick(), FileDialogStep(Function() grid.SaveFileDialog1, name)))
        Dim text = File.ReadAllText(Path.ChangeExtension(name, ".TXT"))
        Assert.All(RowTexts(), Sub(t) Assert.Contains(t, text))
    End Sub

    <Fact>
    Public Sub The_PDF_export_holds_the_grid_rows_in_the_chosen_orientation()
        Dim name = Path.Combine(Path.GetTempPath(), "grid_rows.pdf")
        File.Delete(name)
        ProgramRun.Run(ToGrid(
            Sub(f)
                ' Landscape is chosen before the PDF is written; the size check on the first page
                ' shows that it was applied.
                f.ORIEN_LANDSCAPE.PerformClick()
                f.Cmd_PDF.PerformClick()
            End Sub, FileDialogStep(Function() grid.SaveFileDialog1, name)))
        Dim text = PdfText(name)
        Assert.All(RowTexts(), Sub(t) Assert.Contains(t, text))
        Dim page = PdfSharpCore.Pdf.IO.PdfReader.Open(name, PdfSharpCore.Pdf.IO.PdfDocumentOpenMode.Import).Pages(0)
        ' A landscape page is wider than it is high.
        Assert.True(page.Width.Point > page.Height.Point)
    End Sub

    <Fact>
    Public Sub PDF_view_and_print_write_their_PDF_without_a_viewer_or_a_printer()
        ' View writes the file named in the dialog and print writes PROVA.PDF in the current
        ' folder; both are deleted first so only this run's output is read.
        Dim name = Path.Combine(Path.GetTempPath(), "grid_view.pdf"), printed = Path.Combine(CurDir(), "PROVA.PDF")
        File.Delete(name) : File.Delete(printed)
        ProgramRun.Run(ToGrid(
            Sub(f)
                f.CMD_PDF_VIEW.PerformClick()
                f.CMD_print.PerformClick()
            End Sub, FileDialogStep(Function() grid.SaveFileDialog1, name)))
        Assert.Contains(Txts(CCols.Modello, 1), PdfText(name))
        Assert.Contains(Txts(CCols.Modello, 1), PdfText(printed))
    End Sub

    <Fact>
    Public Sub The_DOCX_export_holds_the_grid_rows()
        ProgramRun.Run(ToGrid(Sub(f) f.Cmd_WORD_EXPORT_VISIB.PerformClick()))
        Using d = WordprocessingDocument.Open(ProjArchiv, False)
            Dim table = d.MainDocumentPart.Document.Body.Elements(Of DocumentFormat.OpenXml.Wordprocessing.Table).Single()
            ' One header row plus one row for each of the NumOfRows calculated rows.
            Assert.Equal(NumOfRows + 1, table.Elements(Of DocumentFormat.OpenXml.Wordprocessing.TableRow).Count())
            Assert.All(RowTexts(), Sub(t) Assert.Contains(t, table.InnerText))
        End Using
    End Sub

    <Fact>
    Public Sub The_fan_curve_chart_opens_with_the_operating_data_and_writes_its_PDF()
        ' crrOffered starts as True, so the assertion below passes only if the step really read a
        ' hidden chart button.
        Dim notes As String = "", crrOffered As Boolean = True
        Dim chartPdf = Path.Combine(CurDir(), "CHART.PDF")
        File.Delete(chartPdf)
        ' CRR names its standard speeds (Max, Med, Min), with no voltage to draw them against.
        ProgramRun.Run(ToGrid(Sub(f) crrOffered = f.Cmd_Diagram.Visible))
        Assert.False(crrOffered)
        ' The curves of the ECM series: all its sizes verified at all its speeds.
        Dim kept = inp(1) ' a new project starts from the last project's input
        ProgramRun.Run(StartOption(0), Page(Of AskMobil)(
            Sub(f)
                ComboWith(f, "SKJ ECM").SelectedIndex = 1
                ' The item is chosen by its text, so the check does not depend on where it sits in
                ' the list.
                ComboWith(f, "Verification of all sizes").SelectedItem = "Verification of all sizes"
                ' The combo's items count from 0 while InpPosSpeed_ALL counts from 1, hence the
                ' minus one.
                ComboWith(f, Shown_Speeds(1)).SelectedIndex = InpPosSpeed_ALL - 1
                f.CmdNext.PerformClick()
            End Sub),
            Page(Of AskOperData2)(Sub(f) f.Cmd11.PerformClick()),
            Page(Of CalcGrid)(Sub(f) f.Cmd_Diagram.PerformClick()), Page(Of CalcGrid_Chart)(
            Sub(c)
                notes = c.lbl_NOTES.Text
                ' The chart's PDF is written as CHART.PDF in the current folder, which was deleted
                ' before the run.
                c.Cmd_Screen_To_PDF.PerformClick()
                c.CmdNext.PerformClick()
            End Sub))
        ' The earlier input is put back so the ECM settings chosen here do not reach later tests.
        inp(1) = kept
        Assert.Contains(RaffText, notes)
        ' No message box may have been shown during the chart run.
        Assert.Empty(ProgramRun.Messages)
        Assert.Contains("Chart of Watt (total) vs motor control voltage", PdfText(chartPdf))
    End Sub
End Class
