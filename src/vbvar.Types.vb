' CaptionText splits a raw caption held in u into a name part F and a code part following a '#',
' then tidies the name. The enums and the delegate declare output formats and section kinds shared
' within vbvar.
Partial Module vbvar

    Partial Friend NotInheritable Class CaptionText

        ''' <summary>
        ''' Example: u = "Pump:A#B12 x" gives F = "Pump A" and u = "B12". Without a '#', the whole
        ''' text moves to F unnormalized and u becomes empty.
        ''' </summary>
        Friend Sub SplitNameAndCode()
            Dim d As Integer = u.IndexOf("#")
            If d < 0 Then
                F = u
                u = ""
                Return
            End If
            If d = 0 Then
                F = ""
            Else
                F = u.Substring(0, d)
                u = u.Substring(d)
                d = u.IndexOf(" ")
                If d > 0 Then
                    u = u.Substring(0, d)
                End If
            End If
            u = Trim(u.Replace("#", " "))
            F = F.Replace(":", " ")
            F = F.Replace("\", " ")
            ' Each pass halves every run of spaces, so ten passes reduce any run of up to 1024
            ' spaces to one.
            For d = 1 To 10
                F = F.Replace("  ", " ")
            Next
            F = Trim(F)
        End Sub

        Friend Sub NormalizeName()
            F = F.Replace(":", " ")
            F = F.Replace("\", " ")
            For i = 1 To 10
                F = F.Replace("  ", " ")
            Next
            F = Trim(F)
        End Sub

    End Class

    Private Enum DOCX_SECTION As Integer
        Simple_Text = 0
        Simple_Text_With_Tabs = 3
        Box_AddText = 1
        Table_Box_AddText = 2
    End Enum

    Private Enum Excel_Formats As Integer
        xls = 1
        xlsx = 2
        xlsx3 = 3
    End Enum

    Private Delegate Sub LAMBDA_GOSUB()

    Public Enum OUT_TYPE As Integer
        rtf_BOX = 0
        MS_WORD_VISIB = 1
        MS_WORD_INVISIB = 2
        PDF2 = 4
        DOCX = 5
        XLSX = 6
    End Enum

    Private Enum PDF2_SECTION As Integer
        Simple_Text = 0
        Simple_Text_With_Tabs = 3
        Box_AddText = 1
        Table_Box_AddText = 2
    End Enum

    Private Enum PDF_TAB_ALIGN As Integer
        Left = -1
        Center = 0
        Right = 1
    End Enum

End Module
