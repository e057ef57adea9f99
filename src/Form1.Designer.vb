<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.btnSave = New System.Windows.Forms.Button()
        Me.txtInvoiceNum = New System.Windows.Forms.TextBox()
        Me.txtClient = New System.Windows.Forms.TextBox()
        Me.dgvInvoices = New System.Windows.Forms.DataGridView()
        Me.btnExportPDF = New System.Windows.Forms.Button()
        Me.btnClear = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LogoutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RNWeldeRixToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContactWeldeRixToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.dgvInvoiceItems = New System.Windows.Forms.DataGridView()
        Me.lblGrandTotal = New System.Windows.Forms.Label()
        Me.AttLabel = New System.Windows.Forms.Label()
        Me.txtAttention = New System.Windows.Forms.TextBox()
        Me.txtAttEmail = New System.Windows.Forms.TextBox()
        Me.AttLabelEmail = New System.Windows.Forms.Label()
        Me.txtAmount = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtDescription = New System.Windows.Forms.TextBox()
        Me.cboxEditInvNo = New System.Windows.Forms.CheckBox()
        Me.AttLabelMobile = New System.Windows.Forms.Label()
        Me.txtAttMobile = New System.Windows.Forms.TextBox()
        Me.refreshTimer = New System.Windows.Forms.Timer(Me.components)
        Me.btnEmailInvoice = New System.Windows.Forms.Button()
        Me.txtSearchInvoices = New System.Windows.Forms.TextBox()
        Me.QuickStartGuideToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        CType(Me.dgvInvoices, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuStrip1.SuspendLayout()
        CType(Me.dgvInvoiceItems, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSave.Location = New System.Drawing.Point(7, 456)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(81, 23)
        Me.btnSave.TabIndex = 7
        Me.btnSave.Text = "Save"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'txtInvoiceNum
        '
        Me.txtInvoiceNum.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtInvoiceNum.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtInvoiceNum.Location = New System.Drawing.Point(314, 121)
        Me.txtInvoiceNum.Name = "txtInvoiceNum"
        Me.txtInvoiceNum.Size = New System.Drawing.Size(111, 20)
        Me.txtInvoiceNum.TabIndex = 6
        '
        'txtClient
        '
        Me.txtClient.Location = New System.Drawing.Point(7, 40)
        Me.txtClient.Name = "txtClient"
        Me.txtClient.Size = New System.Drawing.Size(184, 20)
        Me.txtClient.TabIndex = 1
        '
        'dgvInvoices
        '
        Me.dgvInvoices.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvInvoices.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvInvoices.Location = New System.Drawing.Point(431, 27)
        Me.dgvInvoices.Name = "dgvInvoices"
        Me.dgvInvoices.Size = New System.Drawing.Size(369, 466)
        Me.dgvInvoices.TabIndex = 12
        '
        'btnExportPDF
        '
        Me.btnExportPDF.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnExportPDF.Location = New System.Drawing.Point(91, 456)
        Me.btnExportPDF.Name = "btnExportPDF"
        Me.btnExportPDF.Size = New System.Drawing.Size(81, 23)
        Me.btnExportPDF.TabIndex = 8
        Me.btnExportPDF.Text = "Export to PDF"
        Me.btnExportPDF.UseVisualStyleBackColor = True
        '
        'btnClear
        '
        Me.btnClear.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnClear.Location = New System.Drawing.Point(346, 456)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(81, 23)
        Me.btnClear.TabIndex = 10
        Me.btnClear.Text = "Clear Invoice"
        Me.btnClear.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(340, 105)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(85, 13)
        Me.Label1.TabIndex = 14
        Me.Label1.Text = "Invoice Number:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(4, 24)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(36, 13)
        Me.Label3.TabIndex = 16
        Me.Label3.Text = "Client:"
        '
        'btnDelete
        '
        Me.btnDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnDelete.Location = New System.Drawing.Point(261, 456)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(81, 23)
        Me.btnDelete.TabIndex = 9
        Me.btnDelete.Text = "Delete Entry"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.HelpToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(800, 24)
        Me.MenuStrip1.TabIndex = 20
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LogoutToolStripMenuItem, Me.ExitToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(37, 20)
        Me.FileToolStripMenuItem.Text = "File"
        '
        'LogoutToolStripMenuItem
        '
        Me.LogoutToolStripMenuItem.Enabled = False
        Me.LogoutToolStripMenuItem.Name = "LogoutToolStripMenuItem"
        Me.LogoutToolStripMenuItem.Size = New System.Drawing.Size(112, 22)
        Me.LogoutToolStripMenuItem.Text = "Logout"
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(112, 22)
        Me.ExitToolStripMenuItem.Text = "Exit"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.QuickStartGuideToolStripMenuItem, Me.RNWeldeRixToolStripMenuItem, Me.ContactWeldeRixToolStripMenuItem})
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.HelpToolStripMenuItem.Text = "Help"
        '
        'RNWeldeRixToolStripMenuItem
        '
        Me.RNWeldeRixToolStripMenuItem.Name = "RNWeldeRixToolStripMenuItem"
        Me.RNWeldeRixToolStripMenuItem.Size = New System.Drawing.Size(183, 22)
        Me.RNWeldeRixToolStripMenuItem.Text = "Change log"
        '
        'ContactWeldeRixToolStripMenuItem
        '
        Me.ContactWeldeRixToolStripMenuItem.Name = "ContactWeldeRixToolStripMenuItem"
        Me.ContactWeldeRixToolStripMenuItem.Size = New System.Drawing.Size(183, 22)
        Me.ContactWeldeRixToolStripMenuItem.Text = "Contact WeldeRix"
        '
        'dgvInvoiceItems
        '
        Me.dgvInvoiceItems.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.dgvInvoiceItems.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.ColumnHeader
        Me.dgvInvoiceItems.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvInvoiceItems.Location = New System.Drawing.Point(7, 146)
        Me.dgvInvoiceItems.Name = "dgvInvoiceItems"
        Me.dgvInvoiceItems.Size = New System.Drawing.Size(420, 291)
        Me.dgvInvoiceItems.TabIndex = 11
        '
        'lblGrandTotal
        '
        Me.lblGrandTotal.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblGrandTotal.AutoSize = True
        Me.lblGrandTotal.Location = New System.Drawing.Point(4, 440)
        Me.lblGrandTotal.Name = "lblGrandTotal"
        Me.lblGrandTotal.Size = New System.Drawing.Size(98, 13)
        Me.lblGrandTotal.TabIndex = 22
        Me.lblGrandTotal.Text = "Grand Total: R0.00"
        '
        'AttLabel
        '
        Me.AttLabel.AutoSize = True
        Me.AttLabel.Location = New System.Drawing.Point(197, 24)
        Me.AttLabel.Name = "AttLabel"
        Me.AttLabel.Size = New System.Drawing.Size(47, 13)
        Me.AttLabel.TabIndex = 24
        Me.AttLabel.Text = "Contact:"
        '
        'txtAttention
        '
        Me.txtAttention.Location = New System.Drawing.Point(199, 40)
        Me.txtAttention.Name = "txtAttention"
        Me.txtAttention.Size = New System.Drawing.Size(185, 20)
        Me.txtAttention.TabIndex = 2
        '
        'txtAttEmail
        '
        Me.txtAttEmail.Location = New System.Drawing.Point(7, 79)
        Me.txtAttEmail.Name = "txtAttEmail"
        Me.txtAttEmail.Size = New System.Drawing.Size(184, 20)
        Me.txtAttEmail.TabIndex = 3
        '
        'AttLabelEmail
        '
        Me.AttLabelEmail.AutoSize = True
        Me.AttLabelEmail.Location = New System.Drawing.Point(4, 63)
        Me.AttLabelEmail.Name = "AttLabelEmail"
        Me.AttLabelEmail.Size = New System.Drawing.Size(35, 13)
        Me.AttLabelEmail.TabIndex = 27
        Me.AttLabelEmail.Text = "Email:"
        '
        'txtAmount
        '
        Me.txtAmount.Location = New System.Drawing.Point(265, 230)
        Me.txtAmount.Name = "txtAmount"
        Me.txtAmount.Size = New System.Drawing.Size(100, 20)
        Me.txtAmount.TabIndex = 3
        Me.txtAmount.Visible = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(262, 253)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(63, 13)
        Me.Label2.TabIndex = 15
        Me.Label2.Text = "Description:"
        Me.Label2.Visible = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(262, 214)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(46, 13)
        Me.Label4.TabIndex = 17
        Me.Label4.Text = "Amount:"
        Me.Label4.Visible = False
        '
        'txtDescription
        '
        Me.txtDescription.Location = New System.Drawing.Point(265, 269)
        Me.txtDescription.Multiline = True
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.Size = New System.Drawing.Size(100, 140)
        Me.txtDescription.TabIndex = 4
        Me.txtDescription.Visible = False
        '
        'cboxEditInvNo
        '
        Me.cboxEditInvNo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cboxEditInvNo.AutoSize = True
        Me.cboxEditInvNo.Location = New System.Drawing.Point(209, 123)
        Me.cboxEditInvNo.Name = "cboxEditInvNo"
        Me.cboxEditInvNo.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.cboxEditInvNo.Size = New System.Drawing.Size(99, 17)
        Me.cboxEditInvNo.TabIndex = 5
        Me.cboxEditInvNo.Text = "Edit Invoice No"
        Me.cboxEditInvNo.UseVisualStyleBackColor = True
        '
        'AttLabelMobile
        '
        Me.AttLabelMobile.AutoSize = True
        Me.AttLabelMobile.Location = New System.Drawing.Point(196, 63)
        Me.AttLabelMobile.Name = "AttLabelMobile"
        Me.AttLabelMobile.Size = New System.Drawing.Size(41, 13)
        Me.AttLabelMobile.TabIndex = 30
        Me.AttLabelMobile.Text = "Mobile:"
        '
        'txtAttMobile
        '
        Me.txtAttMobile.Location = New System.Drawing.Point(199, 79)
        Me.txtAttMobile.Name = "txtAttMobile"
        Me.txtAttMobile.Size = New System.Drawing.Size(184, 20)
        Me.txtAttMobile.TabIndex = 4
        '
        'refreshTimer
        '
        Me.refreshTimer.Enabled = True
        Me.refreshTimer.Interval = 10000
        '
        'btnEmailInvoice
        '
        Me.btnEmailInvoice.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnEmailInvoice.Location = New System.Drawing.Point(176, 456)
        Me.btnEmailInvoice.Name = "btnEmailInvoice"
        Me.btnEmailInvoice.Size = New System.Drawing.Size(81, 23)
        Me.btnEmailInvoice.TabIndex = 31
        Me.btnEmailInvoice.Text = "Email Invoice"
        Me.btnEmailInvoice.UseVisualStyleBackColor = True
        '
        'txtSearchInvoices
        '
        Me.txtSearchInvoices.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSearchInvoices.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSearchInvoices.ForeColor = System.Drawing.Color.Gray
        Me.txtSearchInvoices.Location = New System.Drawing.Point(431, 4)
        Me.txtSearchInvoices.Name = "txtSearchInvoices"
        Me.txtSearchInvoices.Size = New System.Drawing.Size(369, 20)
        Me.txtSearchInvoices.TabIndex = 32
        Me.txtSearchInvoices.Text = "Search by Client or Invoice #..."
        '
        'QuickStartGuideToolStripMenuItem
        '
        Me.QuickStartGuideToolStripMenuItem.Name = "QuickStartGuideToolStripMenuItem"
        Me.QuickStartGuideToolStripMenuItem.Size = New System.Drawing.Size(183, 22)
        Me.QuickStartGuideToolStripMenuItem.Text = "Quick Start Guide"
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(800, 491)
        Me.Controls.Add(Me.txtSearchInvoices)
        Me.Controls.Add(Me.btnEmailInvoice)
        Me.Controls.Add(Me.AttLabelMobile)
        Me.Controls.Add(Me.txtAttMobile)
        Me.Controls.Add(Me.cboxEditInvNo)
        Me.Controls.Add(Me.AttLabelEmail)
        Me.Controls.Add(Me.txtAttEmail)
        Me.Controls.Add(Me.txtAttention)
        Me.Controls.Add(Me.AttLabel)
        Me.Controls.Add(Me.lblGrandTotal)
        Me.Controls.Add(Me.dgvInvoiceItems)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.txtDescription)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnClear)
        Me.Controls.Add(Me.btnExportPDF)
        Me.Controls.Add(Me.dgvInvoices)
        Me.Controls.Add(Me.txtAmount)
        Me.Controls.Add(Me.txtClient)
        Me.Controls.Add(Me.txtInvoiceNum)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "WeldeRix"
        CType(Me.dgvInvoices, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        CType(Me.dgvInvoiceItems, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents btnSave As Button
    Friend WithEvents txtInvoiceNum As TextBox
    Friend WithEvents txtClient As TextBox
    Friend WithEvents dgvInvoices As DataGridView
    Friend WithEvents btnExportPDF As Button
    Friend WithEvents btnClear As Button
    Friend WithEvents Label1 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents btnDelete As Button
    Friend WithEvents MenuStrip1 As MenuStrip
    Friend WithEvents FileToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ExitToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents dgvInvoiceItems As DataGridView
    Friend WithEvents lblGrandTotal As Label
    Friend WithEvents AttLabel As Label
    Friend WithEvents txtAttention As TextBox
    Friend WithEvents txtAttEmail As TextBox
    Friend WithEvents AttLabelEmail As Label
    Friend WithEvents txtAmount As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents txtDescription As TextBox
    Friend WithEvents cboxEditInvNo As CheckBox
    Friend WithEvents AttLabelMobile As Label
    Friend WithEvents txtAttMobile As TextBox
    Friend WithEvents HelpToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents RNWeldeRixToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents LogoutToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents refreshTimer As Timer
    Friend WithEvents ContactWeldeRixToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents btnEmailInvoice As Button
    Friend WithEvents txtSearchInvoices As TextBox
    Friend WithEvents QuickStartGuideToolStripMenuItem As ToolStripMenuItem
End Class
