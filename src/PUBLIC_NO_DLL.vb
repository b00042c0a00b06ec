' Checks once per run, through late-bound COM, that Excel version 12 or later can be started,
' recording the result in ExcelUnavailableMsg and returning the started instance through objExcel.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System
Module PUBLIC_NO_DLL
    Public SelectedOpt As Short
    Public top_c1 As Color
    Public top_c2 As Color
    Public back_c1 As Color
    Public back_c2 As Color

    Public Sub XLS_Verify_Version(ByRef objExcel As Object)
        'CHECK FOR EXCELL AND VERSION
        objExcel = Nothing 'CLEAR OBJECT BEFORE USING

        ' Only the first call, while the message still reads "NOT_TESTED", runs the check; later
        ' calls return with objExcel left as Nothing.
        If ExcelUnavailableMsg = "NOT_TESTED" Then
            'FIRST TIME RAN - TEST EXCELL AND VERSION
            ExcelUnavailableMsg = ""

            Try
                objExcel = VB.CreateObject("Excel.Application") 'GENERAL EXCEL APPLICATION
                System.Windows.Forms.Application.DoEvents()
                objExcel.Visible = False
                Dim EXCEL_VER As Integer
                ' Val reads the leading number of the version string, so "14.0" gives 14.
                EXCEL_VER = Val(objExcel.Version) 'VER 14=OFFICE 2010, VER 12=OFFICE 2007,
                If EXCEL_VER < 12 Then Throw New Exception("Excel version older than 12")
            Catch ex As Exception
                ' A version below 12 throws after Excel has started, so it is quit here before the
                ' reference is cleared.
                If Not IsNothing(objExcel) Then
                    'EXIT IF OPEN
                    objExcel.Application.Quit()
                    System.Windows.Forms.Application.DoEvents()
                    objExcel = Nothing
                End If

                ' A non-empty message records a failed check, while success leaves it empty.
                ExcelUnavailableMsg = "Program requires office Excel version 12 (2007) for this feature"
            End Try

            If IsNothing(objExcel) Then
            End If
        End If

    End Sub

End Module
