Imports System.Drawing
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit
Imports WeldeRix

Public Class MainWindowTests

    <Fact>
    Public Sub LoadShowsTheUserTheCompanyAndItsInvoices()
        Dim f = SignedIn()
        ' Worked example: with a limit of 15, if LoginsBefore is 3, this sign-in is the fourth, so
        ' the title must read 11 LOGINS LEFT.
        Dim loginsLeft = 15 - (LoginsBefore + 1)
        Assert.Equal($"WeldeRix vTest version - Logged in as {User} @ Karoo Steelworks | TRIAL VERSION: {loginsLeft} LOGINS LEFT", Ui(Function() f.Text))
        Assert.Equal("INV-0013", NumberAtLoad)
        ' The Key column stays in the grid but is hidden, and the Total column is shown to the
        ' user as Amount Due.
        Assert.False(Ui(Function() f.dgvInvoices.Columns("Key").Visible))
        Assert.Equal("Amount Due", Ui(Function() f.dgvInvoices.Columns("Total").HeaderText))
        Assert.NotNull(HistoryRow(f, "Invoice", "INV-0007"))
        Assert.Equal({"Qty", "Work done", "Rate", "Amount"}, Ui(Function() f.dgvInvoiceItems.Columns.Cast(Of DataGridViewColumn)().Select(Function(c) c.HeaderText).ToArray()))
        Assert.Equal(ColorTranslator.FromHtml("#7CB342"), Ui(Function() f.dgvInvoiceItems.ColumnHeadersDefaultCellStyle.BackColor))
        Dim settings = Global.WeldeRix.My.MySettings.Default
        ' The settings sync and the logo load finish after the window opens. The test therefore
        ' waits until ItemCol2 holds the synced heading and the private cachedLogo field is filled
        ' before it checks the copied company settings.
        WaitFor(Function() settings.ItemCol2 = "Work done" AndAlso PrivateField(f, "cachedLogo") IsNot Nothing, "the sync and the logo")
        Assert.Equal("Karoo Steelworks", settings.CompanyName)
        Assert.Equal("accounts@karoo-steel.example", settings.CompanyContactEmail)
        Assert.Contains("Account: 1234567890", settings.CompanyBankingDetails)
        Assert.Equal({"Qty", "Work done", "Rate", "Amount"}, {settings.ItemCol1, settings.ItemCol2, settings.ItemCol3, settings.ItemCol4})
        ' The cached logo is expected to be 80 pixels wide.
        Assert.Equal(80, CType(PrivateField(f, "cachedLogo"), Image).Width)

        ' A history that cannot be read (here: nothing listens at the database's address) is told to the user.
        Dim invoicesDatabase = f.GetType().GetField("fbClient", BindingFlags.Instance Or BindingFlags.NonPublic)
        ' The current emulator host is saved so it can be put back as soon as the failing client
        ' has been built.
        Dim host = Environment.GetEnvironmentVariable("FIREBASE_DATABASE_EMULATOR_HOST")
        Environment.SetEnvironmentVariable("FIREBASE_DATABASE_EMULATOR_HOST", "127.0.0.1:1")
        ' The working client is kept and restored in Finally, so the window still reaches the
        ' database after this check.
        Dim reachable = invoicesDatabase.GetValue(f)
        ' The new FirebaseClient is built while the emulator host points at port 1, and the
        ' variable is reset on the next line.
        invoicesDatabase.SetValue(f, New Firebase.Database.FirebaseClient(settings.FBDBURL))
        Environment.SetEnvironmentVariable("FIREBASE_DATABASE_EMULATOR_HOST", host)
        Try
            ' LoadGrid is private, so it is invoked by reflection. It is posted because it shows
            ' an error message that Dialog then reads.
            UiPost(Sub() f.GetType().GetMethod("LoadGrid", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(f, Nothing))
            Assert.StartsWith(": Error loading invoices: ", Dialog())
        Finally
            invoicesDatabase.SetValue(f, reachable)
        End Try
    End Sub

    <Fact>
    Public Sub EditInvoiceNoTogglesTheNumberBox()
        Dim f = SignedIn()
        ' Checking the box makes the invoice number editable, and unchecking it makes the number
        ' read-only again.
        Ui(Sub() f.cboxEditInvNo.Checked = True)
        Assert.False(Ui(Function() f.txtInvoiceNum.ReadOnly))
        Ui(Sub() f.cboxEditInvNo.Checked = False)
        Assert.True(Ui(Function() f.txtInvoiceNum.ReadOnly))
    End Sub

    <Fact>
    Public Sub ClearInvoiceEmptiesTheFormAndNumbersTheNextInvoice()
        Dim f = SignedIn()
        ' An existing invoice is loaded first, so Clear has filled fields and rows to empty.
        SelectInvoice(f, "INV-0007")
        Ui(Sub() f.btnClear.PerformClick())
        Assert.Equal({"", "", "", ""}, Ui(Function() {f.txtClient.Text, f.txtAttention.Text, f.txtAttEmail.Text, f.txtAttMobile.Text}))
        ' After Clear, only the grid's new-row placeholder may remain.
        Assert.True(Ui(Function() f.dgvInvoiceItems.Rows.Cast(Of DataGridViewRow)().All(Function(r) r.IsNewRow)))
        Assert.Equal("Grand Total: R0.00", Ui(Function() f.lblGrandTotal.Text))
        ' The expected number is the highest numeric part of any stored RemoteInvNum plus one,
        ' padded to four digits. For example, if the highest is INV-0013, the next is INV-0014.
        Dim highest = Db(Invoices).Children().Max(Function(p) CInt(p.First.Value(Of String)("RemoteInvNum").Split("-"c)(1)))
        Assert.Equal("INV-" & (highest + 1).ToString("D4"), Ui(Function() f.txtInvoiceNum.Text))
    End Sub

    <Fact>
    Public Sub HelpMenuWritesTheGuideAndShowsChangeLogAndContact()
        Dim f = SignedIn()
        Dim guide = Path.Combine(Path.GetTempPath(), "WeldeRix_QuickStart.rtf")
        ' The old guide is deleted first, so the text read below must have been written by this
        ' click.
        File.Delete(guide)
        UiPost(Sub() f.QuickStartGuideToolStripMenuItem.PerformClick())
        ' The click must both write the RTF guide to the temp folder and show a message beginning
        ' ": Error: ".
        Assert.StartsWith(": Error: ", Dialog())
        Dim rtf = File.ReadAllText(guide)
        Assert.StartsWith("{\rtf", rtf)
        Assert.Contains("WELDERIX QUICK START GUIDE", rtf)
        Assert.Contains("4. EMAILING AN INVOICE", rtf)
        UiPost(Sub() f.RNWeldeRixToolStripMenuItem.PerformClick())
        Assert.StartsWith("WeldeRix Update Notes: WHAT'S NEW IN v3.1.1.11", Dialog())
        UiPost(Sub() f.ContactWeldeRixToolStripMenuItem.PerformClick())
        Assert.Equal("Contact WeldeRix - v3.1.1.11: Contact us at:" & vbCrLf & "Email: billing.support@contact.example", Dialog())
    End Sub

    <Fact>
    Public Sub CheckForUpdatesTellsOnlyOfANewerVersion()
        Dim f = SignedIn()
        Try
            DbPut("AppMeta/LatestVersion", """3.2.0.0""")
            UiPost(Sub() f.CheckForUpdates())
            Assert.StartsWith("Update Required: A new version (3.2.0.0) is available!", Dialog())
            DbPut("AppMeta/LatestVersion", """3.1.1.11""")
            ' With an equal version stored, the returned Task must finish within 30 seconds and
            ' leave no message box open.
            Assert.True(Ui(Function() f.CheckForUpdates()).Wait(30000))
            Assert.Null(OpenMessageBox())
        Finally
            ' AppMeta is deleted so later tests see no stored latest version.
            DbDelete("AppMeta")
        End Try
    End Sub
End Class
