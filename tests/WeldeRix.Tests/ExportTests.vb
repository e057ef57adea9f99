Imports System.Diagnostics
Imports System.IO
Imports System.Windows.Forms
Imports Xunit

''' <summary>Export to PDF and Email Invoice through the printer and Outlook stand-ins.</summary>
Public Class ExportTests

    Private Shared Function PdfText(path As String) As String
        ' The first four characters must be the PDF signature. pdftotext with "-" writes the text
        ' to standard output and separates pages with form feeds.
        Assert.Equal("%PDF", New String(File.ReadAllText(path).Take(4).ToArray()))
        Dim pdftotext = Process.Start(New ProcessStartInfo("pdftotext", $"""{path}"" -") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Return pdftotext.StandardOutput.ReadToEnd()
    End Function

    <Fact>
    Public Sub ExportToPdfPrintsTheInvoiceIntoTheCompanyFolder()
        Dim f = SignedIn()
        ' The name carries today's date, so any earlier file is deleted first. That way the checks
        ' read only what this click writes.
        Dim pdf = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "Karoo Steelworks", $"Invoice_INV-0007_{DateTime.Now:yyyyMMdd}.pdf")
        File.Delete(pdf)
        SelectInvoice(f, "INV-0007")
        ' Posted, not invoked, because the click ends in a modal message box. An Invoke would not
        ' return until the box closed, and Dialog closes it from this thread.
        UiPost(Sub() f.btnExportPDF.PerformClick())
        ' The PDF is opened after it is written, which this Mono cannot do: the handler shows that error.
        Assert.StartsWith(": Export Error: ", Dialog())
        Dim text = PdfText(pdf)
        For Each expected In {"INVOICE", "Invoice Ref: INV-0007", "Bokke Engineering", "Anele Dlamini", "FROM", "Karoo Steelworks",
                              "Gate hinge repair", "Site call-out", "700.00", "Grand Total: R1,150.00", "BANKING DETAILS",
                              "Account: 1234567890", "Branch code: 250655", "Payment due within 30 days of the invoice date."}
            Assert.Contains(expected, text)
        Next

        ' Twenty-one items, one of them priced with only a point: the totals, banking and terms move whole to a second page.
        File.Delete(pdf)
        ' INV-0007's two items are still loaded, so 18 brackets and the Offcut make 21 rows. The
        ' Offcut's price goes through the editing control as a lone point, so the program's own
        ' reading of "." is what reaches the PDF.
        Ui(Sub()
               For item = 1 To 18
                   f.dgvInvoiceItems.Rows.Add(1, "Bracket " & item, 10D, 10D)
               Next
               f.dgvInvoiceItems.Rows.Add(1, "Offcut", Nothing, Nothing)
               TypeIntoItem(f, 20, 2, ".")
           End Sub)
        UiPost(Sub() f.btnExportPDF.PerformClick())
        Assert.StartsWith(": Export Error: ", Dialog())
        ' Splitting on form feed (ChrW(12)) gives one string per page. pages(0) is the first page
        ' and pages(1) the second.
        Dim pages = PdfText(pdf).Split(ChrW(12))
        Assert.Contains("Offcut", pages(0))
        For Each expected In {"Grand Total: R", "BANKING DETAILS", "Branch code: 250655", "Payment due within 30 days of the invoice date."}
            Assert.Contains(expected, pages(1))
        Next
    End Sub

    <Fact>
    Public Sub EmailInvoiceAttachesThePdfToAnOutlookDraft()
        Dim f = SignedIn()
        ' Emailing writes its PDF under an Invoices folder beside the program, not under the
        ' company folder that Export to PDF uses.
        Dim pdf = Path.Combine(Application.StartupPath, "Invoices", $"Invoice_INV-0007_{DateTime.Now:yyyyMMdd}.pdf")
        If File.Exists(pdf) Then File.Delete(pdf)
        SelectInvoice(f, "INV-0007")
        Dim console As New StringWriter()
        Dim standardOutput = System.Console.Out
        System.Console.SetOut(TextWriter.Synchronized(console))
        Try
            UiPost(Sub() f.btnEmailInvoice.PerformClick())
            WaitFor(Function() console.ToString().Contains("Attachment: "), "the Outlook draft")
        Finally
            System.Console.SetOut(standardOutput)
        End Try
        ' Each Console.WriteLine ends with a line feed on this host. The carriage-return pairs
        ' inside the body come from the program's own message text.
        Assert.Equal("To: anele@bokke-eng.example" & vbLf & "Subject: Invoice INV-0007" & vbLf &
                     "Body: Dear Anele Dlamini," & vbCrLf & vbCrLf & "Please find your invoice attached." & vbLf &
                     "Attachment: " & pdf & vbLf, console.ToString())
        Assert.Contains("Invoice Ref: INV-0007", PdfText(pdf))
    End Sub
End Class
