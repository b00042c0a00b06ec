Imports System.IO
Imports System.Windows.Forms
Imports DocumentFormat.OpenXml.Packaging
Imports PELNEDOR

Public Class AccessoryTests
    ''' <summary>
    ''' From the START page to the accessory page (phase 75): a new project with a series of the
    ''' input page (0 CRR, 1 SKJ ECM), its operating data, the unit the result grid proposes. The
    ''' unit data start from the program's defaults (another test may have left a refused value).
    ''' </summary>
    Private Shared Function ToAccessories(series As Integer, ParamArray steps As RunStep()) As RunStep()
        ' The four fixed steps run first, so the first extra step must act on the accessory page
        ' that CalcGrid's Next leads to.
        Return {Page(Of START)(Sub(f) Set_Default_Input()), StartOption(0),
            Page(Of AskMobil)(
            Sub(f)
                ' The series is chosen by index, so 0 and 1 stand for the two series named in the
                ' summary.
                ComboWith(f, "SKJ ECM").SelectedIndex = series
                f.CmdNext.PerformClick()
            End Sub),
            Page(Of AskOperData2)(Sub(f) f.Cmd11.PerformClick()),
            Page(Of CalcGrid)(Sub(f) f.Cmd_NEXT.PerformClick())}.Concat(steps).ToArray()
    End Function

    ''' <summary>From the positions page (phase 77) back to the accessory page of position 1.</summary>
    Private Shared Function Revisit(ParamArray steps As RunStep()) As RunStep()
        Return {Page(Of AskMoreGrid)(Sub(f) f.CmdPosRevision.PerformClick()),
            Page(Of AskMobil)(Sub(f) f.CmdNext.PerformClick()),
            Page(Of AskOperData2)(Sub(f) f.Cmd11.PerformClick()),
            Page(Of CalcGrid)(Sub(f) f.Cmd_NEXT.PerformClick())}.Concat(steps).ToArray()
    End Function

    ''' <summary>
    ''' CStr turns an empty cell into "", so blank cells come back as empty strings rather than
    ''' Nothing.
    ''' </summary>
    Private Shared Function Column(g As DataGridView, c As Integer) As String()
        Return g.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(c).Value)).ToArray()
    End Function

    <Fact>
    Public Sub Each_series_reaches_its_accessory_grid_with_the_workbook_accessories()
        Dim crr(), skj() As String
        ' Each series runs the program separately: series 0 lands on AccGrid and series 1 on
        ' AccGrid_NEW, and column 2 holds the accessory types.
        ProgramRun.Run(ToAccessories(0, Page(Of AccGrid)(Sub(f) crr = Column(f.g, 2))))
        ProgramRun.Run(ToAccessories(1, Page(Of AccGrid_NEW)(Sub(f) skj = Column(f.g, 2))))
        Assert.Equal({"VK3", "TEW", "PFR"}, crr)
        Assert.Equal({"GRL", "VK2", "TEC", "FAK1"}, skj)
    End Sub

    <Fact>
    Public Sub Two_accessories_chosen_with_quantities_come_back_when_the_position_is_revisited()
        Dim crr(), skj() As String
        ProgramRun.Run(ToAccessories(0, Page(Of AccGrid)(
            Sub(f)
                ' Clicking the first column of a row chooses that accessory with quantity 1, while
                ' row 2's quantity is typed in directly. The revisit then expects "1", "0" and
                ' "4", and the 1-based Give_Acc_Pieces expects 1, 0 and 4.
                ClickCell(f.g, 0, 0)
                f.g.Rows(2).Cells(1).Value = "4"
                f.Cmd_NEXT.PerformClick()
            End Sub)).Concat(Revisit(Page(Of AccGrid)(Sub(f) crr = Column(f.g, 1)))).ToArray())
        Assert.Equal({"1", "0", "4"}, crr)
        Assert.Equal({1S, 0S, 4S}, {Give_Acc_Pieces(1), Give_Acc_Pieces(2), Give_Acc_Pieces(3)})

        ProgramRun.Run(ToAccessories(1, Page(Of AccGrid_NEW)(
            Sub(f)
                ClickCell(f.g, 0, 0)
                f.g.Rows(1).Cells(1).Value = "3"
                f.Cmd_NEXT.PerformClick()
            End Sub)).Concat(Revisit(Page(Of AccGrid_NEW)(
            Sub(f)
                ' The column is read before the click, so it still shows the stored quantities "1"
                ' and "3".
                skj = Column(f.g, 1)
                ' After leaving the page, this cleared row's stored pieces are 0, while row 2
                ' keeps its 3.
                ClickCell(f.g, 0, 0) ' a chosen row is cleared
            End Sub))).ToArray())
        Assert.Equal({"1", "3", "0", "0"}, skj)
        Assert.Equal({0S, 3S, 0S}, {Give_Acc_Pieces(1), Give_Acc_Pieces(2), Give_Acc_Pieces(3)})
    End Sub

    <Fact>
    Public Sub In_an_accessory_only_selection_Enter_with_no_quantity_keeps_the_list_open_and_usable()
        Dim quantity As String = Nothing
        Try
            ProgramRun.Run(Page(Of START)(Sub(f) Set_Default_Input()), StartOption(0),
                Page(Of AskMobil)(
                Sub(f)
                    ComboWith(f, "SKJ ECM").SelectedIndex = 1
                    ComboWith(f, s36.Verifica).SelectedIndex = 1
                    f.CmdAccessories.Visible = True ' shown to MELREMEX alone
                    f.CmdAccessories.PerformClick()
                End Sub),
                Page(Of AccGrid_NEW)(
                Sub(f)
                    ' OnKeyDown is protected, so it is invoked through reflection to deliver Enter
                    ' straight to the form while no quantity has been chosen.
                    Dim enter = GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                    enter.Invoke(f, {New KeyEventArgs(Keys.Enter)})
                    ClickCell(f.g, 0, 0)
                    quantity = Trim(CStr(f.g.Rows(0).Cells(1).Value))
                End Sub))
        Finally
            ' Accessory-only mode and ResaMax are reset even when a run fails, so later tests do
            ' not start in this mode.
            AccesoriesSelection = False : inp(ActualPos).ResaMax = 0
        End Try
        Assert.Contains("NO ACCESSORY SELECTED", Messages)
        Assert.Equal("1", quantity)
    End Sub

    <Fact>
    Public Sub Clear_All_empties_the_selection()
        Dim shown() As String
        ProgramRun.Run(ToAccessories(0, Page(Of AccGrid)(
            Sub(f)
                ClickCell(f.g, 0, 0)
                ' Two rows are chosen first, so Clear All has a selection to empty. The column is
                ' read before Next, while the grid is still open.
                ClickCell(f.g, 1, 0)
                f.CmdClearAll.PerformClick()
                shown = Column(f.g, 1)
                f.Cmd_NEXT.PerformClick()
            End Sub)))
        Assert.Equal({"0", "0", "0"}, shown)
        Assert.DoesNotContain(True, {IsAccSelected(1), IsAccSelected(2), IsAccSelected(3)})
    End Sub

    <Fact>
    Public Sub The_AccGrid_NEW_export_writes_the_listed_accessories_to_an_xlsx()
        ' The time is set two seconds back, so a file timestamp of coarse resolution still counts
        ' as written after the test started.
        Dim before = DateTime.Now.AddSeconds(-2)
        ProgramRun.Run(ToAccessories(1, Page(Of AccGrid_NEW)(
            Sub(f) f.CmdExcel.PerformClick())))
        Assert.True(File.GetLastWriteTime(ProjArchiv) > before)
        Using x = SpreadsheetDocument.Open(ProjArchiv, False)
            ' The shared string table may be absent (?. gives Nothing, and & treats it as "").
            ' Joining it with the sheet's own text lets the check pass whether strings are shared
            ' or inline.
            Dim text = x.WorkbookPart.SharedStringTablePart?.SharedStringTable.InnerText & x.WorkbookPart.WorksheetParts.First().Worksheet.InnerText
            Assert.Contains("ACC-SKJ-FAK1", text)
            Assert.Contains("Fresh air intake kit, size 1", text)
        End Using
    End Sub

    <Fact>
    Public Sub An_internal_user_opens_the_full_accessory_list()
        Dim types(), listed() As String
        Dim kept As New KeptSettings
        Pass_Word = NotDLL.My_Settings.CodiceUtente ' the user's code becomes the internal one
        Try
            ProgramRun.Run(StartOption(3), Page(Of UserData)(
                Sub(f)
                    ' Empty user fields get a placeholder, and fields that already hold text are
                    ' left as they are.
                    For Each t In {f.TextNome, f.TextCognome, f.TextSocieta, f.TextTelefono, f.TextEmail}
                        If t.Text = "" Then t.Text = "x"
                    Next
                    f.Cmd11.PerformClick()
                End Sub))
            ProgramRun.Run(ToAccessories(1, Page(Of AccGrid_NEW)(Sub(f) f.Cmd_AccGridAll.PerformClick()),
                Page(Of AccGrgAll)(
                Sub(f)
                    types = Column(f.g, 1)
                    listed = Column(f.g, 5)
                End Sub)))
        Finally
            ' A random password makes the next tests run as a non-internal user. PutBack is called
            ' on the KeptSettings created before any change.
            Pass_Word = Guid.NewGuid().ToString("N")
            User_Internal = False
            kept.PutBack()
        End Try
        ' The full list shows one more type than AccGrid_NEW (FAK2), and its column 5 is blank,
        ' which Column returns as "".
        Assert.Equal({"GRL", "VK2", "TEC", "FAK1", "FAK2"}, types)
        Assert.Equal({"OK", "OK", "OK", "OK", ""}, listed)
    End Sub
End Class
