Imports System.Runtime.InteropServices
Imports System.Deployment.Application
Imports Firebase.Database
Imports Firebase.Database.Query
Imports System.Net.Http

Public Class Form1
    Dim itemIndex As Integer = 0
    ''' <summary>
    ''' Field initialisers run in declaration order, so FirebaseURL must stay above fbClient, which
    ''' is built from it.
    ''' </summary>
    Private ReadOnly FirebaseURL As String = My.Settings.FBDBURL
    Private fbClient As New FirebaseClient(FirebaseURL)
    Private currentKey As String = "" ' Tracks the selected invoice in the database
    ''' <summary>
    ''' Written by the background download in SyncSettingsFromWeb and read while printing.
    ''' </summary>
    Dim cachedLogo As Image = Nothing       ' The image loaded in memory
    Dim logoDownloadTask As Task = Nothing
    ''' <summary>
    ''' Index of the next item row to print. PrintPageHandler advances it across pages and
    ''' GenerateInvoiceFile resets it.
    ''' </summary>
    Dim mRow As Integer = 0

    ' --- PRINTING LOGIC ---
    ' ---------------------------
    ' Standardized Footer Function
    ' ---------------------------
    Private Sub DrawBranding(ev As Drawing.Printing.PrintPageEventArgs, startX As Integer, fontSmall As Drawing.Font)
        Dim footerY As Integer = 1050 ' Standardized Y-coordinate for the line

        ' Draw Line
        ev.Graphics.DrawLine(Pens.LightGray, startX, footerY, 750, footerY)

        ' Draw Text
        ev.Graphics.DrawString("© WeldeRix | 2025.", fontSmall, Brushes.LightGray, startX, footerY + 5)
    End Sub

    ''' <summary>
    ''' Recolours both grid headers from My.Settings.AccentColor and renames the item columns from
    ''' the ItemCol settings. Columns 0-3 must exist. An invalid colour or missing column stops the
    ''' method at that point and leaves the rest unchanged.
    ''' </summary>
    Private Sub ApplyCloudBranding()
        Try
            ' 1. Get the color from the cloud settings
            Dim cloudColor As Color = Drawing.ColorTranslator.FromHtml(My.Settings.AccentColor)

            ' 2. Update the Invoice Items Grid Headers
            dgvInvoiceItems.EnableHeadersVisualStyles = False
            dgvInvoiceItems.ColumnHeadersDefaultCellStyle.BackColor = cloudColor
            dgvInvoiceItems.ColumnHeadersDefaultCellStyle.ForeColor = Color.Black
            dgvInvoiceItems.Columns(0).HeaderText = My.Settings.ItemCol1
            dgvInvoiceItems.Columns(1).HeaderText = My.Settings.ItemCol2
            dgvInvoiceItems.Columns(2).HeaderText = My.Settings.ItemCol3
            dgvInvoiceItems.Columns(3).HeaderText = My.Settings.ItemCol4

            ' 3. Update the History Grid Headers
            dgvInvoices.EnableHeadersVisualStyles = False
            dgvInvoices.ColumnHeadersDefaultCellStyle.BackColor = cloudColor
            dgvInvoices.ColumnHeadersDefaultCellStyle.ForeColor = Color.Black

        Catch
            ' If the color code is invalid, we just stay with default colors
        End Try
    End Sub

    Private Sub btnClear_Click(sender As Object, e As EventArgs) Handles btnClear.Click
        ' 1. Clear text boxes (Title stays!)
        txtClient.Clear()
        txtAttention.Clear()
        txtAttEmail.Clear()
        txtAttMobile.Clear()

        ' 2. Reset the database link
        currentKey = ""
        txtInvoiceNum.ReadOnly = True
        txtInvoiceNum.BackColor = Color.FromKnownColor(KnownColor.Control)
        ' Unchecking raises cboxEditInvNo_CheckedChanged. GenerateInvoiceNumber below then sets
        ' the box LightGray, which is the colour it ends with.
        cboxEditInvNo.Checked = False

        ' 3. Empty the grids
        dgvInvoiceItems.Rows.Clear()
        lblGrandTotal.Text = "Grand Total: R0.00"

        ' 4. Get the next available number for the now-empty form
        GenerateInvoiceNumber()
    End Sub

    Private Sub GenerateInvoiceNumber()
        Try
            ' 1. Enforce read-only state for new invoice sequence
            txtInvoiceNum.ReadOnly = True
            txtInvoiceNum.BackColor = System.Drawing.Color.LightGray

            ' 2. Check if there are rows in the dgvInvoices (the history list)
            If dgvInvoices.Rows.Count = 0 Then
                txtInvoiceNum.Text = "INV-0001"
                Exit Sub
            End If

            ' The number is the part after the first "-". "INV-0042" yields 42, so the next is
            ' "INV-0043". Entries with no "-" or a non-numeric second part are skipped. "ABC-12-X"
            ' counts as 12 whatever its prefix.
            Dim highestNum As Integer = 0

            ' 3. Look through existing invoices to find the highest number
            For Each row As DataGridViewRow In dgvInvoices.Rows
                If row.Cells("Invoice").Value IsNot Nothing Then
                    Dim invStr As String = row.Cells("Invoice").Value.ToString()
                    Dim parts() As String = invStr.Split("-"c)

                    If parts.Length > 1 Then
                        Dim currentNum As Integer
                        If Integer.TryParse(parts(1), currentNum) Then
                            If currentNum > highestNum Then
                                highestNum = currentNum
                            End If
                        End If
                    End If
                End If
            Next

            ' 4. Assign the next sequential number (Highest + 1)
            txtInvoiceNum.Text = "INV-" & (highestNum + 1).ToString("D4")
        Catch ex As Exception
            txtInvoiceNum.Text = "INV-0001"
        End Try
    End Sub
    Private Sub ExitToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExitToolStripMenuItem.Click
        ' This closes the main form and the program.
        Me.Close()
    End Sub
    Private Sub SetupDynamicGrid()
        ' With no logged-in user, the designer's columns are left untouched.
        If LoginForm1.currentLoggedInUser Is Nothing Then Exit Sub
        dgvInvoiceItems.Columns.Clear()
        Dim u As UserInfo = LoginForm1.currentLoggedInUser

        ' If() falls back only when the value is Nothing. An empty string gives an empty header.
        dgvInvoiceItems.Columns.Add("colQty", If(u.ItemCol1, "Qty"))
        dgvInvoiceItems.Columns.Add("colDesc", If(u.ItemCol2, "Description"))
        dgvInvoiceItems.Columns.Add("colPrice", If(u.ItemCol3, "Price"))
        dgvInvoiceItems.Columns.Add("colTotal", If(u.ItemCol4, "Total"))

        dgvInvoiceItems.Columns(0).Width = 50
        dgvInvoiceItems.Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        dgvInvoiceItems.Columns(2).Width = 100
        dgvInvoiceItems.Columns(3).Width = 100

        dgvInvoiceItems.EnableHeadersVisualStyles = False

        Try
            ' An invalid or missing accent colour falls back to Gainsboro.
            dgvInvoiceItems.ColumnHeadersDefaultCellStyle.BackColor = System.Drawing.ColorTranslator.FromHtml(u.AccentColor)
        Catch
            dgvInvoiceItems.ColumnHeadersDefaultCellStyle.BackColor = System.Drawing.Color.Gainsboro
        End Try

        dgvInvoiceItems.ColumnHeadersDefaultCellStyle.ForeColor = System.Drawing.Color.Black
        ' Price and Total display two decimals; the stored values are not rounded.
        dgvInvoiceItems.Columns(2).DefaultCellStyle.Format = "N2"
        dgvInvoiceItems.Columns(3).DefaultCellStyle.Format = "N2"

        dgvInvoiceItems.Columns(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgvInvoiceItems.Columns(3).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        ' Force the Total column to be read-only immediately
        dgvInvoiceItems.Columns(3).ReadOnly = True
    End Sub
    Private Sub dgvInvoiceItems_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles dgvInvoiceItems.CellEndEdit
        If e.RowIndex >= 0 Then
            ' Check if the column being edited is 'Qty' (0) or 'Price' (2)
            If e.ColumnIndex = 0 OrElse e.ColumnIndex = 2 Then
                Dim qty As Decimal = 0
                Dim price As Decimal = 0

                ' Get the current values from the row being edited
                Decimal.TryParse(dgvInvoiceItems.Rows(e.RowIndex).Cells(0).Value?.ToString(), qty)
                Decimal.TryParse(dgvInvoiceItems.Rows(e.RowIndex).Cells(2).Value?.ToString(), price)

                ' Update Column 3 (Total) for the row that was edited
                dgvInvoiceItems.Rows(e.RowIndex).Cells(3).Value = qty * price

                CalculateGrandTotal()
            End If
        End If
    End Sub
    Private Sub CalculateGrandTotal()
        Dim total As Decimal = 0

        ' Loop through all rows to add up the Total column (index 3)
        For Each row As DataGridViewRow In dgvInvoiceItems.Rows
            ' Ignore the empty "New Row" at the bottom of the grid
            If Not row.IsNewRow Then
                Dim lineTotal As Decimal = 0
                ' Blank totals are skipped and unparseable ones add 0.
                If row.Cells(3).Value IsNot Nothing Then
                    Decimal.TryParse(row.Cells(3).Value.ToString(), lineTotal)
                    total += lineTotal
                End If
            End If
        Next

        ' Update the Label with Rand symbol and 2 decimal places (N2)
        lblGrandTotal.Text = "Grand Total: R" & total.ToString("N2")
        lblGrandTotal.ForeColor = System.Drawing.Color.Black
        lblGrandTotal.Font = New Font(lblGrandTotal.Font, FontStyle.Bold)
    End Sub

    Private Sub cboxEditInvNo_CheckedChanged(sender As Object, e As EventArgs) Handles cboxEditInvNo.CheckedChanged
        ' Use the checkbox state to toggle the ReadOnly property of the Invoice Number field
        If cboxEditInvNo.Checked Then
            ' The designer sets CharacterCasing to Upper, so a typed invoice number is stored in
            ' capitals.
            txtInvoiceNum.ReadOnly = False
            txtInvoiceNum.BackColor = System.Drawing.Color.White
        Else
            txtInvoiceNum.ReadOnly = True
            txtInvoiceNum.BackColor = System.Drawing.Color.FromKnownColor(KnownColor.Control)
        End If
    End Sub

    Private Sub DrawFixedFooter(ev As Drawing.Printing.PrintPageEventArgs, startX As Integer, fontSmall As Drawing.Font)
        Dim footerY As Integer = 1050 ' Standardized Y-coordinate for the line

        ' Draw Line: (Pens.LightGray, X1, Y, X2, Y)
        ' Note: X1=startX, Y=footerY, X2=750 (fixed width)
        ev.Graphics.DrawLine(Pens.LightGray, startX, footerY, 750, footerY)

        ' Draw Text: (String, Font, Brush, X, Y)
        ev.Graphics.DrawString("© WeldeRix | 2025", fontSmall, Brushes.LightGray, startX, footerY + 5)
    End Sub

    Private Sub ContactWeldeRixToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ContactWeldeRixToolStripMenuItem.Click
        Dim message As String = "Contact us at:" & vbCrLf &
                            "Email: billing.support@contact.example"

        ' Pass the version with the title string
        System.Windows.Forms.MessageBox.Show(message, "Contact WeldeRix - v" & System.Windows.Forms.Application.ProductVersion, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub
    Private Sub dgvInvoiceItems_EditingControlShowing(sender As Object, e As DataGridViewEditingControlShowingEventArgs) Handles dgvInvoiceItems.EditingControlShowing
        ' When the user starts typing in a cell, check if that cell is a numeric one
        Dim tb As TextBox = TryCast(e.Control, TextBox)
        If tb IsNot Nothing Then
            ' The grid reuses one editing TextBox for every cell, so the handler is removed first.
            ' Otherwise it would pile up on each edit and stay attached when moving to the
            ' Description column.
            RemoveHandler tb.KeyPress, AddressOf NumericCheck_KeyPress

            ' Apply numeric-only restriction to 'Qty' (0) and 'Price' (2)
            If dgvInvoiceItems.CurrentCell.ColumnIndex = 0 OrElse dgvInvoiceItems.CurrentCell.ColumnIndex = 2 Then
                AddHandler tb.KeyPress, AddressOf NumericCheck_KeyPress
            End If
        End If
    End Sub
    Private Sub NumericCheck_KeyPress(sender As Object, e As KeyPressEventArgs)
        ' Allow control characters (backspace, delete) and digits
        If Not Char.IsControl(e.KeyChar) AndAlso Not Char.IsDigit(e.KeyChar) AndAlso e.KeyChar <> "." Then
            e.Handled = True
        End If

        ' Only allow one decimal point
        If e.KeyChar = "." AndAlso TryCast(sender, TextBox).Text.IndexOf(".") > -1 Then
            e.Handled = True
        End If
    End Sub
    Private Sub txtSearchInvoices_TextChanged(sender As Object, e As EventArgs) Handles txtSearchInvoices.TextChanged
        ' Matching is case-insensitive and ignores surrounding spaces. An empty box shows every
        ' row.
        Dim searchText As String = txtSearchInvoices.Text.ToLower().Trim()

        ' Check if the text is the Placeholder or Empty
        If txtSearchInvoices.Text = "Search by Client or Invoice #..." Then Exit Sub

        ' If the text is empty, make sure all rows are visible
        ' Also, ensure that we check for nulls when searching
        dgvInvoices.CurrentCell = Nothing

        For Each row As DataGridViewRow In dgvInvoices.Rows
            ' Make sure the row is not a null/New row before accessing cells
            If row.IsNewRow Then Continue For

            ' Column 1 is Invoice #
            ' Column 2 is Client
            ' Check for nulls before calling ToLower()
            Dim invNum As String = If(row.Cells(1).Value?.ToString().ToLower(), "")
            Dim clientName As String = If(row.Cells(2).Value?.ToString().ToLower(), "")

            ' CRITICAL: Use OrElse search logic
            If String.IsNullOrEmpty(searchText) Then
                ' Show if the search box is empty
                row.Visible = True
            Else
                ' Search logic
                If invNum.Contains(searchText) OrElse clientName.Contains(searchText) Then
                    row.Visible = True
                Else
                    row.Visible = False
                End If
            End If
        Next
    End Sub

    Private Sub txtSearchInvoices_Enter(sender As Object, e As EventArgs) Handles txtSearchInvoices.Enter
        ' Clear only if it's the placeholder text
        If txtSearchInvoices.Text = "Search by Client or Invoice #..." Then
            txtSearchInvoices.Text = ""
            txtSearchInvoices.ForeColor = Color.Black
        End If
    End Sub

    Private Sub txtSearchInvoices_Leave(sender As Object, e As EventArgs) Handles txtSearchInvoices.Leave
        ' Put the placeholder back if the user leaves the box empty
        If String.IsNullOrWhiteSpace(txtSearchInvoices.Text) Then
            txtSearchInvoices.Text = "Search by Client or Invoice #..."
            txtSearchInvoices.ForeColor = Color.Gray
        End If
    End Sub

    Private Sub RNWeldeRixToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RNWeldeRixToolStripMenuItem.Click
        ShowReleaseNotes()
    End Sub

    Private Sub ShowReleaseNotes()
        Dim msg As String = "WHAT'S NEW IN v3.1.1.11" & vbCrLf &
                    "---------------------------------" & vbCrLf &
                    "✨ UPDATED: Trial now includes 15 logins!" & vbCrLf &
                    "✨ NEW: Search bar for Invoices and Clients." & vbCrLf &
                    "✨ FIXED: Qty and Price columns are now numeric-only." & vbCrLf &
                    "✨ NEW: Auto-open and highlight PDF folder after export." & vbCrLf &
                    "✨ IMPROVED: General layout and UI polish." & vbCrLf &
                    "✨ Terms and Conditions in exported PDF bug fixed." & vbCrLf &
                    "✨ ChangeLog added." & vbCrLf &
                    "---------------------------------" & vbCrLf &
                    "Coming Soon: Multi-user support & Web Portal."

        MessageBox.Show(msg, "WeldeRix Update Notes", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    Private Sub QuickStartGuideToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles QuickStartGuideToolStripMenuItem.Click
        Try
            ' 1. Define the full path where the file will be saved (Temp folder)
            Dim helpFilePath As String = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "WeldeRix_QuickStart.rtf")

            ' 2. Call the function to create the content in that path
            CreateHelpFile(helpFilePath)

            ' 3. Check if the file was created and then launch it
            If System.IO.File.Exists(helpFilePath) Then
                Dim startInfo As New System.Diagnostics.ProcessStartInfo(helpFilePath)
                startInfo.UseShellExecute = True
                System.Diagnostics.Process.Start(startInfo)
            End If

        Catch ex As Exception
            MessageBox.Show("Error: " & ex.Message)
        End Try
    End Sub

    Private Sub CreateHelpFile(filePath As String)
        Try
            ' Creates a hidden RichTextBox to handle the formatting
            Dim rtb As New RichTextBox()

            ' 1. Write Bold Headers and Instructions
            rtb.SelectionFont = New Font("Arial", 12, FontStyle.Bold)
            rtb.AppendText("WELDERIX QUICK START GUIDE" & vbCrLf & vbCrLf)

            rtb.SelectionFont = New Font("Arial", 12, FontStyle.Bold)
            rtb.AppendText("1. FINDING & MANAGING INVOICES" & vbCrLf)
            rtb.SelectionFont = New Font("Arial", 12, FontStyle.Regular)
            rtb.AppendText("- Use the Search Bar at the top right to filter instantly." & vbCrLf)
            rtb.SelectionFont = New Font("Arial", 12, FontStyle.Regular)
            rtb.AppendText("- Click any invoice in the History list to view its details." & vbCrLf)
            rtb.SelectionFont = New Font("Arial", 12, FontStyle.Regular)
            rtb.AppendText("- Use 'Delete Entry' to remove a record." & vbCrLf & vbCrLf)

            rtb.SelectionFont = New Font("Arial", 12, FontStyle.Bold)
            rtb.AppendText("2. CREATING A NEW INVOICE" & vbCrLf)
            rtb.SelectionFont = New Font("Arial", 12, FontStyle.Regular)
            rtb.AppendText("- Click 'Clear Invoice' to start fresh." & vbCrLf)
            rtb.SelectionFont = New Font("Arial", 12, FontStyle.Regular)
            rtb.AppendText("- Enter Client details and use the Grid to add items." & vbCrLf)
            rtb.SelectionFont = New Font("Arial", 12, FontStyle.Regular)
            rtb.AppendText("- Qty and Price accept numerical values only." & vbCrLf)
            rtb.SelectionFont = New Font("Arial", 12, FontStyle.Regular)
            rtb.AppendText("- Totals calculate automatically." & vbCrLf)
            rtb.SelectionFont = New Font("Arial", 12, FontStyle.Regular)
            rtb.AppendText("- Click 'Save' to save your invoice on the cloud database." & vbCrLf & vbCrLf)

            rtb.SelectionFont = New Font("Arial", 12, FontStyle.Bold)
            rtb.AppendText("3. EXPORTING A PDF" & vbCrLf)
            rtb.SelectionFont = New Font("Arial", 12, FontStyle.Regular)
            rtb.AppendText("- Click 'Export to PDF' to export the selected invoice to PDF. A new file explorer will open with the location of the PDF" & vbCrLf & vbCrLf)

            rtb.SelectionFont = New Font("Arial", 12, FontStyle.Bold)
            rtb.AppendText("4. EMAILING AN INVOICE" & vbCrLf)
            rtb.SelectionFont = New Font("Arial", 12, FontStyle.Regular)
            rtb.AppendText("- Click 'Email Invoice' to open a new email using your installed email client." & vbCrLf)

            ' Save the file as RTF (Rich Text Format) which preserves bold/italic
            rtb.SaveFile(filePath, RichTextBoxStreamType.RichText)
            rtb.Dispose()

        Catch ex As Exception
            MessageBox.Show("Could not create the help file: " & ex.Message)
        End Try
    End Sub

    Private Async Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click

        ' 1. Validation
        If String.IsNullOrWhiteSpace(txtInvoiceNum.Text) Then
            MessageBox.Show("Please enter an Invoice Number.")
            Exit Sub
        End If

        ' 2. Prepare the Invoice data and Items list
        Dim itemsList As New List(Of InvoiceItem)
        Dim grandTotal As Decimal = 0

        For Each row As DataGridViewRow In dgvInvoiceItems.Rows
            If Not row.IsNewRow Then
                ' Get values from grid cells safely
                Dim qty As Decimal = 0
                Decimal.TryParse(row.Cells(0).Value?.ToString(), qty)
                Dim desc As String = If(row.Cells(1).Value Is Nothing, "", row.Cells(1).Value.ToString())
                Dim price As Decimal = 0
                Decimal.TryParse(row.Cells(2).Value?.ToString(), price)
                Dim lineTotal As Decimal = If(row.Cells(3).Value Is Nothing, 0, CDec(row.Cells(3).Value))

                Dim currentItem As New InvoiceItem With {
                .Quantity = qty,
                .Description = desc,
                .Price = price,
                .LineTotal = lineTotal
            }
                itemsList.Add(currentItem)
                ' The saved grand total is the sum of the stored line totals, not qty x price
                ' recomputed here.
                grandTotal += currentItem.LineTotal
            End If
        Next

        Dim finalData As New FinalInvoiceData With {
        .RemoteInvNum = txtInvoiceNum.Text,
        .RemoteClient = txtClient.Text,
        .RemoteAtt = txtAttention.Text,
        .RemoteAttEmail = txtAttEmail.Text,
        .RemoteAttMobile = txtAttMobile.Text,
        .RemoteStatus = "Active",
        .RemoteItems = itemsList,
        .RemoteGrandTotal = grandTotal
    }

        ' --- START FIREBASE SAVE LOGIC ---
        Try

            Dim companyNode As String = My.Settings.CurrentCompany

            ' This is the core check to determine if we UPDATE or CREATE NEW
            If String.IsNullOrEmpty(currentKey) Then
                ' Save New Invoice
                Await fbClient.Child("Invoices").Child(companyNode).PostAsync(finalData, True)
                MessageBox.Show("New Invoice Saved!")
            Else
                ' Update Existing Invoice
                Await fbClient.Child("Invoices").Child(companyNode).Child(currentKey).PutAsync(finalData)
                MessageBox.Show("Invoice Updated!")
            End If

            ' --- MANUAL RESET LOGIC ---
            txtClient.Clear()
            txtAttention.Clear()
            txtAttEmail.Clear()
            txtAttMobile.Clear()
            dgvInvoiceItems.Rows.Clear()
            lblGrandTotal.Text = "Grand Total: R0.00"
            ' Cleared so the next save creates a new record instead of overwriting the one just
            ' saved.
            currentKey = ""
            ' Unchecking raises cboxEditInvNo_CheckedChanged, which reapplies ReadOnly and the
            ' Control colour. GenerateInvoiceNumber afterwards turns the box LightGray.
            cboxEditInvNo.Checked = False
            txtInvoiceNum.ReadOnly = True

            ' Refresh the invoice history grid
            Await LoadGrid()

            ' Generate the next available Invoice Number
            GenerateInvoiceNumber()
        Catch ex As Exception
            MessageBox.Show("Firebase Error: " & ex.Message)
        End Try
        ' --- END FIREBASE SAVE LOGIC ---
    End Sub

    Private Async Sub btnExportPDF_Click(sender As Object, e As EventArgs) Handles btnExportPDF.Click
        Try
            Dim u As UserInfo = LoginForm1.currentLoggedInUser
            Dim currentDate As String = DateTime.Now.ToString("yyyyMMdd")
            ' Exported PDFs go under Documents in a folder named after the company. The email
            ' button writes to an Invoices folder next to the executable instead.
            Dim companyFolder As String = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), u.CompanyName)
            If Not System.IO.Directory.Exists(companyFolder) Then System.IO.Directory.CreateDirectory(companyFolder)

            ' The name includes the day (yyyyMMdd), so exporting the same invoice twice on one day
            ' targets the same file.
            Dim finalPdfPath As String = System.IO.Path.Combine(companyFolder, "Invoice_" & txtInvoiceNum.Text & "_" & currentDate & ".pdf")

            ' 1. Wait for the actual PDF generation to hit the disk
            Await GenerateInvoiceFile(finalPdfPath)

            ' 2. A small 500ms pause to let the Windows OS release the file lock
            Await Task.Delay(500)

            ' 3. Open the PDF if the file exists
            If System.IO.File.Exists(finalPdfPath) Then
                Dim psi As New ProcessStartInfo(finalPdfPath)
                psi.UseShellExecute = True
                Process.Start(psi)
            End If

            ' 4. Open Explorer and Select the file
            Dim explorerCommand As String = "/select, """ & finalPdfPath & """"
            ' /select opens Explorer with the PDF highlighted. The quotes keep paths with spaces
            ' intact.
            System.Diagnostics.Process.Start("explorer.exe", explorerCommand)

        Catch ex As Exception
            MessageBox.Show("Export Error: " & ex.Message)
        End Try
    End Sub

    Private Async Function LoadGrid() As Task
        Try
            Dim companyNode As String = My.Settings.CurrentCompany

            ' Query the nested path for the correct company node
            Dim results As IReadOnlyCollection(Of FirebaseObject(Of FinalInvoiceData)) =
                Await fbClient.Child("Invoices").Child(companyNode).OnceAsync(Of FinalInvoiceData)()

            ' Explicitly type the DataSource as a List of Anonymous Objects
            dgvInvoices.DataSource = results.Select(Function(x)
                                                        ' The property names become the column names Key,
                                                        ' Invoice, Client and Total that other handlers look
                                                        ' up. Their order fixes the indexes the search uses
                                                        ' (1 = Invoice, 2 = Client).
                                                        Return New With {
                .Key = x.Key,                  ' The Firebase Key (Hidden)
                .Invoice = x.Object.RemoteInvNum,
                .Client = x.Object.RemoteClient,
                .Total = x.Object.RemoteGrandTotal  ' <--- Current Amount Due
            }
                                                    End Function).ToList()

            ' --- FORMATTING ---
            If dgvInvoices.Columns.Contains("Key") Then
                dgvInvoices.Columns("Key").Visible = False
            End If

            ' Render Total as Currency
            If dgvInvoices.Columns.Contains("Total") Then
                dgvInvoices.Columns("Total").DefaultCellStyle.Format = "N2"
                dgvInvoices.Columns("Total").HeaderText = "Amount Due"
                dgvInvoices.Columns("Total").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            End If

            dgvInvoices.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill

        Catch ex As Exception
            ' Error handling
            MessageBox.Show("Error loading invoices: " & ex.Message)
        End Try
    End Function

    Private Async Function LoadInvoiceItems(invoiceKey As String) As Task
        Try
            ' Cleared before the request so items of the previously selected invoice never mix
            ' with these.
            dgvInvoiceItems.Rows.Clear()

            ' Correctly path to Invoices -> Company -> InvoiceID
            Dim companyNode As String = My.Settings.CurrentCompany
            Dim invoiceData As FinalInvoiceData = Await fbClient.Child("Invoices").Child(companyNode).Child(invoiceKey).OnceSingleAsync(Of FinalInvoiceData)()

            If invoiceData IsNot Nothing Then
                ' This MUST populate the Form's boxes, NOT the Grid Row logic
                txtAttention.Text = If(invoiceData.RemoteAtt, "")
                txtAttEmail.Text = If(invoiceData.RemoteAttEmail, "")
                txtAttMobile.Text = If(invoiceData.RemoteAttMobile, "")
                If invoiceData.RemoteItems IsNot Nothing Then
                    For Each item As InvoiceItem In invoiceData.RemoteItems
                        dgvInvoiceItems.Rows.Add(item.Quantity, item.Description, item.Price, item.LineTotal)
                    Next
                End If
                CalculateGrandTotal()
            Else
                MessageBox.Show("Could not find invoice details.")
            End If
        Catch ex As Exception
            MessageBox.Show("Error loading details: " & ex.Message)
        End Try
    End Function

    Private Async Sub dgvInvoices_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvInvoices.CellClick
        If e.RowIndex >= 0 Then
            Try
                Dim row As DataGridViewRow = dgvInvoices.Rows(e.RowIndex)

                ' Explicitly store the Firebase Push Key
                currentKey = row.Cells("Key").Value.ToString()

                ' Load top-level fields using the DGV Header Text
                txtInvoiceNum.Text = row.Cells("Invoice").Value.ToString()
                txtClient.Text = row.Cells("Client").Value.ToString()

                ' CRITICAL: Load the Items using the correct Key
                Await LoadInvoiceItems(currentKey)
            Catch ex As Exception
                MessageBox.Show("Error selecting invoice: " & ex.Message)
            End Try
        End If
    End Sub

    Private Async Sub SyncSettingsFromWeb()
        Try
            Dim remoteUser As UserInfo

            If LoginForm1.currentLoggedInUser IsNot Nothing Then
                Dim currentUsername As String = LoginForm1.currentLoggedInUser.username
                ' Reads the user record from a database separate from fbClient, keyed by username.
                Dim sClient As FirebaseClient = FirebaseModule.GetSecurityClient()
                remoteUser = Await sClient.Child("users").Child(currentUsername).OnceSingleAsync(Of UserInfo)()

                If remoteUser IsNot Nothing Then
                    ' The cloud copy replaces the in-memory user, so later grid setup and PDF
                    ' exports use its values.
                    LoginForm1.currentLoggedInUser = remoteUser

                    My.Settings.CompanyName = remoteUser.CompanyName
                    My.Settings.CompanyBankingDetails = remoteUser.CompanyBankingInfo
                    My.Settings.AccentColor = remoteUser.AccentColor
                    My.Settings.CompanyContactEmail = remoteUser.CompanyContactEmail
                    My.Settings.CompanyContact = remoteUser.CompanyContact
                    My.Settings.ItemCol1 = remoteUser.ItemCol1
                    My.Settings.ItemCol2 = remoteUser.ItemCol2
                    My.Settings.ItemCol3 = remoteUser.ItemCol3
                    My.Settings.ItemCol4 = remoteUser.ItemCol4

                    ' Separate cloud sync for Logo settings
                    If IsNumeric(remoteUser.LogoWidth) Then My.Settings.LogoWidth = CStr(CInt(remoteUser.LogoWidth))
                    If IsNumeric(remoteUser.LogoHeight) Then My.Settings.LogoHeight = CStr(CInt(remoteUser.LogoHeight))

                    My.Settings.Save()

                    ' Trigger the background task to update cachedLogo RAM
                    If Not String.IsNullOrEmpty(remoteUser.LogoURL) Then
                        ' Download the logo in the background and keep it in memory
                        logoDownloadTask = Task.Run(Async Function()
                                                        Try
                                                            Using httpClient As New HttpClient()
                                                                Dim logoBytes As Byte() = Await httpClient.GetByteArrayAsync(remoteUser.LogoURL)
                                                                Using ms As New System.IO.MemoryStream(logoBytes)
                                                                    ' A copy, since an image read from a stream needs that stream for its lifetime.
                                                                    cachedLogo = New Bitmap(Image.FromStream(ms))
                                                                End Using
                                                            End Using
                                                        Catch ex As Exception
                                                            cachedLogo = Nothing
                                                        End Try
                                                    End Function)
                    End If

                    ' Visually update accent color immediately on load
                    ApplyCloudBranding()


                End If
            End If
        Catch ex As Exception
            Console.WriteLine("Sync error: " & ex.Message)
        End Try
    End Sub

    Private Async Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Cursor = Cursors.WaitCursor
        Await Task.Delay(300) ' Give the UI time to render the "Wait" cursor

        Try
            ' Handle Auto-Restart if the user isn't logged in
            If LoginForm1.currentLoggedInUser Is Nothing Then
                ' Restart relaunches the application. Return keeps the rest of the load from
                ' running with no user.
                System.Windows.Forms.Application.Restart()
                Return
            End If

            ' 1. Update Main Form Title with Version and User info
            Dim versionString As String = "Test version"
            Try
                If System.Deployment.Application.ApplicationDeployment.IsNetworkDeployed Then
                    versionString = System.Deployment.Application.ApplicationDeployment.CurrentDeployment.CurrentVersion.ToString()
                End If
            Catch
                ' If running in Visual Studio, this will catch the error and just use the default
            End Try

            Dim appState As String = "WeldeRix v" & versionString & " - Logged in as " & LoginForm1.currentLoggedInUser.username & " @ " & LoginForm1.currentLoggedInUser.CompanyName

            If LoginForm1.currentLoggedInUser.TrialUser Then
                ' Show the "HOWMANY LOGINS LEFT"
                Dim loginsLeft As Integer = LoginForm1.currentLoggedInUser.TrialLogins - LoginForm1.currentLoggedInUser.LogInCount
                If loginsLeft < 0 Then loginsLeft = 0
                Me.Text = appState & " | TRIAL VERSION: " & loginsLeft & " LOGINS LEFT"
            Else
                Me.Text = appState
            End If

            dgvInvoices.DataSource = Nothing
            dgvInvoices.Rows.Clear()
            dgvInvoiceItems.Rows.Clear()

            ' 2. Sync data and UI
            SyncSettingsFromWeb()
            Await LoadGrid()

            ' 3. Local Setup
            GenerateInvoiceNumber()
            ' Rebuilds the item grid's four columns from the logged-in user's header names and
            ' accent colour.
            SetupDynamicGrid()

        Catch ex As Exception
            ' This will print the error to the "Output" window, even if no message box shows
            System.Diagnostics.Debug.WriteLine("Load Error: " & ex.Message)
        End Try

        ' Handles already attaches it: removed first, so that it stays attached once.
        RemoveHandler Me.FormClosing, AddressOf Form1_FormClosing
        AddHandler Me.FormClosing, AddressOf Form1_FormClosing
        Me.Cursor = Cursors.Default
    End Sub

    Public Async Function CheckForUpdates() As Task
        Try
            Dim client As FirebaseClient = FirebaseModule.GetSecurityClient()
            ' OnceAsJsonAsync returns raw JSON. A missing node reads as "null", and a string value
            ' keeps its surrounding quotes, which are removed below.
            Dim latestRemoteVersion As String = Await client.Child("AppMeta").Child("LatestVersion").OnceAsJsonAsync()

            If latestRemoteVersion IsNot Nothing AndAlso latestRemoteVersion <> "null" Then
                Dim latestVer As String = latestRemoteVersion.Replace("""", "")
                Dim currentVer As String = Application.ProductVersion

                Dim latestVersion As Version = New Version(latestVer)
                Dim currentVersion As Version = New Version(currentVer)

                ' Version compares component by component, so 3.1.10 is newer than 3.1.9, which a
                ' string comparison would get wrong. A malformed version makes New Version throw,
                ' and the error is only logged.
                If latestVersion > currentVersion Then
                    ' Simple notice to run the installer, no direct link.
                    Dim updateMsg As String = "A new version (" & latestVer & ") is available!" & vbCrLf & vbCrLf &
                                        "Please run the new setup file provided by WeldeRix Support."

                    MessageBox.Show(updateMsg, "Update Required", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
        Catch ex As Exception
            System.Diagnostics.Debug.WriteLine("Update check error: " & ex.Message)
        End Try
    End Function

    Private Async Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        If String.IsNullOrEmpty(currentKey) Then
            MessageBox.Show("Please select an invoice from the list first to delete it.")
            Exit Sub
        End If

        Dim result = MessageBox.Show("Are you sure you want to delete this invoice?", "Confirm Delete", MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
        If result = DialogResult.Yes Then
            Try
                Dim companyNode As String = My.Settings.CurrentCompany

                ' TRUE CASCADE DELETE via Root Node selection
                Await fbClient.Child("Invoices").Child(companyNode).Child(currentKey).DeleteAsync()

                MessageBox.Show("Invoice deleted successfully.")
                ' PerformClick runs btnClear_Click, which resets the form and numbers it from the
                ' grid before the reload. The call after LoadGrid renumbers from the refreshed
                ' list.
                btnClear.PerformClick()
                Await LoadGrid()
                GenerateInvoiceNumber()
            Catch ex As Exception
                MessageBox.Show("Error deleting record: " & ex.Message)
            End Try
        End If
    End Sub

    Private Async Sub LogoutToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles LogoutToolStripMenuItem.Click
        Try
            ' CRITICAL: Clear persistent RAM cache before logging out
            cachedLogo = Nothing
            logoDownloadTask = Nothing
            Dim sClient As FirebaseClient = FirebaseModule.GetSecurityClient()

            If LoginForm1.currentLoggedInUser IsNot Nothing Then
                ' LoggedIn is set to 0 on the user's record to mark the account as signed out.
                Await sClient.Child("users").Child(LoginForm1.currentLoggedInUser.username).Child("LoggedIn").PutAsync(0)
            End If

            LoginForm1.OK.Enabled = True
            LoginForm1.OK.Text = "OK"
            LoginForm1.Show()
            Me.Hide()

        Catch ex As Exception
            ' Even when the flag cannot be written, the user is returned to the login form.
            LoginForm1.Show()
            Me.Hide()
        End Try
    End Sub

    Private Async Sub Form1_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            Dim usernameToClear As String = ""

            If LoginForm1.currentLoggedInUser IsNot Nothing Then
                usernameToClear = LoginForm1.currentLoggedInUser.username
            End If

            ' With no user in memory, the last user from settings is marked logged out instead.
            If String.IsNullOrEmpty(usernameToClear) Then
                usernameToClear = My.Settings.LastUser
            End If

            If Not String.IsNullOrEmpty(usernameToClear) Then
                usernameToClear = usernameToClear.Trim()
                Dim sClient As FirebaseClient = FirebaseModule.GetSecurityClient()
                Await sClient.Child("users").Child(usernameToClear).Child("LoggedIn").PutAsync(0)
            End If
        Catch ex As Exception

        End Try
        ' Kill ends the process outright, including forms that are only hidden, such as
        ' LoginForm1.
        Process.GetCurrentProcess().Kill()
    End Sub

    Private Async Sub btnEmailInvoice_Click(sender As Object, e As EventArgs) Handles btnEmailInvoice.Click
        Try
            ' 1. Define paths (If this works, then we move on)
            Dim folderPath As String = System.IO.Path.Combine(System.Windows.Forms.Application.StartupPath, "Invoices")
            Dim currentDate As String = DateTime.Now.ToString("yyyyMMdd")
            If Not System.IO.Directory.Exists(folderPath) Then System.IO.Directory.CreateDirectory(folderPath)
            Dim pdfPath As String = System.IO.Path.Combine(folderPath, "Invoice_" & txtInvoiceNum.Text & "_" & currentDate & ".pdf")

            ' 2. CALL THE WORKER AND WAIT
            ' This 'Await' forces the program to stop here until the PDF is 100% on the disk
            Await GenerateInvoiceFile(pdfPath)

            ' --- RETRY LOOP ---
            Dim retries As Integer = 0
            ' Waits up to 10 x 500 ms = 5 seconds for the file to appear. If it is still missing,
            ' the mail is opened anyway.
            Do While Not System.IO.File.Exists(pdfPath) AndAlso retries < 10 ' Loop for up to 5 seconds (10 * 500ms)
                Await Task.Delay(500)
                retries += 1
            Loop
            ' ---------------------------

            ' Try Outlook automation
            Try
                ' Late-bound Outlook automation. Any failure here, including Outlook not being
                ' installed, falls through to the mailto Catch. Item type 0 is a mail item.
                Dim oApp As Object = CreateObject("Outlook.Application")
                Dim oMail As Object = oApp.CreateItem(0)
                With oMail
                    .To = txtAttEmail.Text
                    .Subject = "Invoice " & txtInvoiceNum.Text
                    .Body = "Dear " & txtAttention.Text & "," & vbCrLf & vbCrLf & "Please find your invoice attached."
                    .Attachments.Add(pdfPath)
                    ' Display opens the draft for review; nothing is sent from here.
                    .Display
                End With
            Catch
                ' Fallback to mailto and Explorer
                Dim bodyText As String = "Dear " & txtAttention.Text & ", Please find your invoice attached."
                ' Only the body is percent-encoded. The address and invoice number go into the
                ' link as typed.
                Dim mailtoLink As String = String.Format("mailto:{0}?subject=Invoice {1}&body={2}", txtAttEmail.Text, txtInvoiceNum.Text, Uri.EscapeDataString(bodyText))

                Dim psi As New System.Diagnostics.ProcessStartInfo(mailtoLink)
                psi.UseShellExecute = True
                System.Diagnostics.Process.Start(psi)

                ' Highlight the file
                System.Diagnostics.Process.Start("explorer.exe", "/select,""" & pdfPath & """")

                MessageBox.Show("Outlook not found. Default mail app opened." & vbCrLf & "Please attach the highlighted invoice manually.")
            End Try

        Catch ex As Exception
            MessageBox.Show("Error: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Draws one invoice page. Coordinates are in hundredths of an inch, the printer Graphics
    ''' default. Right-aligned text ends at x=800 and centred text is centred on x=425. The method
    ''' reads the form's controls at print time.
    ''' </summary>
    Private Sub PrintPageHandler(sender As Object, ev As System.Drawing.Printing.PrintPageEventArgs, ByVal u As UserInfo)
        Dim startX As Integer = 50
        Dim startY As Integer = 65
        ' An empty accent colour prints as black.
        Dim accentColor As Color = Drawing.ColorTranslator.FromHtml(If(String.IsNullOrEmpty(u.AccentColor), "#000000", u.AccentColor))
        Dim accentBrush As New SolidBrush(accentColor)

        Dim fontTitle As New Font("Arial", 28, FontStyle.Bold)
        Dim fontBold As New Font("Arial", 10, FontStyle.Bold)
        Dim fontNormal As New Font("Arial", 10, FontStyle.Regular)
        Dim fontHeader As New Font("Arial", 12, FontStyle.Bold)
        Dim fontSmall As New Font("Arial", 8, FontStyle.Regular)
        Dim rightAlign As New StringFormat() With {.Alignment = StringAlignment.Far}
        Dim centerAlign As New StringFormat() With {.Alignment = StringAlignment.Center}

        ' --- LOGO DRAWING USING THE RAM CACHE ---
        ' Logo Config (Max dimensions before scaling)
        Dim actualLogoHeight As Integer = 0
        Dim maxLogoWidth As Integer = 400
        Dim maxLogoHeight As Integer = 200

        If cachedLogo IsNot Nothing Then
            ' --- SCALING LOGIC (Handled in the Drawing Event) ---
            Dim percentWidth As Double = maxLogoWidth / cachedLogo.Width
            Dim percentHeight As Double = maxLogoHeight / cachedLogo.Height
            ' The scale is the smaller of the two fits, capped at 1.0 so small logos are never
            ' enlarged. Example: an 800x100 logo gives min(0.5, 2.0, 1.0) = 0.5 and is drawn at
            ' 400x50; a 150x80 logo gives 1.0 and stays 150x80.
            Dim percent As Double = Math.Min(percentWidth, Math.Min(percentHeight, 1.0))

            Dim finalLogoWidth As Integer = CInt(cachedLogo.Width * percent)
            actualLogoHeight = CInt(cachedLogo.Height * percent)
            ' ----------------------------------------------------

            ' Draw the cached image from RAM
            ev.Graphics.DrawImage(cachedLogo, startX, startY, finalLogoWidth, actualLogoHeight)
        End If
        ' ----------------------------------------------------------------

        ' Slightly adjust header text Y position based on logo height
        Dim invTextYPos As Integer = CInt((startY + (maxLogoHeight / 2)) - 20)
        ev.Graphics.DrawString("INVOICE", fontTitle, accentBrush, 800, invTextYPos, rightAlign)
        ev.Graphics.DrawString("Invoice Ref: " & txtInvoiceNum.Text, fontBold, Brushes.Black, 800, invTextYPos + 45, rightAlign)

        ' 280 lies below the tallest possible logo, which ends at 65 + 200 = 265.
        Dim yPos As Integer = 280

        ' --- Client Info (Shifted) ---
        ev.Graphics.DrawString("DATE", fontBold, Brushes.Black, startX, yPos)
        ev.Graphics.DrawString(DateTime.Now.ToString("dd MMMM yyyy"), fontNormal, Brushes.Black, startX, yPos + 18)
        ev.Graphics.DrawString("TO", fontBold, Brushes.Black, 425, yPos, centerAlign)
        ev.Graphics.DrawString(txtClient.Text, fontNormal, Brushes.Black, 425, yPos + 18, centerAlign)
        ev.Graphics.DrawString(txtAttention.Text, fontNormal, Brushes.Black, 425, yPos + 34, centerAlign)
        ev.Graphics.DrawString(txtAttEmail.Text, fontNormal, Brushes.Black, 425, yPos + 50, centerAlign)
        ev.Graphics.DrawString(txtAttMobile.Text, fontNormal, Brushes.Black, 425, yPos + 66, centerAlign)

        ' --- Company Info  ---
        ev.Graphics.DrawString("FROM", fontBold, Brushes.Black, 800, yPos, rightAlign)
        ev.Graphics.DrawString(u.CompanyName, fontNormal, Brushes.Black, 800, yPos + 18, rightAlign)
        ev.Graphics.DrawString(u.CompanyContact, fontNormal, Brushes.Black, 800, yPos + 34, rightAlign)
        ev.Graphics.DrawString(u.CompanyContactEmail, fontNormal, Brushes.Black, 800, yPos + 50, rightAlign)

        ' --- Dynamic Table ---
        Dim tableTopY As Integer = 420
        ' The 750-wide bar starting at x=50 ends at x=800, the same edge the right-aligned text
        ' uses.
        ev.Graphics.FillRectangle(accentBrush, startX, tableTopY, 750, 25)
        ev.Graphics.DrawString(u.ItemCol1, fontBold, Brushes.Black, startX + 5, tableTopY + 5)
        ev.Graphics.DrawString(u.ItemCol2, fontBold, Brushes.Black, startX + 60, tableTopY + 5)
        ' startX + 500 (x=550) must match the price column in the rows below so the header and
        ' values line up.
        ev.Graphics.DrawString(u.ItemCol3, fontBold, Brushes.Black, startX + 500, tableTopY + 5) ' Adjusted from 600
        ev.Graphics.DrawString(u.ItemCol4, fontBold, Brushes.Black, 800, tableTopY + 5, rightAlign)

        Dim itemYPos As Integer = tableTopY + 30
        ' Rows are drawn from mRow onward, so each new page continues with the first row that did
        ' not fit on the previous one.
        While mRow < dgvInvoiceItems.Rows.Count
            Dim drow As DataGridViewRow = dgvInvoiceItems.Rows(mRow)
            If Not drow.IsNewRow Then
                ' Past y=950 the row is not drawn and mRow is not advanced. HasMorePages requests
                ' another page, which redraws the logo, heading and table header and then resumes
                ' at this same row. The totals, banking and terms blocks are only reached on the
                ' page where the loop finishes.
                If itemYPos > 950 Then
                    ev.HasMorePages = True
                    Return
                End If
                ev.Graphics.DrawString(drow.Cells(0).Value?.ToString(), fontNormal, Brushes.Black, startX + 5, itemYPos)
                ev.Graphics.DrawString(drow.Cells(1).Value?.ToString(), fontNormal, Brushes.Black, startX + 60, itemYPos)
                ' An empty or unreadable Price prints as 0.00, and so does an empty Total (CDec(Nothing) is 0).
                Dim price As Decimal = 0
                Decimal.TryParse(drow.Cells(2).Value?.ToString(), price)
                ev.Graphics.DrawString(price.ToString("N2"), fontNormal, Brushes.Black, startX + 500, itemYPos) ' Adjusted from 600
                ev.Graphics.DrawString(CDec(drow.Cells(3).Value).ToString("N2"), fontNormal, Brushes.Black, 800, itemYPos, rightAlign)
                itemYPos += 25
                'Item line separators
                ev.Graphics.DrawLine(Pens.LightGray, startX, itemYPos - 2, 800, itemYPos - 2)
            End If
            mRow += 1
        End While

        ' --- Totals & Banking Block ---
        ' After items on this page, blocks that would run past the footer at y=1060 go whole to the next page.
        Dim bankingLineCount As Integer = If(u.CompanyBankingInfo, "").Split(New String() {"\n", vbCrLf}, StringSplitOptions.None).Length
        If itemYPos > tableTopY + 30 AndAlso itemYPos + 165 + 18 * bankingLineCount + ev.Graphics.MeasureString(u.InvoiceTsCs, fontSmall).Height > 1060 Then
            ev.HasMorePages = True
            Return
        End If
        itemYPos += 20
        ' Grand Total Block
        ev.Graphics.FillRectangle(accentBrush, 550, itemYPos, 250, 30)
        ' This prints the label's text, so the total shown is whatever CalculateGrandTotal last
        ' set.
        ev.Graphics.DrawString(lblGrandTotal.Text, fontHeader, Brushes.Black, 800, itemYPos + 5, rightAlign)

        ' Banking Block (Aligned with Date/To/From)
        itemYPos += 60
        ev.Graphics.DrawString("BANKING DETAILS", fontBold, Brushes.Black, startX, itemYPos)
        Dim bankingDetailsText As String = If(u.CompanyBankingInfo, "")
        ' "\n" here is the two characters backslash and n, since VB strings have no escapes.
        ' Banking text that uses literal \n markers and text that uses CRLF breaks both come out
        ' as separate lines.
        Dim bankingLines() As String = bankingDetailsText.Split(New String() {"\n", vbCrLf}, StringSplitOptions.None)

        ' Print each line of banking details dynamically with reduced spacing
        Dim bankYPos As Integer = itemYPos + 25
        For Each line As String In bankingLines
            ev.Graphics.DrawString(line, fontNormal, Brushes.Black, startX, bankYPos)
            bankYPos += 18 ' Slightly reduced line height for compactness
        Next

        ' --- Footer Note ---
        Dim termsY As Integer = bankYPos + 40

        ' 1. Thank You Note (Big Bold)
        ev.Graphics.DrawString("THANK YOU FOR YOUR BUSINESS", fontBold, Brushes.Black, startX, termsY)

        ' 2. Terms (Pulled from cloud settings now)
        ev.Graphics.DrawString(u.InvoiceTsCs, fontSmall, Brushes.Black, startX, termsY + 20)

        ' 3. Footer Branding
        ev.Graphics.DrawString("© WeldeRix | 2025", fontSmall, Brushes.Gray, 425, 1060, centerAlign)

        accentBrush.Dispose()
    End Sub
    ' This Async function performs the WAIT for you
    Private Async Function GenerateInvoiceFile(savePath As String) As Task
        Try
            ' Awaiting the download first means cachedLogo is either the downloaded image or
            ' Nothing before the first page is drawn. A failed download only leaves the logo out.
            If logoDownloadTask IsNot Nothing Then
                Await logoDownloadTask
            End If

            ' We use a temporary variable for 'u' to avoid cloud overwrites
            Dim u As UserInfo = LoginForm1.currentLoggedInUser
            ' mRow is the print cursor shared by every PrintPage call of one job. It must start at
            ' 0 here, or a second export would begin after the rows the previous one printed and
            ' show an empty table.
            mRow = 0

            Dim pd As New System.Drawing.Printing.PrintDocument()
            ' The lambda captures u, so every page of this job uses the same user object even if a
            ' sync replaces LoginForm1.currentLoggedInUser mid-print.
            AddHandler pd.PrintPage, Sub(s, ev) PrintPageHandler(s, ev, u)

            ' Printing to "Microsoft Print to PDF" with PrintToFile and PrintFileName set writes
            ' the PDF to savePath instead of prompting for a file name.
            pd.PrinterSettings.PrinterName = "Microsoft Print to PDF"
            pd.PrinterSettings.PrintToFile = True
            pd.PrinterSettings.PrintFileName = savePath

            ' This triggers the drawing
            pd.Print()
        Catch ex As Exception
            ' Rethrown so the calling button's Catch shows the message.
            Throw ex ' Pass the error back to the calling button
        End Try
    End Function
End Class
