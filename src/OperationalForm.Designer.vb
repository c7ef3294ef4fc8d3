<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OperationalForm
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
        Me.btnReadOperationalStatus = New System.Windows.Forms.Button
        Me.btnSetPreop = New System.Windows.Forms.Button
        Me.Label7 = New System.Windows.Forms.Label
        Me.tbNodeForOperational = New System.Windows.Forms.TextBox
        Me.btnSetOp = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.tbState = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'btnReadOperationalStatus
        '
        Me.btnReadOperationalStatus.Location = New System.Drawing.Point(17, 93)
        Me.btnReadOperationalStatus.Name = "btnReadOperationalStatus"
        Me.btnReadOperationalStatus.Size = New System.Drawing.Size(130, 21)
        Me.btnReadOperationalStatus.TabIndex = 7
        Me.btnReadOperationalStatus.Text = "Read Operational State"
        Me.btnReadOperationalStatus.UseVisualStyleBackColor = True
        '
        'btnSetPreop
        '
        Me.btnSetPreop.Location = New System.Drawing.Point(17, 66)
        Me.btnSetPreop.Name = "btnSetPreop"
        Me.btnSetPreop.Size = New System.Drawing.Size(130, 21)
        Me.btnSetPreop.TabIndex = 6
        Me.btnSetPreop.Text = "Set Preoperational"
        Me.btnSetPreop.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(15, 16)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(36, 13)
        Me.Label7.TabIndex = 4
        Me.Label7.Text = "Node:"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'tbNodeForOperational
        '
        Me.tbNodeForOperational.Location = New System.Drawing.Point(57, 13)
        Me.tbNodeForOperational.Name = "tbNodeForOperational"
        Me.tbNodeForOperational.Size = New System.Drawing.Size(36, 20)
        Me.tbNodeForOperational.TabIndex = 3
        Me.tbNodeForOperational.Text = "3"
        '
        'btnSetOp
        '
        Me.btnSetOp.Location = New System.Drawing.Point(17, 39)
        Me.btnSetOp.Name = "btnSetOp"
        Me.btnSetOp.Size = New System.Drawing.Size(130, 21)
        Me.btnSetOp.TabIndex = 2
        Me.btnSetOp.Text = "Set Operational"
        Me.btnSetOp.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(15, 126)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(97, 13)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "Operational Status:"
        '
        'tbState
        '
        Me.tbState.Location = New System.Drawing.Point(118, 123)
        Me.tbState.Multiline = True
        Me.tbState.Name = "tbState"
        Me.tbState.ReadOnly = True
        Me.tbState.Size = New System.Drawing.Size(133, 35)
        Me.tbState.TabIndex = 10
        Me.tbState.Text = "Press Read for State"
        '
        'OperationalForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(258, 170)
        Me.Controls.Add(Me.tbState)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnReadOperationalStatus)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.btnSetPreop)
        Me.Controls.Add(Me.btnSetOp)
        Me.Controls.Add(Me.tbNodeForOperational)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "OperationalForm"
        Me.ShowInTaskbar = False
        Me.Text = "Operational Control"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnReadOperationalStatus As System.Windows.Forms.Button
    Friend WithEvents btnSetPreop As System.Windows.Forms.Button
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents tbNodeForOperational As System.Windows.Forms.TextBox
    Friend WithEvents btnSetOp As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tbState As System.Windows.Forms.TextBox
End Class
