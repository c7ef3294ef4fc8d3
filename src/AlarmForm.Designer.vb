<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AlarmForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AlarmForm))
        Me.dgvEmcy = New System.Windows.Forms.DataGridView
        Me.lblFIFONode = New System.Windows.Forms.Label
        Me.btnGetAlarmsFromFIFO = New System.Windows.Forms.Button
        Me.tbNode = New System.Windows.Forms.TextBox
        Me.btnClear = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtFilter = New System.Windows.Forms.TextBox
        Me.cbFilter = New System.Windows.Forms.ComboBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.rbU32 = New System.Windows.Forms.RadioButton
        Me.rbFloat = New System.Windows.Forms.RadioButton
        Me.Label4 = New System.Windows.Forms.Label
        Me.tbForceParameter = New System.Windows.Forms.TextBox
        Me.btnForceAlarm = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.tbForceNode = New System.Windows.Forms.TextBox
        Me.tbForceAlarmNumber = New System.Windows.Forms.TextBox
        CType(Me.dgvEmcy, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'dgvEmcy
        '
        Me.dgvEmcy.AllowUserToAddRows = False
        Me.dgvEmcy.AllowUserToDeleteRows = False
        Me.dgvEmcy.AllowUserToResizeRows = False
        Me.dgvEmcy.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.dgvEmcy.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvEmcy.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvEmcy.Location = New System.Drawing.Point(0, 104)
        Me.dgvEmcy.Name = "dgvEmcy"
        Me.dgvEmcy.ReadOnly = True
        Me.dgvEmcy.Size = New System.Drawing.Size(639, 278)
        Me.dgvEmcy.TabIndex = 1
        '
        'lblFIFONode
        '
        Me.lblFIFONode.AutoSize = True
        Me.lblFIFONode.Location = New System.Drawing.Point(12, 75)
        Me.lblFIFONode.Name = "lblFIFONode"
        Me.lblFIFONode.Size = New System.Drawing.Size(36, 13)
        Me.lblFIFONode.TabIndex = 7
        Me.lblFIFONode.Text = "Node:"
        Me.lblFIFONode.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'btnGetAlarmsFromFIFO
        '
        Me.btnGetAlarmsFromFIFO.Location = New System.Drawing.Point(96, 70)
        Me.btnGetAlarmsFromFIFO.Name = "btnGetAlarmsFromFIFO"
        Me.btnGetAlarmsFromFIFO.Size = New System.Drawing.Size(154, 23)
        Me.btnGetAlarmsFromFIFO.TabIndex = 5
        Me.btnGetAlarmsFromFIFO.Text = "Read and Remove Alarms"
        Me.btnGetAlarmsFromFIFO.UseVisualStyleBackColor = True
        '
        'tbNode
        '
        Me.tbNode.Location = New System.Drawing.Point(54, 72)
        Me.tbNode.Name = "tbNode"
        Me.tbNode.Size = New System.Drawing.Size(36, 20)
        Me.tbNode.TabIndex = 6
        Me.tbNode.Text = "3"
        '
        'btnClear
        '
        Me.btnClear.Location = New System.Drawing.Point(546, 70)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(88, 23)
        Me.btnClear.TabIndex = 8
        Me.btnClear.Text = "Clear Alarm List"
        Me.btnClear.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(394, 59)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = resources.GetString("Label1.Text")
        '
        'txtFilter
        '
        Me.txtFilter.Location = New System.Drawing.Point(91, 19)
        Me.txtFilter.Name = "txtFilter"
        Me.txtFilter.Size = New System.Drawing.Size(124, 20)
        Me.txtFilter.TabIndex = 10
        '
        'cbFilter
        '
        Me.cbFilter.FormattingEnabled = True
        Me.cbFilter.Items.AddRange(New Object() {"Error String", "Node"})
        Me.cbFilter.Location = New System.Drawing.Point(6, 19)
        Me.cbFilter.Name = "cbFilter"
        Me.cbFilter.Size = New System.Drawing.Size(79, 21)
        Me.cbFilter.TabIndex = 12
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cbFilter)
        Me.GroupBox1.Controls.Add(Me.txtFilter)
        Me.GroupBox1.Location = New System.Drawing.Point(412, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(222, 51)
        Me.GroupBox1.TabIndex = 13
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Filter Alarm List"
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.rbU32)
        Me.GroupBox2.Controls.Add(Me.rbFloat)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.tbForceParameter)
        Me.GroupBox2.Controls.Add(Me.btnForceAlarm)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.tbForceNode)
        Me.GroupBox2.Controls.Add(Me.tbForceAlarmNumber)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 388)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(433, 66)
        Me.GroupBox2.TabIndex = 14
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Force Alarm (Advanced)"
        '
        'rbU32
        '
        Me.rbU32.AutoSize = True
        Me.rbU32.Location = New System.Drawing.Point(243, 38)
        Me.rbU32.Name = "rbU32"
        Me.rbU32.Size = New System.Drawing.Size(85, 17)
        Me.rbU32.TabIndex = 21
        Me.rbU32.TabStop = True
        Me.rbU32.Text = "Unsigned-32"
        Me.rbU32.UseVisualStyleBackColor = True
        '
        'rbFloat
        '
        Me.rbFloat.AutoSize = True
        Me.rbFloat.Checked = True
        Me.rbFloat.Location = New System.Drawing.Point(243, 21)
        Me.rbFloat.Name = "rbFloat"
        Me.rbFloat.Size = New System.Drawing.Size(63, 17)
        Me.rbFloat.TabIndex = 20
        Me.rbFloat.TabStop = True
        Me.rbFloat.Text = "Float-32"
        Me.rbFloat.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(150, 21)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(87, 13)
        Me.Label4.TabIndex = 19
        Me.Label4.Text = "Alarm Parameter:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'tbForceParameter
        '
        Me.tbForceParameter.Location = New System.Drawing.Point(153, 37)
        Me.tbForceParameter.Name = "tbForceParameter"
        Me.tbForceParameter.Size = New System.Drawing.Size(84, 20)
        Me.tbForceParameter.TabIndex = 18
        '
        'btnForceAlarm
        '
        Me.btnForceAlarm.Location = New System.Drawing.Point(334, 24)
        Me.btnForceAlarm.Name = "btnForceAlarm"
        Me.btnForceAlarm.Size = New System.Drawing.Size(88, 23)
        Me.btnForceAlarm.TabIndex = 15
        Me.btnForceAlarm.Text = "Force Alarm"
        Me.btnForceAlarm.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(63, 21)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(76, 13)
        Me.Label3.TabIndex = 17
        Me.Label3.Text = "Alarm Number:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(3, 21)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(36, 13)
        Me.Label2.TabIndex = 16
        Me.Label2.Text = "Node:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'tbForceNode
        '
        Me.tbForceNode.Location = New System.Drawing.Point(6, 37)
        Me.tbForceNode.Name = "tbForceNode"
        Me.tbForceNode.Size = New System.Drawing.Size(36, 20)
        Me.tbForceNode.TabIndex = 15
        '
        'tbForceAlarmNumber
        '
        Me.tbForceAlarmNumber.Location = New System.Drawing.Point(66, 37)
        Me.tbForceAlarmNumber.Name = "tbForceAlarmNumber"
        Me.tbForceAlarmNumber.Size = New System.Drawing.Size(36, 20)
        Me.tbForceAlarmNumber.TabIndex = 10
        '
        'AlarmForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(639, 466)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnClear)
        Me.Controls.Add(Me.lblFIFONode)
        Me.Controls.Add(Me.btnGetAlarmsFromFIFO)
        Me.Controls.Add(Me.tbNode)
        Me.Controls.Add(Me.dgvEmcy)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(655, 280)
        Me.Name = "AlarmForm"
        Me.ShowInTaskbar = False
        Me.Text = "Alarms"
        CType(Me.dgvEmcy, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents dgvEmcy As System.Windows.Forms.DataGridView
    Friend WithEvents lblFIFONode As System.Windows.Forms.Label
    Friend WithEvents btnGetAlarmsFromFIFO As System.Windows.Forms.Button
    Friend WithEvents tbNode As System.Windows.Forms.TextBox
    Friend WithEvents btnClear As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtFilter As System.Windows.Forms.TextBox
    Friend WithEvents cbFilter As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents btnForceAlarm As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents tbForceNode As System.Windows.Forms.TextBox
    Friend WithEvents tbForceAlarmNumber As System.Windows.Forms.TextBox
    Friend WithEvents rbU32 As System.Windows.Forms.RadioButton
    Friend WithEvents rbFloat As System.Windows.Forms.RadioButton
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents tbForceParameter As System.Windows.Forms.TextBox

End Class
