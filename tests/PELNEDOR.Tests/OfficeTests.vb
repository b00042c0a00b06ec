Imports System.IO
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Spreadsheet
Imports W = DocumentFormat.OpenXml.Wordprocessing
Imports PELNEDOR

''' <summary>The Excel export and the Word print of the offer page, through the stand-ins of stubs/Office.</summary>
Public Class OfficeTests
    ''' <summary>The file the stand-in writes for what the user does on the offer page: the one written last of its kind.</summary>
    Private Shared Function Written(pattern As String, act As Action(Of OfferShow)) As String
        For Each old In Directory.GetFiles(Path.GetTempPath(), pattern)
            File.Delete(old)
        Next
        ProgramRun.Run(OfferTests.ToOffer("", Page(Of OfferShow)(act)))
        Return Directory.GetFiles(Path.GetTempPath(), pattern).Single()
    End Function

    ''' <summary>The stand-in reports English: the Excel language English matches it; Italian is named with the language to set.</summary>
    <Theory>
    <InlineData("English", "SUM(", Nothing)>
    <InlineData("Italian", "SOMMA(", vbCr & "Actual setting: Italian" & vbCr & "Correct setting: English")>
    Public Sub The_Excel_export_ends_with_the_offer_in_the_workbook_Excel_shows_with_the_chosen_decimal_separator_and_language(language As String, sum As String, warning As String)
        Dim kept As New KeptSettings
        Try
            Using x = SpreadsheetDocument.Open(Written("Book*.xlsx",
                Sub(f)
                    TYPE2_EXCEL_EXPORT = True ' the user data's choice of the export through Excel
                    My_Settings.ExcelLanguage = language
                    ReadExcelLanguages()
                    f.ExcelDecimalSeparatorPoint.Checked = True
                    f.CmdExportXLS.PerformClick()
                End Sub), False)
                Dim cells = x.WorkbookPart.WorksheetParts.Single().Worksheet.Descendants(Of Cell)().ToList()
                Assert.Contains(cells, Function(c) c.InnerText.StartsWith("CRR 2"))
                Assert.Contains(cells, Function(c) c.InnerText = "SKJ-EC1-2T")
                Assert.Contains(cells, Function(c) c.CellFormula IsNot Nothing AndAlso c.CellFormula.Text.StartsWith(sum))
                Assert.Contains("0.00", x.WorkbookPart.WorkbookStylesPart.Stylesheet.NumberingFormats.Elements(Of NumberingFormat)().Select(Function(n) n.FormatCode.Value))
            End Using
            Dim shown = ProgramRun.Messages.Where(Function(m) m.StartsWith("For a correct export to MS Excel")).Select(Function(m) m.Substring(m.IndexOf(vbCr)))
            Assert.Equal(If(warning Is Nothing, New String() {}, {warning}), shown)
        Finally
            TYPE2_EXCEL_EXPORT = False
            kept.PutBack()
            ReadExcelLanguages()
        End Try
    End Sub

    <Fact>
    Public Sub The_Word_print_ends_with_the_offer_in_the_document_Word_prints()
        Using word = WordprocessingDocument.Open(Written("Document*.docx", Sub(f) f.Cmd_WORD_EXPORT_INVISIB.PerformClick()), False)
            Dim body = word.MainDocumentPart.Document.Body
            Assert.Contains("Office", body.InnerText)
            Assert.Contains("SKJ-EC 1 Base", body.InnerText)
            Assert.Contains("Relative humidity", body.InnerText)
            ' The performance table: its caption row is one cell merged over the table's columns.
            Assert.Contains(body.Elements(Of W.Table)(), Function(table) table.Elements(Of W.TableRow)().First().Elements(Of W.TableCell)().Count() = 1 AndAlso table.InnerText.Contains("cooling"))
        End Using
    End Sub
End Class
