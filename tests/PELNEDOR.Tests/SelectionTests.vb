Imports System.Reflection
Imports System.Windows.Forms
Imports PELNEDOR

Public Class SelectionTests
    ''' <summary>A user's click on a control.</summary>
    Private Shared Sub Click(c As Control)
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {EventArgs.Empty})
    End Sub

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
End Class
