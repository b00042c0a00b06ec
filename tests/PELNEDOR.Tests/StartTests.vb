Imports System.Windows.Forms
Imports PELNEDOR

Public Class StartTests
    <Fact>
    Public Sub Start_reads_the_workbook_and_opens_the_START_page()
        ProgramRun.Run(Page(Of START)(
            Sub(f)
                Assert.All({f.Option00, f.Option01, f.Option02, f.Option03}, Sub(o) Assert.NotEqual("", o.Text))
                Assert.True(f.Option04.Visible)
                Assert.Equal("CRR", FC(3).Model)
            End Sub))
    End Sub
End Class
