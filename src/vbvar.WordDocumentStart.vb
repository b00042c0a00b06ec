' Starts a late-bound Word session and prepares a new document, then lets callers set tab stops on
' the current paragraph. WORD_START_DOC fills the shared Application, ThisDocument, WdRng and
' Selection fields, so it must run before SetTabStops_WORD, which reads Selection and the page
' setup of ThisDocument. Tab positions are given as percentages of the text width between the
' margins.
Imports VB = Microsoft.VisualBasic
Imports System.Runtime.InteropServices.Marshal
Imports Microsoft.Win32
Imports System.Data.OleDb
Imports SLDocument = SpreadsheetLight.SLDocument
Imports DocumentFormat.OpenXml.Spreadsheet
Imports System.Data.SqlClient
Imports System.Windows.Forms.DataVisualization.Charting

Partial Module vbvar

    '-------------------------------------------------------------------------
    '----- Declare Naming WORD

    Private Sub WORD_START_DOC()
        ' An existing Word instance is reused when one is already held, so repeated calls add
        ' documents to the same application.
        If IsNothing(Application) Then
            Application = CreateObject("Word.Application")
        End If
        MessageFilter.Register()
        If OutType = OUT_TYPE.MS_WORD_VISIB Then
            Application.Visible = False
            Application.ScreenUpdating = False
            Application.DisplayAlerts = 0 'wdAlertsNone = 0
        Else
            Application.Visible = False
            Application.ScreenUpdating = False
            Application.DisplayAlerts = 0 'wdAlertsNone = 0
        End If
        ThisDocument = Application.Documents.Add
        With ThisDocument.PageSetup
            ' Margins and distances are in points, so 36 points is half an inch.
            .LeftMargin = 36
            .RightMargin = 36
            .TopMargin = 80
            .BottomMargin = 72
            .FooterDistance = 30
            .HeaderDistance = 30
            .DifferentFirstPageHeaderFooter = True
        End With
        WdRng = ThisDocument.Range(0, 0)
        WdRng.Select()
        Application.Options.Overtype = False
        Selection = Application.Selection
        Selection.Font.Size = 10 'Размер шрифта
        ' Alignment 3 justifies the text. Space1, rule 0 and CloseUp give single line spacing with
        ' no extra space before the paragraph.
        Selection.ParagraphFormat.Alignment = 3
        Selection.ParagraphFormat.Space1()
        Selection.ParagraphFormat.LineSpacingRule = 0  'обычный межстрочный интервал
        Selection.ParagraphFormat.CloseUp()
        Selection.ParagraphFormat.SpaceAfterAuto = False
        Selection.ParagraphFormat.SpaceBeforeAuto = False
        Selection.ParagraphFormat.SpaceBefore = 0
        Selection.ParagraphFormat.SpaceAfter = 0

        With ThisDocument.Sections(1)
            With .Borders  ' рамка страниц
                .Enable = True
                ' DistanceFrom 1 measures the 24-point border distances from the page edge rather
                ' than from the text.
                .DistanceFrom = 1
                .DistanceFromBottom = 24
                .DistanceFromTop = 24
                .DistanceFromLeft = 24
                .DistanceFromRight = 24
            End With
            ' Indexes -1, -3, -2 and -4 are the top, bottom, left and right borders. Each gets a
            ' single line with width code 4, a half-point line.
            .Borders(-1).LineStyle = 1
            .Borders(-1).LineWidth = 4
            .Borders(-3).LineStyle = 1
            .Borders(-3).LineWidth = 4
            .Borders(-2).LineStyle = 1
            .Borders(-2).LineWidth = 4
            .Borders(-4).LineStyle = 1
            .Borders(-4).LineWidth = 4
        End With

    End Sub

    Private Sub SetTabStops_WORD(ByVal t2 As Integer, ByVal p2 As String, Optional ByVal t3 As Integer = 100, Optional ByVal p3 As String = "l", Optional ByVal t4 As Integer = 100, Optional ByVal p4 As String = "l", Optional ByVal t5 As Integer = 100, Optional ByVal p5 As String = "l", Optional ByVal t6 As Integer = 100, Optional ByVal p6 As String = "l", Optional ByVal t7 As Integer = 100, Optional ByVal p7 As String = "l", Optional ByVal t8 As Integer = 100, Optional ByVal p8 As String = "l", Optional ByVal t9 As Integer = 100, Optional ByVal p9 As String = "l")

        Dim TabStops As Object ' Объявляем знач-ие табуляций. Каждое знач-ие может быть  таб позицией (в параметр таб передается % ширины страницы) и знач выравнивания "l" - лево, "r" - право, "c" - центр

        TabStops = Selection.ParagraphFormat.TabStops
        TabStops.ClearAll()
        Dim Pgwidth As Single = ThisDocument.PageSetup.PageWidth
        Dim newtab As Object
        Dim LeftMargin As Single = ThisDocument.PageSetup.LeftMargin
        Dim RightMargin As Single = ThisDocument.PageSetup.RightMargin
        ' Step_ is one percent of the text width. On a 612-point page with 36-point margins, Step_
        ' is 540 / 100 = 5.4, so an argument of 50 puts the tab at 270 points.
        Dim Step_ As Single = (Pgwidth - LeftMargin - RightMargin) / 100
        Dim t As Integer : Dim p As String = "l"

        ' All eight slots are added. Each optional slot that is left out adds a left tab at 100,
        ' which is the right margin.
        For i As Integer = 2 To 9
            Select Case i
                Case 2
                    t = t2 : p = p2
                Case 3
                    t = t3 : p = p3
                Case 4
                    t = t4 : p = p4
                Case 5
                    t = t5 : p = p5
                Case 6
                    t = t6 : p = p6
                Case 7
                    t = t7 : p = p7
                Case 8
                    t = t8 : p = p8
                Case 9
                    t = t9 : p = p9
            End Select
            ' An exception from Add or from setting the alignment is swallowed, so a bad position
            ' skips only that tab. Any code other than l, r or c leaves the alignment that Add
            ' gave.
            Try
                newtab = TabStops.Add(Step_ * t)
                If p = "l" Then newtab.Alignment = 0
                If p = "r" Then newtab.Alignment = 2
                If p = "c" Then newtab.Alignment = 1
            Catch ex As Exception

            End Try

        Next i
    End Sub

End Module
