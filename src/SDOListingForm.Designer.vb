<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SDOListingForm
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
        Me.wbSDOListing = New System.Windows.Forms.WebBrowser()
        Me.cmForWebBrowser = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.AddSDOToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddSDOsInSectionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddAllSDOsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.AddSDOForNodeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddSDOsInSectionForNodeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddAllSDOsForNodeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.cbModules = New System.Windows.Forms.ComboBox()
        Me.btnOpen = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnEnable = New System.Windows.Forms.Button()
        Me.tbPassword = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.cbLoadFromNetwork = New System.Windows.Forms.CheckBox()
        Me.btnOpenExternal = New System.Windows.Forms.Button()
        Me.cmForWebBrowser.SuspendLayout()
        Me.SuspendLayout()
        '
        'wbSDOListing
        '
        Me.wbSDOListing.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.wbSDOListing.ContextMenuStrip = Me.cmForWebBrowser
        Me.wbSDOListing.IsWebBrowserContextMenuEnabled = False
        Me.wbSDOListing.Location = New System.Drawing.Point(-3, 95)
        Me.wbSDOListing.MinimumSize = New System.Drawing.Size(20, 20)
        Me.wbSDOListing.Name = "wbSDOListing"
        Me.wbSDOListing.Size = New System.Drawing.Size(611, 368)
        Me.wbSDOListing.TabIndex = 0
        Me.wbSDOListing.WebBrowserShortcutsEnabled = False
        '
        'cmForWebBrowser
        '
        Me.cmForWebBrowser.Enabled = False
        Me.cmForWebBrowser.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AddSDOToolStripMenuItem, Me.AddSDOsInSectionToolStripMenuItem, Me.AddAllSDOsToolStripMenuItem, Me.ToolStripSeparator1, Me.AddSDOForNodeToolStripMenuItem, Me.AddSDOsInSectionForNodeToolStripMenuItem, Me.AddAllSDOsForNodeToolStripMenuItem})
        Me.cmForWebBrowser.Name = "cmForWebBrowser"
        Me.cmForWebBrowser.Size = New System.Drawing.Size(242, 142)
        '
        'AddSDOToolStripMenuItem
        '
        Me.AddSDOToolStripMenuItem.Name = "AddSDOToolStripMenuItem"
        Me.AddSDOToolStripMenuItem.Size = New System.Drawing.Size(241, 22)
        Me.AddSDOToolStripMenuItem.Text = "Add SDO"
        '
        'AddSDOsInSectionToolStripMenuItem
        '
        Me.AddSDOsInSectionToolStripMenuItem.Name = "AddSDOsInSectionToolStripMenuItem"
        Me.AddSDOsInSectionToolStripMenuItem.Size = New System.Drawing.Size(241, 22)
        Me.AddSDOsInSectionToolStripMenuItem.Text = "Add SDOs in Section"
        '
        'AddAllSDOsToolStripMenuItem
        '
        Me.AddAllSDOsToolStripMenuItem.Name = "AddAllSDOsToolStripMenuItem"
        Me.AddAllSDOsToolStripMenuItem.Size = New System.Drawing.Size(241, 22)
        Me.AddAllSDOsToolStripMenuItem.Text = "Add All SDOs"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(238, 6)
        '
        'AddSDOForNodeToolStripMenuItem
        '
        Me.AddSDOForNodeToolStripMenuItem.Name = "AddSDOForNodeToolStripMenuItem"
        Me.AddSDOForNodeToolStripMenuItem.Size = New System.Drawing.Size(241, 22)
        Me.AddSDOForNodeToolStripMenuItem.Text = "Add SDO for Node..."
        '
        'AddSDOsInSectionForNodeToolStripMenuItem
        '
        Me.AddSDOsInSectionForNodeToolStripMenuItem.Name = "AddSDOsInSectionForNodeToolStripMenuItem"
        Me.AddSDOsInSectionForNodeToolStripMenuItem.Size = New System.Drawing.Size(241, 22)
        Me.AddSDOsInSectionForNodeToolStripMenuItem.Text = "Add SDOs in Section for Node..."
        '
        'AddAllSDOsForNodeToolStripMenuItem
        '
        Me.AddAllSDOsForNodeToolStripMenuItem.Name = "AddAllSDOsForNodeToolStripMenuItem"
        Me.AddAllSDOsForNodeToolStripMenuItem.Size = New System.Drawing.Size(241, 22)
        Me.AddAllSDOsForNodeToolStripMenuItem.Text = "Add All SDOs for Node..."
        '
        'cbModules
        '
        Me.cbModules.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbModules.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbModules.Enabled = False
        Me.cbModules.FormattingEnabled = True
        Me.cbModules.Location = New System.Drawing.Point(241, 20)
        Me.cbModules.Name = "cbModules"
        Me.cbModules.Size = New System.Drawing.Size(247, 21)
        Me.cbModules.TabIndex = 1
        '
        'btnOpen
        '
        Me.btnOpen.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOpen.Enabled = False
        Me.btnOpen.Location = New System.Drawing.Point(494, 20)
        Me.btnOpen.Name = "btnOpen"
        Me.btnOpen.Size = New System.Drawing.Size(105, 23)
        Me.btnOpen.TabIndex = 2
        Me.btnOpen.Text = "Open SDO Listing"
        Me.btnOpen.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(238, 5)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(75, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "CAN Modules:"
        '
        'btnEnable
        '
        Me.btnEnable.Location = New System.Drawing.Point(175, 20)
        Me.btnEnable.Name = "btnEnable"
        Me.btnEnable.Size = New System.Drawing.Size(60, 23)
        Me.btnEnable.TabIndex = 4
        Me.btnEnable.Text = "Enable"
        Me.btnEnable.UseVisualStyleBackColor = True
        '
        'tbPassword
        '
        Me.tbPassword.Location = New System.Drawing.Point(69, 22)
        Me.tbPassword.Name = "tbPassword"
        Me.tbPassword.Size = New System.Drawing.Size(100, 20)
        Me.tbPassword.TabIndex = 5
        Me.tbPassword.UseSystemPasswordChar = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(7, 25)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(56, 13)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Password:"
        '
        'lblStatus
        '
        Me.lblStatus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblStatus.Location = New System.Drawing.Point(7, 51)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(483, 38)
        Me.lblStatus.TabIndex = 7
        Me.lblStatus.Text = "Enter password to view SDO listings."
        '
        'cbLoadFromNetwork
        '
        Me.cbLoadFromNetwork.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbLoadFromNetwork.AutoSize = True
        Me.cbLoadFromNetwork.Location = New System.Drawing.Point(496, 4)
        Me.cbLoadFromNetwork.Name = "cbLoadFromNetwork"
        Me.cbLoadFromNetwork.Size = New System.Drawing.Size(114, 17)
        Me.cbLoadFromNetwork.TabIndex = 8
        Me.cbLoadFromNetwork.Text = "Load from network"
        Me.cbLoadFromNetwork.UseVisualStyleBackColor = True
        '
        'btnOpenExternal
        '
        Me.btnOpenExternal.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOpenExternal.Location = New System.Drawing.Point(494, 51)
        Me.btnOpenExternal.Name = "btnOpenExternal"
        Me.btnOpenExternal.Size = New System.Drawing.Size(105, 23)
        Me.btnOpenExternal.TabIndex = 9
        Me.btnOpenExternal.Text = "Open External"
        Me.btnOpenExternal.UseVisualStyleBackColor = True
        '
        'SDOListingForm
        '
        Me.AcceptButton = Me.btnEnable
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(611, 462)
        Me.Controls.Add(Me.btnOpenExternal)
        Me.Controls.Add(Me.tbPassword)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cbLoadFromNetwork)
        Me.Controls.Add(Me.btnEnable)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.wbSDOListing)
        Me.Controls.Add(Me.cbModules)
        Me.Controls.Add(Me.btnOpen)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(627, 200)
        Me.Name = "SDOListingForm"
        Me.ShowInTaskbar = False
        Me.Text = "SDO Listings"
        Me.cmForWebBrowser.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents wbSDOListing As System.Windows.Forms.WebBrowser
    Friend WithEvents cbModules As System.Windows.Forms.ComboBox
    Friend WithEvents btnOpen As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnEnable As System.Windows.Forms.Button
    Friend WithEvents tbPassword As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmForWebBrowser As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents AddSDOToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents cbLoadFromNetwork As System.Windows.Forms.CheckBox
    Friend WithEvents AddSDOsInSectionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddAllSDOsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnOpenExternal As System.Windows.Forms.Button
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AddSDOForNodeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddSDOsInSectionForNodeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddAllSDOsForNodeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
