<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PDOToolsForm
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
        Me.timerForRecentPDOs = New System.Windows.Forms.Timer(Me.components)
        Me.recentPDOGridView = New System.Windows.Forms.DataGridView()
        Me.Node = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PDONumber = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COBID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.lblTableDescr = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.tbNode = New System.Windows.Forms.TextBox()
        Me.tbPDONum = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.btnCOBIDFromNodeAndPDONum = New System.Windows.Forms.Button()
        Me.btnNodeAndPDONumberFromCOBID = New System.Windows.Forms.Button()
        Me.tbCOBID = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lblPDOReadNotEnabled = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.tbMode = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.btnReadConfiguration = New System.Windows.Forms.Button()
        Me.btnSendConfiguration = New System.Windows.Forms.Button()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.tbInhibitTime = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.btnSuggestCOBID = New System.Windows.Forms.Button()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.tbNodeConfigure = New System.Windows.Forms.TextBox()
        Me.tbCOBIDConfigure = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.tbPDONumberConfigure = New System.Windows.Forms.TextBox()
        CType(Me.recentPDOGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'timerForRecentPDOs
        '
        Me.timerForRecentPDOs.Interval = 5000
        '
        'recentPDOGridView
        '
        Me.recentPDOGridView.AllowUserToAddRows = False
        Me.recentPDOGridView.AllowUserToDeleteRows = False
        Me.recentPDOGridView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.recentPDOGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.recentPDOGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Node, Me.PDONumber, Me.COBID})
        Me.recentPDOGridView.Location = New System.Drawing.Point(12, 44)
        Me.recentPDOGridView.Name = "recentPDOGridView"
        Me.recentPDOGridView.ReadOnly = True
        Me.recentPDOGridView.RowHeadersVisible = False
        Me.recentPDOGridView.Size = New System.Drawing.Size(213, 408)
        Me.recentPDOGridView.TabIndex = 0
        '
        'Node
        '
        Me.Node.HeaderText = "Node ID"
        Me.Node.Name = "Node"
        Me.Node.ReadOnly = True
        Me.Node.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Node.ToolTipText = "Decimal"
        Me.Node.Width = 70
        '
        'PDONumber
        '
        Me.PDONumber.HeaderText = "PDO Number"
        Me.PDONumber.Name = "PDONumber"
        Me.PDONumber.ReadOnly = True
        Me.PDONumber.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.PDONumber.ToolTipText = "Hex"
        Me.PDONumber.Width = 70
        '
        'COBID
        '
        Me.COBID.HeaderText = "COBID"
        Me.COBID.Name = "COBID"
        Me.COBID.ReadOnly = True
        Me.COBID.ToolTipText = "Hex"
        Me.COBID.Width = 70
        '
        'lblTableDescr
        '
        Me.lblTableDescr.Location = New System.Drawing.Point(12, 9)
        Me.lblTableDescr.Name = "lblTableDescr"
        Me.lblTableDescr.Size = New System.Drawing.Size(213, 32)
        Me.lblTableDescr.TabIndex = 1
        Me.lblTableDescr.Text = "This list shows all PDOs found on the bus. It is refreshed every 5 seconds."
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(25, 24)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(80, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Node (Decimal)"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tbNode
        '
        Me.tbNode.Location = New System.Drawing.Point(111, 21)
        Me.tbNode.Name = "tbNode"
        Me.tbNode.Size = New System.Drawing.Size(50, 20)
        Me.tbNode.TabIndex = 3
        Me.tbNode.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tbPDONum
        '
        Me.tbPDONum.Location = New System.Drawing.Point(111, 47)
        Me.tbPDONum.Name = "tbPDONum"
        Me.tbPDONum.Size = New System.Drawing.Size(50, 20)
        Me.tbPDONum.TabIndex = 5
        Me.tbPDONum.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(7, 50)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(98, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "PDO Number (Hex)"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnCOBIDFromNodeAndPDONum
        '
        Me.btnCOBIDFromNodeAndPDONum.Location = New System.Drawing.Point(167, 22)
        Me.btnCOBIDFromNodeAndPDONum.Name = "btnCOBIDFromNodeAndPDONum"
        Me.btnCOBIDFromNodeAndPDONum.Size = New System.Drawing.Size(41, 21)
        Me.btnCOBIDFromNodeAndPDONum.TabIndex = 6
        Me.btnCOBIDFromNodeAndPDONum.Text = "--->"
        Me.btnCOBIDFromNodeAndPDONum.UseVisualStyleBackColor = True
        '
        'btnNodeAndPDONumberFromCOBID
        '
        Me.btnNodeAndPDONumberFromCOBID.Location = New System.Drawing.Point(167, 44)
        Me.btnNodeAndPDONumberFromCOBID.Name = "btnNodeAndPDONumberFromCOBID"
        Me.btnNodeAndPDONumberFromCOBID.Size = New System.Drawing.Size(41, 21)
        Me.btnNodeAndPDONumberFromCOBID.TabIndex = 7
        Me.btnNodeAndPDONumberFromCOBID.Text = "<---"
        Me.btnNodeAndPDONumberFromCOBID.UseVisualStyleBackColor = True
        '
        'tbCOBID
        '
        Me.tbCOBID.Location = New System.Drawing.Point(214, 34)
        Me.tbCOBID.Name = "tbCOBID"
        Me.tbCOBID.Size = New System.Drawing.Size(50, 20)
        Me.tbCOBID.TabIndex = 9
        Me.tbCOBID.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(270, 37)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(68, 13)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "COBID (Hex)"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.tbNode)
        Me.GroupBox1.Controls.Add(Me.tbCOBID)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.btnNodeAndPDONumberFromCOBID)
        Me.GroupBox1.Controls.Add(Me.tbPDONum)
        Me.GroupBox1.Controls.Add(Me.btnCOBIDFromNodeAndPDONum)
        Me.GroupBox1.Location = New System.Drawing.Point(231, 44)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(343, 80)
        Me.GroupBox1.TabIndex = 10
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "COBID Calculator"
        '
        'lblPDOReadNotEnabled
        '
        Me.lblPDOReadNotEnabled.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPDOReadNotEnabled.Location = New System.Drawing.Point(18, 88)
        Me.lblPDOReadNotEnabled.Name = "lblPDOReadNotEnabled"
        Me.lblPDOReadNotEnabled.Size = New System.Drawing.Size(200, 55)
        Me.lblPDOReadNotEnabled.TabIndex = 11
        Me.lblPDOReadNotEnabled.Text = PDO_READ_NOT_ENABLED
        Me.lblPDOReadNotEnabled.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.tbMode)
        Me.GroupBox2.Controls.Add(Me.Label15)
        Me.GroupBox2.Controls.Add(Me.Label14)
        Me.GroupBox2.Controls.Add(Me.Label13)
        Me.GroupBox2.Controls.Add(Me.Label12)
        Me.GroupBox2.Controls.Add(Me.btnReadConfiguration)
        Me.GroupBox2.Controls.Add(Me.btnSendConfiguration)
        Me.GroupBox2.Controls.Add(Me.Label11)
        Me.GroupBox2.Controls.Add(Me.tbInhibitTime)
        Me.GroupBox2.Controls.Add(Me.Label10)
        Me.GroupBox2.Controls.Add(Me.btnSuggestCOBID)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.Controls.Add(Me.tbNodeConfigure)
        Me.GroupBox2.Controls.Add(Me.tbCOBIDConfigure)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.tbPDONumberConfigure)
        Me.GroupBox2.Location = New System.Drawing.Point(231, 130)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(343, 319)
        Me.GroupBox2.TabIndex = 11
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Configure PDO"
        '
        'tbMode
        '
        Me.tbMode.Location = New System.Drawing.Point(111, 181)
        Me.tbMode.Name = "tbMode"
        Me.tbMode.Size = New System.Drawing.Size(50, 20)
        Me.tbMode.TabIndex = 23
        Me.tbMode.Text = "255"
        Me.tbMode.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(167, 181)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(170, 57)
        Me.Label15.TabIndex = 22
        Me.Label15.Text = "255 = asynchronous is the only mode used by BRIRIREX. For other values the PDO will be " & _
            "sent every Nth synch pulse."
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(71, 181)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(34, 13)
        Me.Label14.TabIndex = 21
        Me.Label14.Text = "Mode"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(164, 271)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(107, 41)
        Me.Label13.TabIndex = 19
        Me.Label13.Text = "Read configuration for Node and PDO Number"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(54, 271)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(107, 41)
        Me.Label12.TabIndex = 18
        Me.Label12.Text = "Configure PDO using the above parameters."
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnReadConfiguration
        '
        Me.btnReadConfiguration.Location = New System.Drawing.Point(170, 245)
        Me.btnReadConfiguration.Name = "btnReadConfiguration"
        Me.btnReadConfiguration.Size = New System.Drawing.Size(107, 23)
        Me.btnReadConfiguration.TabIndex = 17
        Me.btnReadConfiguration.Text = "Read Configuration"
        Me.btnReadConfiguration.UseVisualStyleBackColor = True
        '
        'btnSendConfiguration
        '
        Me.btnSendConfiguration.Location = New System.Drawing.Point(54, 245)
        Me.btnSendConfiguration.Name = "btnSendConfiguration"
        Me.btnSendConfiguration.Size = New System.Drawing.Size(107, 23)
        Me.btnSendConfiguration.TabIndex = 16
        Me.btnSendConfiguration.Text = "Send Configuration"
        Me.btnSendConfiguration.UseVisualStyleBackColor = True
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(167, 155)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(155, 13)
        Me.Label11.TabIndex = 15
        Me.Label11.Text = "Normally zero. Unit is 100 usec."
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tbInhibitTime
        '
        Me.tbInhibitTime.Location = New System.Drawing.Point(111, 152)
        Me.tbInhibitTime.Name = "tbInhibitTime"
        Me.tbInhibitTime.Size = New System.Drawing.Size(50, 20)
        Me.tbInhibitTime.TabIndex = 14
        Me.tbInhibitTime.Text = "0"
        Me.tbInhibitTime.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(48, 155)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(57, 13)
        Me.Label10.TabIndex = 13
        Me.Label10.Text = "Inhibit time"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnSuggestCOBID
        '
        Me.btnSuggestCOBID.Location = New System.Drawing.Point(167, 125)
        Me.btnSuggestCOBID.Name = "btnSuggestCOBID"
        Me.btnSuggestCOBID.Size = New System.Drawing.Size(57, 21)
        Me.btnSuggestCOBID.TabIndex = 10
        Me.btnSuggestCOBID.Text = "Suggest"
        Me.btnSuggestCOBID.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(6, 39)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(331, 31)
        Me.Label8.TabIndex = 12
        Me.Label8.Text = "Configuring PDOs on a running system may cause system malfunction. Use this featu" & _
            "re carefully!"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.Color.Red
        Me.Label9.Location = New System.Drawing.Point(6, 23)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(71, 13)
        Me.Label9.TabIndex = 11
        Me.Label9.Text = "WARNING:"
        '
        'tbNodeConfigure
        '
        Me.tbNodeConfigure.Location = New System.Drawing.Point(111, 74)
        Me.tbNodeConfigure.Name = "tbNodeConfigure"
        Me.tbNodeConfigure.Size = New System.Drawing.Size(50, 20)
        Me.tbNodeConfigure.TabIndex = 3
        Me.tbNodeConfigure.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tbCOBIDConfigure
        '
        Me.tbCOBIDConfigure.Location = New System.Drawing.Point(111, 126)
        Me.tbCOBIDConfigure.Name = "tbCOBIDConfigure"
        Me.tbCOBIDConfigure.Size = New System.Drawing.Size(50, 20)
        Me.tbCOBIDConfigure.TabIndex = 9
        Me.tbCOBIDConfigure.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(25, 77)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(80, 13)
        Me.Label5.TabIndex = 2
        Me.Label5.Text = "Node (Decimal)"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(37, 129)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(68, 13)
        Me.Label6.TabIndex = 8
        Me.Label6.Text = "COBID (Hex)"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(7, 103)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(98, 13)
        Me.Label7.TabIndex = 4
        Me.Label7.Text = "PDO Number (Hex)"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tbPDONumberConfigure
        '
        Me.tbPDONumberConfigure.Location = New System.Drawing.Point(111, 100)
        Me.tbPDONumberConfigure.Name = "tbPDONumberConfigure"
        Me.tbPDONumberConfigure.Size = New System.Drawing.Size(50, 20)
        Me.tbPDONumberConfigure.TabIndex = 5
        Me.tbPDONumberConfigure.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'PDOToolsForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(581, 464)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.lblPDOReadNotEnabled)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.lblTableDescr)
        Me.Controls.Add(Me.recentPDOGridView)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(597, 1000)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(597, 498)
        Me.Name = "PDOToolsForm"
        Me.ShowInTaskbar = False
        Me.Text = "PDO Tools"
        CType(Me.recentPDOGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents timerForRecentPDOs As System.Windows.Forms.Timer
    Friend WithEvents recentPDOGridView As System.Windows.Forms.DataGridView
    Friend WithEvents lblTableDescr As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents tbNode As System.Windows.Forms.TextBox
    Friend WithEvents tbPDONum As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnCOBIDFromNodeAndPDONum As System.Windows.Forms.Button
    Friend WithEvents btnNodeAndPDONumberFromCOBID As System.Windows.Forms.Button
    Friend WithEvents tbCOBID As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Node As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PDONumber As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COBID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lblPDOReadNotEnabled As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents btnSuggestCOBID As System.Windows.Forms.Button
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents tbNodeConfigure As System.Windows.Forms.TextBox
    Friend WithEvents tbCOBIDConfigure As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents tbPDONumberConfigure As System.Windows.Forms.TextBox
    Friend WithEvents btnReadConfiguration As System.Windows.Forms.Button
    Friend WithEvents btnSendConfiguration As System.Windows.Forms.Button
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents tbInhibitTime As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents tbMode As System.Windows.Forms.TextBox
End Class
