<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FileLogForm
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
        Me.tbLogFileTitle = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cbOverwriteLogFile = New System.Windows.Forms.CheckBox()
        Me.tbLogFileName = New System.Windows.Forms.TextBox()
        Me.btnViewLogFile = New System.Windows.Forms.Button()
        Me.btnLogToFileBrowse = New System.Windows.Forms.Button()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.btnLogToFileStart = New System.Windows.Forms.Button()
        Me.btnLogToFileStop = New System.Windows.Forms.Button()
        Me.tbLogReadIntervalSec = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.toolTipMain = New System.Windows.Forms.ToolTip(Me.components)
        Me.cbWriteEveryEmergency = New System.Windows.Forms.CheckBox()
        Me.gbPDOs = New System.Windows.Forms.GroupBox()
        Me.rbPdoOnInterval = New System.Windows.Forms.RadioButton()
        Me.rbPdoOnPdoRead = New System.Windows.Forms.RadioButton()
        Me.rbPdoBoth = New System.Windows.Forms.RadioButton()
        Me.gbPDOs.SuspendLayout()
        Me.SuspendLayout()
        '
        'tbLogFileTitle
        '
        Me.tbLogFileTitle.Location = New System.Drawing.Point(63, 44)
        Me.tbLogFileTitle.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.tbLogFileTitle.Name = "tbLogFileTitle"
        Me.tbLogFileTitle.Size = New System.Drawing.Size(215, 22)
        Me.tbLogFileTitle.TabIndex = 11
        Me.tbLogFileTitle.Text = "CANOpener Data File"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(15, 48)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(39, 17)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "Title:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'cbOverwriteLogFile
        '
        Me.cbOverwriteLogFile.AutoSize = True
        Me.cbOverwriteLogFile.Location = New System.Drawing.Point(19, 109)
        Me.cbOverwriteLogFile.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cbOverwriteLogFile.Name = "cbOverwriteLogFile"
        Me.cbOverwriteLogFile.Size = New System.Drawing.Size(163, 21)
        Me.cbOverwriteLogFile.TabIndex = 10
        Me.cbOverwriteLogFile.Text = "Overwrite existing file"
        Me.cbOverwriteLogFile.UseVisualStyleBackColor = True
        '
        'tbLogFileName
        '
        Me.tbLogFileName.Location = New System.Drawing.Point(63, 12)
        Me.tbLogFileName.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.tbLogFileName.Name = "tbLogFileName"
        Me.tbLogFileName.Size = New System.Drawing.Size(263, 22)
        Me.tbLogFileName.TabIndex = 9
        Me.tbLogFileName.Text = "CANOpener.dat"
        '
        'btnViewLogFile
        '
        Me.btnViewLogFile.Location = New System.Drawing.Point(423, 9)
        Me.btnViewLogFile.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnViewLogFile.Name = "btnViewLogFile"
        Me.btnViewLogFile.Size = New System.Drawing.Size(80, 28)
        Me.btnViewLogFile.TabIndex = 8
        Me.btnViewLogFile.Text = "View"
        Me.btnViewLogFile.UseVisualStyleBackColor = True
        '
        'btnLogToFileBrowse
        '
        Me.btnLogToFileBrowse.Location = New System.Drawing.Point(335, 9)
        Me.btnLogToFileBrowse.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnLogToFileBrowse.Name = "btnLogToFileBrowse"
        Me.btnLogToFileBrowse.Size = New System.Drawing.Size(80, 28)
        Me.btnLogToFileBrowse.TabIndex = 7
        Me.btnLogToFileBrowse.Text = "Browse..."
        Me.btnLogToFileBrowse.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(15, 141)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(94, 17)
        Me.Label6.TabIndex = 4
        Me.Label6.Text = "Interval (sec):"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'btnLogToFileStart
        '
        Me.btnLogToFileStart.Location = New System.Drawing.Point(19, 173)
        Me.btnLogToFileStart.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnLogToFileStart.Name = "btnLogToFileStart"
        Me.btnLogToFileStart.Size = New System.Drawing.Size(60, 28)
        Me.btnLogToFileStart.TabIndex = 2
        Me.btnLogToFileStart.Text = "Start"
        Me.btnLogToFileStart.UseVisualStyleBackColor = True
        '
        'btnLogToFileStop
        '
        Me.btnLogToFileStop.Enabled = False
        Me.btnLogToFileStop.Location = New System.Drawing.Point(124, 173)
        Me.btnLogToFileStop.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnLogToFileStop.Name = "btnLogToFileStop"
        Me.btnLogToFileStop.Size = New System.Drawing.Size(60, 28)
        Me.btnLogToFileStop.TabIndex = 6
        Me.btnLogToFileStop.Text = "Stop"
        Me.btnLogToFileStop.UseVisualStyleBackColor = True
        '
        'tbLogReadIntervalSec
        '
        Me.tbLogReadIntervalSec.Location = New System.Drawing.Point(119, 137)
        Me.tbLogReadIntervalSec.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.tbLogReadIntervalSec.Name = "tbLogReadIntervalSec"
        Me.tbLogReadIntervalSec.Size = New System.Drawing.Size(65, 22)
        Me.tbLogReadIntervalSec.TabIndex = 3
        Me.tbLogReadIntervalSec.Text = "3"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(16, 16)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(38, 17)
        Me.Label1.TabIndex = 13
        Me.Label1.Text = "File: "
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'toolTipMain
        '
        Me.toolTipMain.AutoPopDelay = 5000
        Me.toolTipMain.InitialDelay = 100
        Me.toolTipMain.ReshowDelay = 100
        '
        'cbWriteEveryEmergency
        '
        Me.cbWriteEveryEmergency.AutoSize = True
        Me.cbWriteEveryEmergency.Location = New System.Drawing.Point(19, 80)
        Me.cbWriteEveryEmergency.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cbWriteEveryEmergency.Name = "cbWriteEveryEmergency"
        Me.cbWriteEveryEmergency.Size = New System.Drawing.Size(196, 21)
        Me.cbWriteEveryEmergency.TabIndex = 14
        Me.cbWriteEveryEmergency.Text = "Write on every emergency"
        Me.cbWriteEveryEmergency.UseVisualStyleBackColor = True
        '
        'gbPDOs
        '
        Me.gbPDOs.Controls.Add(Me.rbPdoBoth)
        Me.gbPDOs.Controls.Add(Me.rbPdoOnPdoRead)
        Me.gbPDOs.Controls.Add(Me.rbPdoOnInterval)
        Me.gbPDOs.Location = New System.Drawing.Point(233, 80)
        Me.gbPDOs.Name = "gbPDOs"
        Me.gbPDOs.Size = New System.Drawing.Size(164, 109)
        Me.gbPDOs.TabIndex = 15
        Me.gbPDOs.TabStop = False
        Me.gbPDOs.Text = "PDO Writes"
        '
        'rbPdoOnInterval
        '
        Me.rbPdoOnInterval.AutoSize = True
        Me.rbPdoOnInterval.Checked = True
        Me.rbPdoOnInterval.Location = New System.Drawing.Point(6, 27)
        Me.rbPdoOnInterval.Name = "rbPdoOnInterval"
        Me.rbPdoOnInterval.Size = New System.Drawing.Size(155, 21)
        Me.rbPdoOnInterval.TabIndex = 0
        Me.rbPdoOnInterval.TabStop = True
        Me.rbPdoOnInterval.Text = "On interval (if fresh)"
        Me.rbPdoOnInterval.UseVisualStyleBackColor = True
        '
        'rbPdoOnPdoRead
        '
        Me.rbPdoOnPdoRead.AutoSize = True
        Me.rbPdoOnPdoRead.Location = New System.Drawing.Point(6, 54)
        Me.rbPdoOnPdoRead.Name = "rbPdoOnPdoRead"
        Me.rbPdoOnPdoRead.Size = New System.Drawing.Size(115, 21)
        Me.rbPdoOnPdoRead.TabIndex = 1
        Me.rbPdoOnPdoRead.Text = "On PDO read"
        Me.rbPdoOnPdoRead.UseVisualStyleBackColor = True
        '
        'rbPdoBoth
        '
        Me.rbPdoBoth.AutoSize = True
        Me.rbPdoBoth.Location = New System.Drawing.Point(6, 81)
        Me.rbPdoBoth.Name = "rbPdoBoth"
        Me.rbPdoBoth.Size = New System.Drawing.Size(58, 21)
        Me.rbPdoBoth.TabIndex = 2
        Me.rbPdoBoth.Text = "Both"
        Me.rbPdoBoth.UseVisualStyleBackColor = True
        '
        'FileLogForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(519, 215)
        Me.Controls.Add(Me.gbPDOs)
        Me.Controls.Add(Me.cbWriteEveryEmergency)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.tbLogReadIntervalSec)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.tbLogFileTitle)
        Me.Controls.Add(Me.btnLogToFileStart)
        Me.Controls.Add(Me.tbLogFileName)
        Me.Controls.Add(Me.btnLogToFileStop)
        Me.Controls.Add(Me.cbOverwriteLogFile)
        Me.Controls.Add(Me.btnLogToFileBrowse)
        Me.Controls.Add(Me.btnViewLogFile)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FileLogForm"
        Me.ShowInTaskbar = False
        Me.Text = "Logging to File and Display"
        Me.gbPDOs.ResumeLayout(False)
        Me.gbPDOs.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tbLogFileTitle As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cbOverwriteLogFile As System.Windows.Forms.CheckBox
    Friend WithEvents tbLogFileName As System.Windows.Forms.TextBox
    Friend WithEvents btnViewLogFile As System.Windows.Forms.Button
    Friend WithEvents btnLogToFileBrowse As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents btnLogToFileStart As System.Windows.Forms.Button
    Friend WithEvents btnLogToFileStop As System.Windows.Forms.Button
    Friend WithEvents tbLogReadIntervalSec As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents toolTipMain As System.Windows.Forms.ToolTip
    Friend WithEvents cbWriteEveryEmergency As System.Windows.Forms.CheckBox
    Friend WithEvents gbPDOs As System.Windows.Forms.GroupBox
    Friend WithEvents rbPdoBoth As System.Windows.Forms.RadioButton
    Friend WithEvents rbPdoOnPdoRead As System.Windows.Forms.RadioButton
    Friend WithEvents rbPdoOnInterval As System.Windows.Forms.RadioButton
End Class
