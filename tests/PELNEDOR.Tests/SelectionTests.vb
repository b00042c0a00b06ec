Imports System.Windows.Forms
Imports PELNEDOR

Public Class SelectionTests
    <Fact>
    Public Sub An_operating_value_out_of_range_is_refused_with_the_program_message()
        ProgramRun.Run(StartOption(0),
            Page(Of AskMobil)(Sub(f) f.CmdNext.PerformClick()),
            Page(Of AskOperData2)(
                Sub(f)
                    Click(f.Controls.Find("L1" & idxRaffTE, True)(0))
                    f.t1.Text = "2,5"
                    f.Cmd11.PerformClick()
                End Sub),
            Page(Of AskOperData2)(
                Sub(f)
                    Assert.Equal(2.5F, inp(1).Raff.TE)
                    f.t1.Text = "7"
                    f.Cmd12.PerformClick()
                End Sub))
        Assert.EndsWith("=2,5: MIN = 5°C" & vbCr, Assert.Single(ProgramRun.Messages.Distinct()))
    End Sub

    ''' <summary>Model, speed and cooling capacity of each cooling row that the grid gets for series, at entering water temperature te.</summary>
    Private Shared Function CoolingRows(series As Integer, te As String) As (Unit As String, Power As Single)()
        Dim rows As (Unit As String, Power As Single)() = Nothing
        Dim kept As InpDatEachUnit ' a new project starts from the last project's input, read once the program runs
        ProgramRun.Run(Page(Of START)(Sub(f) kept = inp(1)), StartOption(0),
            Page(Of AskMobil)(
                Sub(f)
                    ComboWith(f, "SKJ ECM").SelectedIndex = series
                    f.CmdNext.PerformClick()
                End Sub),
            Page(Of AskOperData2)(
                Sub(f)
                    Click(f.Controls.Find("L1" & idxRaffTE, True)(0))
                    f.t1.Text = te
                    f.Cmd11.PerformClick()
                End Sub),
            Page(Of CalcGrid)(Sub(f) rows = Enumerable.Range(ymin, ymax - ymin + 1).Select(Function(r) (Values_From_Calc(r).ActualModelName & Values_From_Calc(r).SPEED_NAME, Values_From_Calc(r).Power)).ToArray()))
        inp(1) = kept
        Return rows
    End Function

    <Theory, InlineData(0), InlineData(1)>
    Public Sub Colder_entering_water_gives_each_unit_more_cooling_capacity(series As Integer)
        Dim warm = CoolingRows(series, "9"), cold = CoolingRows(series, "6")
        ' The selection lists the units that meet the requirement: compare those in both lists.
        Dim gains = warm.Join(cold, Function(w) w.Unit, Function(c) c.Unit, Function(w, c) c.Power - w.Power).ToList()
        Assert.NotEmpty(gains)
        Assert.All(gains, Sub(gain) Assert.True(gain > 0))
    End Sub
End Class
