Imports System.IO
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Spreadsheet
Imports W = DocumentFormat.OpenXml.Wordprocessing
Imports PELNEDOR

''' <summary>The Excel export and the Word print of an offer, through the stand-ins of stubs/Office.</summary>
Public Class OfficeTests
    ''' <summary>
    ''' A new project with the unit the result grid proposes, up to its accessory page, where act
    ''' runs; the page is then left for the START page, which the last step waits for (so the driver
    ''' leaves the page alone while act pumps messages).
    ''' </summary>
    Private Shared Sub WithOneUnit(act As Action)
        ProgramRun.Run(StartOption(0),
            Page(Of AskMobil)(Sub(f) f.CmdNext.PerformClick()),
            Page(Of AskOperData2)(Sub(f) f.Cmd11.PerformClick()),
            Page(Of CalcGrid)(Sub(f) f.Cmd_NEXT.PerformClick()),
            Page(Of AccGrid)(
            Sub(f)
                act()
                Parm.PressedKey = -10
                f.Close()
            End Sub),
            Page(Of START)(Sub(f) Exit Sub))
    End Sub

    <Fact>
    Public Sub The_Excel_export_ends_with_the_offer_in_the_workbook_Excel_shows()
        Dim book = Path.Combine(Path.GetTempPath(), "Book1.xlsx")
        File.Delete(book)
        WithOneUnit(Sub() vbvar.XLS_EXPORT())
        Using x = SpreadsheetDocument.Open(book, False)
            Dim cells = x.WorkbookPart.WorksheetParts.Single().Worksheet.Descendants(Of Cell)().ToDictionary(Function(c) c.CellReference.Value)
            Assert.StartsWith("CRR", cells("J18").InnerText) ' the unit's row: model, quantity, total
            Assert.Equal("1", cells("M18").InnerText)
            Assert.Equal("L18*M18", cells("N18").CellFormula.Text)
            Assert.Equal("Total amount", cells("B19").InnerText)
            Assert.EndsWith("(N17:N18)", cells("N19").CellFormula.Text)
        End Using
    End Sub

    <Fact>
    Public Sub The_Word_print_ends_with_the_offer_in_the_document_Word_prints()
        Dim doc = Path.Combine(Path.GetTempPath(), "Document1.docx")
        File.Delete(doc)
        WithOneUnit(Sub() vbvar.FaiTestoStampa(vbvar.OUT_TYPE.MS_WORD_INVISIB)) ' as the offer page's Word button
        Using word = WordprocessingDocument.Open(doc, False)
            Dim body = word.MainDocumentPart.Document.Body
            Assert.Contains("1 x ", body.InnerText) ' the typed unit line
            Assert.True(body.Descendants(Of W.Break)().Any(Function(b) b.Type IsNot Nothing AndAlso b.Type.Value = W.BreakValues.Page))
            Dim caption = body.Elements(Of W.Table)().First().Elements(Of W.TableRow)().First()
            Assert.Single(caption.Elements(Of W.TableCell)()) ' merged over the table's columns
            Assert.Contains("cooling", caption.InnerText)
        End Using
    End Sub
End Class
