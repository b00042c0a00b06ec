''' <summary>
''' The hidden main form that the application framework starts. Its Load runs the program
''' (MainProg.Main) with the splash shown while the start loads the workbook, then ends it.
''' </summary>
Public Class FCS_GARREREL
    Inherits System.Windows.Forms.Form

    ''' <summary>Project files (.vco) record this version; 289 and above use the current layout.</summary>
    Public VERSION As String = "289"

    Private Shared Splash As SPLASH2

    Private Sub FCS_GARREREL_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        MainProg.App_Icon = My.Resources.logo2015
        ShownProgramVersion = VERSION
        MainProg.PROGRAM_VERSION_TO_PRINTER = "FCS " & PROG_USER & " " & VERSION
        Splash = New SPLASH2()
        Splash.Show()
        Application.DoEvents()
        MainProg.Main()
        MainProg.ExitProg()
    End Sub

    ''' <summary>Closes the splash; the START page calls it when it opens.</summary>
    Public Shared Sub CloseSplash()
        If Splash IsNot Nothing Then Splash.Dispose() ' Mono ignores Close on a form that START's dialog has disabled
        Splash = Nothing
    End Sub
End Class
