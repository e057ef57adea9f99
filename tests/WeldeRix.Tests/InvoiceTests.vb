Imports System.Windows.Forms
Imports Newtonsoft.Json.Linq
Imports Xunit

''' <summary>
''' Every test drives the one main window that SignedIn signs in once and caches, against the same
''' server data. Invoices saved or changed by one test stay there for the others, so each test
''' clears the form or selects an invoice before acting.
''' </summary>
Public Class InvoiceTests

    Private Shared Function ServerInvoice(field As String, value As String) As JProperty
        ' The invoices node maps push keys to invoice objects. This returns the first child whose
        ' field equals value, or Nothing when none does; a child without that field yields Nothing
        ' for it and so never matches.
        Return Db(Invoices).Children(Of JProperty)().FirstOrDefault(Function(p) p.Value.Value(Of String)(field) = value)
    End Function

    ''' <summary>Fills the form as a user does and presses Save; returns the invoice number it was saved under.</summary>
    Private Shared Function SaveNew(f As Global.WeldeRix.Form1, client As String) As String
        ' Clearing first drops whatever an earlier test left in the form. Line totals are passed
        ' in ready-made: 2 × 50 = 100 and 1 × 200 = 200, giving the 300 checked later.
        Ui(Sub()
               f.btnClear.PerformClick()
               f.txtClient.Text = client
               f.txtAttention.Text = "Lerato Nkosi"
               f.txtAttEmail.Text = "lerato@client.example"
               f.txtAttMobile.Text = "084 555 0100"
               f.dgvInvoiceItems.Rows.Add(2, "Angle iron", 50D, 100D)
               f.dgvInvoiceItems.Rows.Add(1, "Labour", 200D, 200D)
           End Sub)
        ' The number shown before saving is the one the invoice is stored under. After the save
        ' the form moves on to the next number, which is why the wait below also checks that the
        ' number changed.
        Dim number = Ui(Function() f.txtInvoiceNum.Text)
        UiPost(Sub() f.btnSave.PerformClick())
        ' Dialog returns "caption: text". This box has an empty caption, so the result starts with
        ' ": ".
        Assert.Equal(": New Invoice Saved!", Dialog())
        WaitFor(Function() HistoryRow(f, "Client", client) IsNot Nothing AndAlso f.txtInvoiceNum.Text <> number, "the saved invoice in the history")
        Return number
    End Function

    <Fact>
    Public Sub ItemsTakeOnlyNumbersAndTotalQtyTimesPrice()
        Dim f = SignedIn()
        Ui(Sub()
               f.btnClear.PerformClick()
               f.dgvInvoiceItems.Rows.Add(3, "Weld bracket", Nothing, Nothing)
               f.dgvInvoiceItems.Rows.Add(2, "Paint", 10D, 20D)
           End Sub)
        ' Each edit types text into a cell of the first row, then presses key, and tells whether the key got through.
        Dim typed = Function(column As Integer, text As String, key As Char) Ui(Function() TypeIntoItem(f, 0, column, text, key))
        ' Column 2 is the price. A letter is refused, and so is a point while "12.5" already holds
        ' one, but a digit gets through.
        Assert.False(typed(2, "12.5", "a"c))
        Assert.False(typed(2, "12.5", "."c))
        Assert.True(typed(2, "12.5", "7"c))
        ' The description column (1) takes any key, while the quantity column (0) refuses letters.
        Assert.True(typed(1, "Weld bracket", "x"c))
        Assert.False(typed(0, "3", "x"c))
        ' Setting EditingControl.Text and raising OnKeyPress does not append the key, so row 0
        ' ends with quantity 3 and price 12.5. That gives a line total of 3 × 12.5 = 37.5, plus
        ' Paint's 20, for a grand total of 57.50.
        Assert.Equal(37.5D, CDec(Ui(Function() f.dgvInvoiceItems.Rows(0).Cells(3).Value)))
        Assert.Equal("Grand Total: R57.50", Ui(Function() f.lblGrandTotal.Text))
    End Sub

    <Fact>
    Public Sub SaveAddsANewInvoiceUpdatesASelectedOneAndNeedsANumber()
        Dim f = SignedIn()
        Dim number = SaveNew(f, "Drakensberg Fabricators")
        Dim saved = ServerInvoice("RemoteClient", "Drakensberg Fabricators").Value
        Assert.Equal(number, saved.Value(Of String)("RemoteInvNum"))
        Assert.Equal({"Angle iron", "Labour"}, saved("RemoteItems").Select(Function(i) i.Value(Of String)("Description")).ToArray())
        Assert.Equal(300D, saved.Value(Of Decimal)("RemoteGrandTotal"))
        Assert.Equal("", Ui(Function() f.txtClient.Text))
        ' The next number is the saved number plus one, padded to four digits. For example,
        ' INV-0013 saved gives INV-0014.
        Assert.Equal("INV-" & (CInt(number.Split("-"c)(1)) + 1).ToString("D4"), Ui(Function() f.txtInvoiceNum.Text))

        ' A price of only a point and an emptied quantity are saved as 0.
        Ui(Sub()
               f.btnClear.PerformClick()
               f.txtClient.Text = "Offcut Buyer"
               f.dgvInvoiceItems.Rows.Add(Nothing, "Offcut", Nothing, Nothing)
               ' Typing "3" and then "" leaves the quantity empty after it once held a value. The
               ' price gets only a point, and all three saved figures must come out as 0.
               TypeIntoItem(f, 0, 0, "3")
               TypeIntoItem(f, 0, 0, "")
               TypeIntoItem(f, 0, 2, ".")
           End Sub)
        UiPost(Sub() f.btnSave.PerformClick())
        Assert.Equal(": New Invoice Saved!", Dialog())
        Dim offcut = ServerInvoice("RemoteClient", "Offcut Buyer").Value("RemoteItems")(0)
        Assert.Equal({0D, 0D, 0D}, {offcut.Value(Of Decimal)("Quantity"), offcut.Value(Of Decimal)("Price"), offcut.Value(Of Decimal)("LineTotal")})
        WaitFor(Function() HistoryRow(f, "Client", "Offcut Buyer") IsNot Nothing, "the saved invoice in the history")

        ' The count is taken before the update, to show that saving a selected invoice writes over
        ' its node and adds none.
        Dim count = Db(Invoices).Count()
        SelectInvoice(f, "INV-0012")
        Ui(Sub() f.txtClient.Text = "Umhlanga Marine (Pty) Ltd")
        UiPost(Sub() f.btnSave.PerformClick())
        Assert.Equal(": Invoice Updated!", Dialog())
        WaitFor(Function() f.txtInvoiceNum.Text <> "INV-0012", "the form reset")
        ' This is the seeded key that holds INV-0012, read straight from the server.
        Assert.Equal("Umhlanga Marine (Pty) Ltd", Db(Invoices & "/-OA1l0Hq8Wc5dK9sP2eV/RemoteClient").ToString())
        Assert.Equal(count, Db(Invoices).Count())

        Ui(Sub()
               ' With the number box editable and emptied, Save must refuse with a prompt and
               ' leave the server's invoice count unchanged.
               f.cboxEditInvNo.Checked = True
               f.txtInvoiceNum.Text = ""
           End Sub)
        UiPost(Sub() f.btnSave.PerformClick())
        Assert.Equal(": Please enter an Invoice Number.", Dialog())
        Assert.Equal(count, Db(Invoices).Count())
    End Sub

    <Fact>
    Public Sub SelectingAnInvoiceLoadsItsClientContactAndItems()
        Dim f = SignedIn()
        SelectInvoice(f, "INV-0007")
        Assert.Equal({"Bokke Engineering", "Anele Dlamini", "anele@bokke-eng.example", "082 555 0107"},
                     Ui(Function() {f.txtClient.Text, f.txtAttention.Text, f.txtAttEmail.Text, f.txtAttMobile.Text}))
        ' Skips the grid's blank new-row line, so only real items are compared.
        Assert.Equal({"Gate hinge repair", "Site call-out"}, Ui(Function() f.dgvInvoiceItems.Rows.Cast(Of DataGridViewRow)().Where(Function(r) Not r.IsNewRow).Select(Function(r) CStr(r.Cells(1).Value)).ToArray()))
        Assert.Equal("Grand Total: R1,150.00", Ui(Function() f.lblGrandTotal.Text))
    End Sub

    <Fact>
    Public Sub SearchFiltersTheHistoryAndPutsThePlaceholderBack()
        Dim f = SignedIn()
        ' Lists the invoice numbers of the history rows the search leaves visible.
        Dim visible = Function() Ui(Function() f.dgvInvoices.Rows.Cast(Of DataGridViewRow)().Where(Function(r) r.Visible).Select(Function(r) CStr(r.Cells("Invoice").Value)).ToArray())
        ' Mono's grid never hides the row at its data position, which a click moves: INV-0007 stays shown.
        SelectInvoice(f, "INV-0007")
        Ui(Sub()
               ' The box's Enter handler is raised as focusing would raise it, before text is
               ' typed. Leave with an empty box must bring the placeholder back.
               Raise(f.txtSearchInvoices, "OnEnter", EventArgs.Empty)
               ' The search is matched regardless of case: "BOKKE" finds client Bokke Engineering,
               ' and "0007" below finds it by invoice number.
               f.txtSearchInvoices.Text = "BOKKE"
           End Sub)
        Assert.Equal({"INV-0007"}, visible())
        Ui(Sub() f.txtSearchInvoices.Text = "0007")
        Assert.Equal({"INV-0007"}, visible())
        Ui(Sub() f.txtSearchInvoices.Text = "")
        ' An empty search shows every row again.
        Assert.Equal(Ui(Function() f.dgvInvoices.Rows.Count), visible().Length)
        Ui(Sub() Raise(f.txtSearchInvoices, "OnLeave", EventArgs.Empty))
        Assert.Equal("Search by Client or Invoice #...", Ui(Function() f.txtSearchInvoices.Text))
    End Sub

    <Fact>
    Public Sub DeleteEntryRemovesTheSelectedInvoiceOrAsksForOne()
        Dim f = SignedIn()
        Ui(Sub() f.btnClear.PerformClick())
        ' After Clear no invoice is selected, so Delete only asks for one.
        UiPost(Sub() f.btnDelete.PerformClick())
        Assert.Equal(": Please select an invoice from the list first to delete it.", Dialog())

        Dim number = SaveNew(f, "Temporary Client")
        SelectInvoice(f, number)
        UiPost(Sub() f.btnDelete.PerformClick())
        ' Dialog("Yes") answers the confirmation, and a second box then reports the deletion.
        Assert.Equal("Confirm Delete: Are you sure you want to delete this invoice?", Dialog("Yes"))
        Assert.Equal(": Invoice deleted successfully.", Dialog())
        WaitFor(Function() HistoryRow(f, "Invoice", number) Is Nothing, "the history without the invoice")
        ' The invoice is gone from the server as well as from the history grid.
        Assert.Null(ServerInvoice("RemoteInvNum", number))
    End Sub
End Class
