<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GetModel6000Descriptions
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
        Me.btnChooseFiles = New System.Windows.Forms.Button()
        Me.lbFiles = New System.Windows.Forms.ListBox()
        Me.btnAddToGrid = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.ofdFiles = New System.Windows.Forms.OpenFileDialog()
        Me.SuspendLayout()
        '
        'btnChooseFiles
        '
        Me.btnChooseFiles.Location = New System.Drawing.Point(12, 12)
        Me.btnChooseFiles.Name = "btnChooseFiles"
        Me.btnChooseFiles.Size = New System.Drawing.Size(100, 23)
        Me.btnChooseFiles.TabIndex = 0
        Me.btnChooseFiles.Text = "Choose Files..."
        Me.btnChooseFiles.UseVisualStyleBackColor = True
        '
        'lbFiles
        '
        Me.lbFiles.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbFiles.FormattingEnabled = True
        Me.lbFiles.HorizontalScrollbar = True
        Me.lbFiles.IntegralHeight = False
        Me.lbFiles.Location = New System.Drawing.Point(12, 41)
        Me.lbFiles.Name = "lbFiles"
        Me.lbFiles.Size = New System.Drawing.Size(460, 179)
        Me.lbFiles.TabIndex = 1
        '
        'btnAddToGrid
        '
        Me.btnAddToGrid.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAddToGrid.Location = New System.Drawing.Point(316, 226)
        Me.btnAddToGrid.Name = "btnAddToGrid"
        Me.btnAddToGrid.Size = New System.Drawing.Size(75, 23)
        Me.btnAddToGrid.TabIndex = 2
        Me.btnAddToGrid.Text = "Add to Grid"
        Me.btnAddToGrid.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Location = New System.Drawing.Point(397, 226)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 3
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'ofdFiles
        '
        Me.ofdFiles.Filter = "All files (*.*)|*.*"
        Me.ofdFiles.Multiselect = True
        Me.ofdFiles.Title = "Choose Files with Model 6000 Descriptions"
        '
        'GetModel6000Descriptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(484, 261)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnAddToGrid)
        Me.Controls.Add(Me.lbFiles)
        Me.Controls.Add(Me.btnChooseFiles)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "GetModel6000Descriptions"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Read Model 6000 Descriptions"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnChooseFiles As System.Windows.Forms.Button
    Friend WithEvents lbFiles As System.Windows.Forms.ListBox
    Friend WithEvents btnAddToGrid As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents ofdFiles As System.Windows.Forms.OpenFileDialog
End Class
