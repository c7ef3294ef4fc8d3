<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FindStringForm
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
        Me.btnFindNext = New System.Windows.Forms.Button()
        Me.tbStringToFind = New System.Windows.Forms.TextBox()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cbDescription = New System.Windows.Forms.CheckBox()
        Me.grpColumns = New System.Windows.Forms.GroupBox()
        Me.btnClearAll = New System.Windows.Forms.Button()
        Me.cbSDOSubIdx = New System.Windows.Forms.CheckBox()
        Me.btnSetAll = New System.Windows.Forms.Button()
        Me.cbSDOIdx = New System.Windows.Forms.CheckBox()
        Me.cbNode = New System.Windows.Forms.CheckBox()
        Me.cbWriteStatus = New System.Windows.Forms.CheckBox()
        Me.cbWriteData = New System.Windows.Forms.CheckBox()
        Me.cbReadStatus = New System.Windows.Forms.CheckBox()
        Me.cbReadData = New System.Windows.Forms.CheckBox()
        Me.grpColumns.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnFindNext
        '
        Me.btnFindNext.Location = New System.Drawing.Point(258, 20)
        Me.btnFindNext.Name = "btnFindNext"
        Me.btnFindNext.Size = New System.Drawing.Size(75, 23)
        Me.btnFindNext.TabIndex = 0
        Me.btnFindNext.Text = "Find Next"
        Me.btnFindNext.UseVisualStyleBackColor = True
        '
        'tbStringToFind
        '
        Me.tbStringToFind.Location = New System.Drawing.Point(86, 22)
        Me.tbStringToFind.Name = "tbStringToFind"
        Me.tbStringToFind.Size = New System.Drawing.Size(166, 20)
        Me.tbStringToFind.TabIndex = 1
        '
        'lblStatus
        '
        Me.lblStatus.AutoSize = True
        Me.lblStatus.Location = New System.Drawing.Point(12, 195)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(37, 13)
        Me.lblStatus.TabIndex = 2
        Me.lblStatus.Text = "Status"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 25)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(68, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Search Text:"
        '
        'cbDescription
        '
        Me.cbDescription.AutoSize = True
        Me.cbDescription.Checked = True
        Me.cbDescription.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbDescription.Location = New System.Drawing.Point(16, 31)
        Me.cbDescription.Name = "cbDescription"
        Me.cbDescription.Size = New System.Drawing.Size(79, 17)
        Me.cbDescription.TabIndex = 4
        Me.cbDescription.Tag = ""
        Me.cbDescription.Text = "Description"
        Me.cbDescription.UseVisualStyleBackColor = True
        '
        'grpColumns
        '
        Me.grpColumns.Controls.Add(Me.btnClearAll)
        Me.grpColumns.Controls.Add(Me.cbSDOSubIdx)
        Me.grpColumns.Controls.Add(Me.btnSetAll)
        Me.grpColumns.Controls.Add(Me.cbSDOIdx)
        Me.grpColumns.Controls.Add(Me.cbNode)
        Me.grpColumns.Controls.Add(Me.cbWriteStatus)
        Me.grpColumns.Controls.Add(Me.cbWriteData)
        Me.grpColumns.Controls.Add(Me.cbReadStatus)
        Me.grpColumns.Controls.Add(Me.cbReadData)
        Me.grpColumns.Controls.Add(Me.cbDescription)
        Me.grpColumns.Location = New System.Drawing.Point(15, 57)
        Me.grpColumns.Name = "grpColumns"
        Me.grpColumns.Size = New System.Drawing.Size(318, 125)
        Me.grpColumns.TabIndex = 5
        Me.grpColumns.TabStop = False
        Me.grpColumns.Text = "Search Columns"
        '
        'btnClearAll
        '
        Me.btnClearAll.Location = New System.Drawing.Point(243, 59)
        Me.btnClearAll.Name = "btnClearAll"
        Me.btnClearAll.Size = New System.Drawing.Size(61, 22)
        Me.btnClearAll.TabIndex = 7
        Me.btnClearAll.Text = "Clear All"
        Me.btnClearAll.UseVisualStyleBackColor = True
        '
        'cbSDOSubIdx
        '
        Me.cbSDOSubIdx.AutoSize = True
        Me.cbSDOSubIdx.Location = New System.Drawing.Point(16, 100)
        Me.cbSDOSubIdx.Name = "cbSDOSubIdx"
        Me.cbSDOSubIdx.Size = New System.Drawing.Size(84, 17)
        Me.cbSDOSubIdx.TabIndex = 11
        Me.cbSDOSubIdx.Text = "SDO Subidx"
        Me.cbSDOSubIdx.UseVisualStyleBackColor = True
        '
        'btnSetAll
        '
        Me.btnSetAll.Location = New System.Drawing.Point(243, 31)
        Me.btnSetAll.Name = "btnSetAll"
        Me.btnSetAll.Size = New System.Drawing.Size(61, 22)
        Me.btnSetAll.TabIndex = 6
        Me.btnSetAll.Text = "Set All"
        Me.btnSetAll.UseVisualStyleBackColor = True
        '
        'cbSDOIdx
        '
        Me.cbSDOIdx.AutoSize = True
        Me.cbSDOIdx.Location = New System.Drawing.Point(16, 77)
        Me.cbSDOIdx.Name = "cbSDOIdx"
        Me.cbSDOIdx.Size = New System.Drawing.Size(119, 17)
        Me.cbSDOIdx.TabIndex = 10
        Me.cbSDOIdx.Text = "SDO Idx/PDO Num"
        Me.cbSDOIdx.UseVisualStyleBackColor = True
        '
        'cbNode
        '
        Me.cbNode.AutoSize = True
        Me.cbNode.Location = New System.Drawing.Point(16, 54)
        Me.cbNode.Name = "cbNode"
        Me.cbNode.Size = New System.Drawing.Size(52, 17)
        Me.cbNode.TabIndex = 9
        Me.cbNode.Text = "Node"
        Me.cbNode.UseVisualStyleBackColor = True
        '
        'cbWriteStatus
        '
        Me.cbWriteStatus.AutoSize = True
        Me.cbWriteStatus.Location = New System.Drawing.Point(141, 100)
        Me.cbWriteStatus.Name = "cbWriteStatus"
        Me.cbWriteStatus.Size = New System.Drawing.Size(84, 17)
        Me.cbWriteStatus.TabIndex = 8
        Me.cbWriteStatus.Text = "Write Status"
        Me.cbWriteStatus.UseVisualStyleBackColor = True
        '
        'cbWriteData
        '
        Me.cbWriteData.AutoSize = True
        Me.cbWriteData.Location = New System.Drawing.Point(141, 77)
        Me.cbWriteData.Name = "cbWriteData"
        Me.cbWriteData.Size = New System.Drawing.Size(77, 17)
        Me.cbWriteData.TabIndex = 7
        Me.cbWriteData.Text = "Write Data"
        Me.cbWriteData.UseVisualStyleBackColor = True
        '
        'cbReadStatus
        '
        Me.cbReadStatus.AutoSize = True
        Me.cbReadStatus.Location = New System.Drawing.Point(140, 54)
        Me.cbReadStatus.Name = "cbReadStatus"
        Me.cbReadStatus.Size = New System.Drawing.Size(85, 17)
        Me.cbReadStatus.TabIndex = 6
        Me.cbReadStatus.Text = "Read Status"
        Me.cbReadStatus.UseVisualStyleBackColor = True
        '
        'cbReadData
        '
        Me.cbReadData.AutoSize = True
        Me.cbReadData.Location = New System.Drawing.Point(140, 31)
        Me.cbReadData.Name = "cbReadData"
        Me.cbReadData.Size = New System.Drawing.Size(78, 17)
        Me.cbReadData.TabIndex = 5
        Me.cbReadData.Text = "Read Data"
        Me.cbReadData.UseVisualStyleBackColor = True
        '
        'FindStringForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(344, 219)
        Me.Controls.Add(Me.grpColumns)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.tbStringToFind)
        Me.Controls.Add(Me.btnFindNext)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "FindStringForm"
        Me.ShowInTaskbar = False
        Me.Text = "Find"
        Me.grpColumns.ResumeLayout(False)
        Me.grpColumns.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnFindNext As System.Windows.Forms.Button
    Friend WithEvents tbStringToFind As System.Windows.Forms.TextBox
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cbDescription As System.Windows.Forms.CheckBox
    Friend WithEvents grpColumns As System.Windows.Forms.GroupBox
    Friend WithEvents cbReadData As System.Windows.Forms.CheckBox
    Friend WithEvents cbSDOSubIdx As System.Windows.Forms.CheckBox
    Friend WithEvents cbSDOIdx As System.Windows.Forms.CheckBox
    Friend WithEvents cbNode As System.Windows.Forms.CheckBox
    Friend WithEvents cbWriteStatus As System.Windows.Forms.CheckBox
    Friend WithEvents cbWriteData As System.Windows.Forms.CheckBox
    Friend WithEvents cbReadStatus As System.Windows.Forms.CheckBox
    Friend WithEvents btnSetAll As System.Windows.Forms.Button
    Friend WithEvents btnClearAll As System.Windows.Forms.Button
End Class
