Partial Class MainForm
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.timerForTimedRead = New System.Windows.Forms.Timer(Me.components)
        Me.bgdWorkerForTimedRead = New System.ComponentModel.BackgroundWorker()
        Me.contextMenuForDGV = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.AddRowToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopySelectedToEndToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopySelectedBelowToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.InsertHeadingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.DeleteSelectionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.EnableSelectedRowsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DisableSelectedRowsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.HighlightSelectedRowsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UnhighlightSelectedRowsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.SetNodeForSelectedRowsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SetIndexForSelectedRowsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.ReadSelectedSDOsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.WriteSelectedSDOsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.LargeDisplayToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mainMenu = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AppendToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.SaveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveAsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FindToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FindNextToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OptionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DisplayFormatColumnToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DisplayByteOffsetColumnToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AutomaticRowAdditionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BoldStatusOnReadAndWriteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BeginnerModeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LogToFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PDOToolsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OperationalControlToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AlarmsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TimeStampToolsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SanitizeDescriptionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ReadModel6000DescriptionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DisplayLoggingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OffToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OneSecondToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ThreeSecondsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TenSecondsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CustomToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DocumentationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SDOListingsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnViewLogFile = New System.Windows.Forms.Button()
        Me.timerForLogging = New System.Windows.Forms.Timer(Me.components)
        Me.bgdWorkerForLogging = New System.ComponentModel.BackgroundWorker()
        Me.timerForStrobe = New System.Windows.Forms.Timer(Me.components)
        Me.toolTipMenu = New System.Windows.Forms.ToolTip(Me.components)
        Me.tbAutoReadStatus = New System.Windows.Forms.TextBox()
        Me.tbLogToFileStatus = New System.Windows.Forms.TextBox()
        Me.btnAcquireOne = New System.Windows.Forms.Button()
        Me.tbNumAlarms = New System.Windows.Forms.TextBox()
        Me.tbLastEmergency = New System.Windows.Forms.TextBox()
        Me.btnAlarms = New System.Windows.Forms.Button()
        Me.mainDGV = New CANOpener.SDOAndPDODataGridView()
        Me.timerForAlarmCount = New System.Windows.Forms.Timer(Me.components)
        Me.contextMenuForDGV.SuspendLayout()
        Me.mainMenu.SuspendLayout()
        CType(Me.mainDGV, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'bgdWorkerForTimedRead
        '
        Me.bgdWorkerForTimedRead.WorkerSupportsCancellation = True
        '
        'contextMenuForDGV
        '
        Me.contextMenuForDGV.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AddRowToolStripMenuItem, Me.CopySelectedToEndToolStripMenuItem, Me.CopySelectedBelowToolStripMenuItem, Me.InsertHeadingToolStripMenuItem, Me.ToolStripSeparator3, Me.DeleteSelectionToolStripMenuItem, Me.ToolStripSeparator2, Me.EnableSelectedRowsToolStripMenuItem, Me.DisableSelectedRowsToolStripMenuItem, Me.ToolStripSeparator1, Me.HighlightSelectedRowsToolStripMenuItem, Me.UnhighlightSelectedRowsToolStripMenuItem, Me.ToolStripSeparator7, Me.SetNodeForSelectedRowsToolStripMenuItem, Me.SetIndexForSelectedRowsToolStripMenuItem, Me.ToolStripSeparator4, Me.ReadSelectedSDOsToolStripMenuItem, Me.WriteSelectedSDOsToolStripMenuItem, Me.ToolStripSeparator8, Me.LargeDisplayToolStripMenuItem})
        Me.contextMenuForDGV.Name = "cmSDO"
        Me.contextMenuForDGV.Size = New System.Drawing.Size(322, 376)
        '
        'AddRowToolStripMenuItem
        '
        Me.AddRowToolStripMenuItem.Name = "AddRowToolStripMenuItem"
        Me.AddRowToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.N), System.Windows.Forms.Keys)
        Me.AddRowToolStripMenuItem.Size = New System.Drawing.Size(321, 24)
        Me.AddRowToolStripMenuItem.Text = "Add Row"
        '
        'CopySelectedToEndToolStripMenuItem
        '
        Me.CopySelectedToEndToolStripMenuItem.Name = "CopySelectedToEndToolStripMenuItem"
        Me.CopySelectedToEndToolStripMenuItem.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Shift) _
            Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.CopySelectedToEndToolStripMenuItem.Size = New System.Drawing.Size(321, 24)
        Me.CopySelectedToEndToolStripMenuItem.Text = "Copy to End"
        '
        'CopySelectedBelowToolStripMenuItem
        '
        Me.CopySelectedBelowToolStripMenuItem.Name = "CopySelectedBelowToolStripMenuItem"
        Me.CopySelectedBelowToolStripMenuItem.Size = New System.Drawing.Size(321, 24)
        Me.CopySelectedBelowToolStripMenuItem.Text = "Insert Copy Below Selection"
        '
        'InsertHeadingToolStripMenuItem
        '
        Me.InsertHeadingToolStripMenuItem.Name = "InsertHeadingToolStripMenuItem"
        Me.InsertHeadingToolStripMenuItem.Size = New System.Drawing.Size(321, 24)
        Me.InsertHeadingToolStripMenuItem.Text = "Insert Heading"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(318, 6)
        '
        'DeleteSelectionToolStripMenuItem
        '
        Me.DeleteSelectionToolStripMenuItem.Name = "DeleteSelectionToolStripMenuItem"
        Me.DeleteSelectionToolStripMenuItem.Size = New System.Drawing.Size(321, 24)
        Me.DeleteSelectionToolStripMenuItem.Text = "Delete Selection"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(318, 6)
        '
        'EnableSelectedRowsToolStripMenuItem
        '
        Me.EnableSelectedRowsToolStripMenuItem.Name = "EnableSelectedRowsToolStripMenuItem"
        Me.EnableSelectedRowsToolStripMenuItem.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Shift) _
            Or System.Windows.Forms.Keys.E), System.Windows.Forms.Keys)
        Me.EnableSelectedRowsToolStripMenuItem.Size = New System.Drawing.Size(321, 24)
        Me.EnableSelectedRowsToolStripMenuItem.Text = "Enable Selected Rows"
        '
        'DisableSelectedRowsToolStripMenuItem
        '
        Me.DisableSelectedRowsToolStripMenuItem.Name = "DisableSelectedRowsToolStripMenuItem"
        Me.DisableSelectedRowsToolStripMenuItem.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Shift) _
            Or System.Windows.Forms.Keys.D), System.Windows.Forms.Keys)
        Me.DisableSelectedRowsToolStripMenuItem.Size = New System.Drawing.Size(321, 24)
        Me.DisableSelectedRowsToolStripMenuItem.Text = "Disable Selected Rows"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(318, 6)
        '
        'HighlightSelectedRowsToolStripMenuItem
        '
        Me.HighlightSelectedRowsToolStripMenuItem.Name = "HighlightSelectedRowsToolStripMenuItem"
        Me.HighlightSelectedRowsToolStripMenuItem.Size = New System.Drawing.Size(321, 24)
        Me.HighlightSelectedRowsToolStripMenuItem.Text = "Highlight Selected Rows"
        '
        'UnhighlightSelectedRowsToolStripMenuItem
        '
        Me.UnhighlightSelectedRowsToolStripMenuItem.Name = "UnhighlightSelectedRowsToolStripMenuItem"
        Me.UnhighlightSelectedRowsToolStripMenuItem.Size = New System.Drawing.Size(321, 24)
        Me.UnhighlightSelectedRowsToolStripMenuItem.Text = "Unhighlight Selected Rows"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(318, 6)
        '
        'SetNodeForSelectedRowsToolStripMenuItem
        '
        Me.SetNodeForSelectedRowsToolStripMenuItem.Name = "SetNodeForSelectedRowsToolStripMenuItem"
        Me.SetNodeForSelectedRowsToolStripMenuItem.Size = New System.Drawing.Size(321, 24)
        Me.SetNodeForSelectedRowsToolStripMenuItem.Text = "Set Node for Selected SDOs"
        '
        'SetIndexForSelectedRowsToolStripMenuItem
        '
        Me.SetIndexForSelectedRowsToolStripMenuItem.Name = "SetIndexForSelectedRowsToolStripMenuItem"
        Me.SetIndexForSelectedRowsToolStripMenuItem.Size = New System.Drawing.Size(321, 24)
        Me.SetIndexForSelectedRowsToolStripMenuItem.Text = "Set Index for Selected SDOs"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(318, 6)
        '
        'ReadSelectedSDOsToolStripMenuItem
        '
        Me.ReadSelectedSDOsToolStripMenuItem.Name = "ReadSelectedSDOsToolStripMenuItem"
        Me.ReadSelectedSDOsToolStripMenuItem.ShortcutKeyDisplayString = "Enter"
        Me.ReadSelectedSDOsToolStripMenuItem.Size = New System.Drawing.Size(321, 24)
        Me.ReadSelectedSDOsToolStripMenuItem.Text = "Read Selected SDOs"
        '
        'WriteSelectedSDOsToolStripMenuItem
        '
        Me.WriteSelectedSDOsToolStripMenuItem.Name = "WriteSelectedSDOsToolStripMenuItem"
        Me.WriteSelectedSDOsToolStripMenuItem.ShortcutKeyDisplayString = "Shift-Enter"
        Me.WriteSelectedSDOsToolStripMenuItem.Size = New System.Drawing.Size(321, 24)
        Me.WriteSelectedSDOsToolStripMenuItem.Text = "Write Selected SDOs"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(318, 6)
        '
        'LargeDisplayToolStripMenuItem
        '
        Me.LargeDisplayToolStripMenuItem.Name = "LargeDisplayToolStripMenuItem"
        Me.LargeDisplayToolStripMenuItem.Size = New System.Drawing.Size(321, 24)
        Me.LargeDisplayToolStripMenuItem.Text = "Large Display"
        '
        'mainMenu
        '
        Me.mainMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.EditToolStripMenuItem, Me.OptionsToolStripMenuItem, Me.ToolsToolStripMenuItem, Me.DisplayLoggingToolStripMenuItem, Me.HelpToolStripMenuItem})
        Me.mainMenu.Location = New System.Drawing.Point(0, 0)
        Me.mainMenu.Name = "mainMenu"
        Me.mainMenu.Padding = New System.Windows.Forms.Padding(8, 2, 0, 2)
        Me.mainMenu.Size = New System.Drawing.Size(1292, 28)
        Me.mainMenu.TabIndex = 7
        Me.mainMenu.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OpenToolStripMenuItem, Me.AppendToolStripMenuItem, Me.ToolStripSeparator5, Me.SaveToolStripMenuItem, Me.SaveAsToolStripMenuItem, Me.ExportToolStripMenuItem, Me.ToolStripSeparator6, Me.ExitToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(44, 24)
        Me.FileToolStripMenuItem.Text = "File"
        '
        'OpenToolStripMenuItem
        '
        Me.OpenToolStripMenuItem.Name = "OpenToolStripMenuItem"
        Me.OpenToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
        Me.OpenToolStripMenuItem.Size = New System.Drawing.Size(176, 24)
        Me.OpenToolStripMenuItem.Text = "Open..."
        '
        'AppendToolStripMenuItem
        '
        Me.AppendToolStripMenuItem.Name = "AppendToolStripMenuItem"
        Me.AppendToolStripMenuItem.Size = New System.Drawing.Size(176, 24)
        Me.AppendToolStripMenuItem.Text = "Append..."
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(173, 6)
        '
        'SaveToolStripMenuItem
        '
        Me.SaveToolStripMenuItem.Name = "SaveToolStripMenuItem"
        Me.SaveToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.SaveToolStripMenuItem.Size = New System.Drawing.Size(176, 24)
        Me.SaveToolStripMenuItem.Text = "Save"
        '
        'SaveAsToolStripMenuItem
        '
        Me.SaveAsToolStripMenuItem.Name = "SaveAsToolStripMenuItem"
        Me.SaveAsToolStripMenuItem.Size = New System.Drawing.Size(176, 24)
        Me.SaveAsToolStripMenuItem.Text = "Save As..."
        '
        'ExportToolStripMenuItem
        '
        Me.ExportToolStripMenuItem.Name = "ExportToolStripMenuItem"
        Me.ExportToolStripMenuItem.Size = New System.Drawing.Size(176, 24)
        Me.ExportToolStripMenuItem.Text = "Export..."
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(173, 6)
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.ShortcutKeyDisplayString = "Alt-F4"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(176, 24)
        Me.ExitToolStripMenuItem.Text = "Exit"
        '
        'EditToolStripMenuItem
        '
        Me.EditToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FindToolStripMenuItem, Me.FindNextToolStripMenuItem})
        Me.EditToolStripMenuItem.Name = "EditToolStripMenuItem"
        Me.EditToolStripMenuItem.Size = New System.Drawing.Size(47, 24)
        Me.EditToolStripMenuItem.Text = "Edit"
        '
        'FindToolStripMenuItem
        '
        Me.FindToolStripMenuItem.Name = "FindToolStripMenuItem"
        Me.FindToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.F), System.Windows.Forms.Keys)
        Me.FindToolStripMenuItem.Size = New System.Drawing.Size(165, 24)
        Me.FindToolStripMenuItem.Text = "Find..."
        '
        'FindNextToolStripMenuItem
        '
        Me.FindNextToolStripMenuItem.Name = "FindNextToolStripMenuItem"
        Me.FindNextToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F3
        Me.FindNextToolStripMenuItem.Size = New System.Drawing.Size(165, 24)
        Me.FindNextToolStripMenuItem.Text = "Find Next"
        '
        'OptionsToolStripMenuItem
        '
        Me.OptionsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DisplayFormatColumnToolStripMenuItem, Me.DisplayByteOffsetColumnToolStripMenuItem, Me.AutomaticRowAdditionToolStripMenuItem, Me.BoldStatusOnReadAndWriteToolStripMenuItem, Me.BeginnerModeToolStripMenuItem})
        Me.OptionsToolStripMenuItem.Name = "OptionsToolStripMenuItem"
        Me.OptionsToolStripMenuItem.Size = New System.Drawing.Size(73, 24)
        Me.OptionsToolStripMenuItem.Text = "Options"
        '
        'DisplayFormatColumnToolStripMenuItem
        '
        Me.DisplayFormatColumnToolStripMenuItem.Name = "DisplayFormatColumnToolStripMenuItem"
        Me.DisplayFormatColumnToolStripMenuItem.Size = New System.Drawing.Size(281, 24)
        Me.DisplayFormatColumnToolStripMenuItem.Text = "Display Format Column"
        '
        'DisplayByteOffsetColumnToolStripMenuItem
        '
        Me.DisplayByteOffsetColumnToolStripMenuItem.Name = "DisplayByteOffsetColumnToolStripMenuItem"
        Me.DisplayByteOffsetColumnToolStripMenuItem.Size = New System.Drawing.Size(281, 24)
        Me.DisplayByteOffsetColumnToolStripMenuItem.Text = "Display Byte Offset Column"
        '
        'AutomaticRowAdditionToolStripMenuItem
        '
        Me.AutomaticRowAdditionToolStripMenuItem.Name = "AutomaticRowAdditionToolStripMenuItem"
        Me.AutomaticRowAdditionToolStripMenuItem.Size = New System.Drawing.Size(281, 24)
        Me.AutomaticRowAdditionToolStripMenuItem.Text = "Automatic Row Addition"
        '
        'BoldStatusOnReadAndWriteToolStripMenuItem
        '
        Me.BoldStatusOnReadAndWriteToolStripMenuItem.Checked = True
        Me.BoldStatusOnReadAndWriteToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.BoldStatusOnReadAndWriteToolStripMenuItem.Name = "BoldStatusOnReadAndWriteToolStripMenuItem"
        Me.BoldStatusOnReadAndWriteToolStripMenuItem.Size = New System.Drawing.Size(281, 24)
        Me.BoldStatusOnReadAndWriteToolStripMenuItem.Text = "Bold Status on Read and Write"
        '
        'BeginnerModeToolStripMenuItem
        '
        Me.BeginnerModeToolStripMenuItem.Checked = True
        Me.BeginnerModeToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.BeginnerModeToolStripMenuItem.Name = "BeginnerModeToolStripMenuItem"
        Me.BeginnerModeToolStripMenuItem.Size = New System.Drawing.Size(281, 24)
        Me.BeginnerModeToolStripMenuItem.Text = "Beginner Mode"
        '
        'ToolsToolStripMenuItem
        '
        Me.ToolsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LogToFileToolStripMenuItem, Me.PDOToolsToolStripMenuItem, Me.OperationalControlToolStripMenuItem, Me.AlarmsToolStripMenuItem, Me.TimeStampToolsToolStripMenuItem, Me.SanitizeDescriptionsToolStripMenuItem, Me.ReadModel6000DescriptionsToolStripMenuItem})
        Me.ToolsToolStripMenuItem.Name = "ToolsToolStripMenuItem"
        Me.ToolsToolStripMenuItem.Size = New System.Drawing.Size(56, 24)
        Me.ToolsToolStripMenuItem.Text = "Tools"
        '
        'LogToFileToolStripMenuItem
        '
        Me.LogToFileToolStripMenuItem.Name = "LogToFileToolStripMenuItem"
        Me.LogToFileToolStripMenuItem.Size = New System.Drawing.Size(281, 24)
        Me.LogToFileToolStripMenuItem.Text = "Log to File..."
        '
        'PDOToolsToolStripMenuItem
        '
        Me.PDOToolsToolStripMenuItem.Name = "PDOToolsToolStripMenuItem"
        Me.PDOToolsToolStripMenuItem.Size = New System.Drawing.Size(281, 24)
        Me.PDOToolsToolStripMenuItem.Text = "PDO Tools..."
        '
        'OperationalControlToolStripMenuItem
        '
        Me.OperationalControlToolStripMenuItem.Name = "OperationalControlToolStripMenuItem"
        Me.OperationalControlToolStripMenuItem.Size = New System.Drawing.Size(281, 24)
        Me.OperationalControlToolStripMenuItem.Text = "Operational Control..."
        '
        'AlarmsToolStripMenuItem
        '
        Me.AlarmsToolStripMenuItem.Name = "AlarmsToolStripMenuItem"
        Me.AlarmsToolStripMenuItem.Size = New System.Drawing.Size(281, 24)
        Me.AlarmsToolStripMenuItem.Text = "Alarms..."
        '
        'TimeStampToolsToolStripMenuItem
        '
        Me.TimeStampToolsToolStripMenuItem.Name = "TimeStampToolsToolStripMenuItem"
        Me.TimeStampToolsToolStripMenuItem.Size = New System.Drawing.Size(281, 24)
        Me.TimeStampToolsToolStripMenuItem.Text = "Time Stamp Tools..."
        '
        'SanitizeDescriptionsToolStripMenuItem
        '
        Me.SanitizeDescriptionsToolStripMenuItem.Name = "SanitizeDescriptionsToolStripMenuItem"
        Me.SanitizeDescriptionsToolStripMenuItem.Size = New System.Drawing.Size(281, 24)
        Me.SanitizeDescriptionsToolStripMenuItem.Text = "Sanitize Descriptions..."
        '
        'ReadModel6000DescriptionsToolStripMenuItem
        '
        Me.ReadModel6000DescriptionsToolStripMenuItem.Name = "ReadModel6000DescriptionsToolStripMenuItem"
        Me.ReadModel6000DescriptionsToolStripMenuItem.Size = New System.Drawing.Size(281, 24)
        Me.ReadModel6000DescriptionsToolStripMenuItem.Text = "Read Model 6000 Descriptions"
        Me.ReadModel6000DescriptionsToolStripMenuItem.Visible = False
        '
        'DisplayLoggingToolStripMenuItem
        '
        Me.DisplayLoggingToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OffToolStripMenuItem, Me.OneSecondToolStripMenuItem, Me.ThreeSecondsToolStripMenuItem, Me.TenSecondsToolStripMenuItem, Me.CustomToolStripMenuItem})
        Me.DisplayLoggingToolStripMenuItem.Name = "DisplayLoggingToolStripMenuItem"
        Me.DisplayLoggingToolStripMenuItem.Size = New System.Drawing.Size(91, 24)
        Me.DisplayLoggingToolStripMenuItem.Text = "Auto Read"
        '
        'OffToolStripMenuItem
        '
        Me.OffToolStripMenuItem.Checked = True
        Me.OffToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.OffToolStripMenuItem.Name = "OffToolStripMenuItem"
        Me.OffToolStripMenuItem.Size = New System.Drawing.Size(151, 24)
        Me.OffToolStripMenuItem.Text = "Off"
        '
        'OneSecondToolStripMenuItem
        '
        Me.OneSecondToolStripMenuItem.Name = "OneSecondToolStripMenuItem"
        Me.OneSecondToolStripMenuItem.Size = New System.Drawing.Size(151, 24)
        Me.OneSecondToolStripMenuItem.Text = "1 second"
        '
        'ThreeSecondsToolStripMenuItem
        '
        Me.ThreeSecondsToolStripMenuItem.Name = "ThreeSecondsToolStripMenuItem"
        Me.ThreeSecondsToolStripMenuItem.Size = New System.Drawing.Size(151, 24)
        Me.ThreeSecondsToolStripMenuItem.Text = "3 seconds"
        '
        'TenSecondsToolStripMenuItem
        '
        Me.TenSecondsToolStripMenuItem.Name = "TenSecondsToolStripMenuItem"
        Me.TenSecondsToolStripMenuItem.Size = New System.Drawing.Size(151, 24)
        Me.TenSecondsToolStripMenuItem.Text = "10 seconds"
        '
        'CustomToolStripMenuItem
        '
        Me.CustomToolStripMenuItem.Name = "CustomToolStripMenuItem"
        Me.CustomToolStripMenuItem.Size = New System.Drawing.Size(151, 24)
        Me.CustomToolStripMenuItem.Text = "Custom..."
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DocumentationToolStripMenuItem, Me.SDOListingsToolStripMenuItem, Me.AboutToolStripMenuItem})
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(53, 24)
        Me.HelpToolStripMenuItem.Text = "Help"
        '
        'DocumentationToolStripMenuItem
        '
        Me.DocumentationToolStripMenuItem.Name = "DocumentationToolStripMenuItem"
        Me.DocumentationToolStripMenuItem.Size = New System.Drawing.Size(190, 24)
        Me.DocumentationToolStripMenuItem.Text = "Documentation..."
        '
        'SDOListingsToolStripMenuItem
        '
        Me.SDOListingsToolStripMenuItem.Name = "SDOListingsToolStripMenuItem"
        Me.SDOListingsToolStripMenuItem.Size = New System.Drawing.Size(190, 24)
        Me.SDOListingsToolStripMenuItem.Text = "SDO Listings..."
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(190, 24)
        Me.AboutToolStripMenuItem.Text = "About..."
        '
        'btnViewLogFile
        '
        Me.btnViewLogFile.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnViewLogFile.Location = New System.Drawing.Point(1104, 903)
        Me.btnViewLogFile.Margin = New System.Windows.Forms.Padding(4)
        Me.btnViewLogFile.Name = "btnViewLogFile"
        Me.btnViewLogFile.Size = New System.Drawing.Size(67, 28)
        Me.btnViewLogFile.TabIndex = 8
        Me.btnViewLogFile.Text = "View"
        Me.btnViewLogFile.UseVisualStyleBackColor = True
        '
        'bgdWorkerForLogging
        '
        Me.bgdWorkerForLogging.WorkerSupportsCancellation = True
        '
        'timerForStrobe
        '
        Me.timerForStrobe.Enabled = True
        '
        'toolTipMenu
        '
        Me.toolTipMenu.AutoPopDelay = 5000
        Me.toolTipMenu.InitialDelay = 100
        Me.toolTipMenu.IsBalloon = True
        Me.toolTipMenu.ReshowDelay = 100
        Me.toolTipMenu.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.toolTipMenu.ToolTipTitle = "Byte Offset"
        '
        'tbAutoReadStatus
        '
        Me.tbAutoReadStatus.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.tbAutoReadStatus.Location = New System.Drawing.Point(16, 906)
        Me.tbAutoReadStatus.Margin = New System.Windows.Forms.Padding(4)
        Me.tbAutoReadStatus.Name = "tbAutoReadStatus"
        Me.tbAutoReadStatus.ReadOnly = True
        Me.tbAutoReadStatus.Size = New System.Drawing.Size(187, 22)
        Me.tbAutoReadStatus.TabIndex = 13
        Me.tbAutoReadStatus.Text = "Auto Read: Off"
        '
        'tbLogToFileStatus
        '
        Me.tbLogToFileStatus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbLogToFileStatus.Location = New System.Drawing.Point(235, 906)
        Me.tbLogToFileStatus.Margin = New System.Windows.Forms.Padding(4)
        Me.tbLogToFileStatus.Name = "tbLogToFileStatus"
        Me.tbLogToFileStatus.ReadOnly = True
        Me.tbLogToFileStatus.Size = New System.Drawing.Size(860, 22)
        Me.tbLogToFileStatus.TabIndex = 14
        Me.tbLogToFileStatus.Text = "Logging to File: Off"
        '
        'btnAcquireOne
        '
        Me.btnAcquireOne.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAcquireOne.Location = New System.Drawing.Point(1179, 903)
        Me.btnAcquireOne.Margin = New System.Windows.Forms.Padding(4)
        Me.btnAcquireOne.Name = "btnAcquireOne"
        Me.btnAcquireOne.Size = New System.Drawing.Size(100, 28)
        Me.btnAcquireOne.TabIndex = 15
        Me.btnAcquireOne.Text = "Acquire One"
        Me.btnAcquireOne.UseVisualStyleBackColor = True
        '
        'tbNumAlarms
        '
        Me.tbNumAlarms.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.tbNumAlarms.Location = New System.Drawing.Point(16, 876)
        Me.tbNumAlarms.Margin = New System.Windows.Forms.Padding(4)
        Me.tbNumAlarms.Name = "tbNumAlarms"
        Me.tbNumAlarms.ReadOnly = True
        Me.tbNumAlarms.Size = New System.Drawing.Size(187, 22)
        Me.tbNumAlarms.TabIndex = 16
        Me.tbNumAlarms.Text = "Number of Alarms: 0"
        '
        'tbLastEmergency
        '
        Me.tbLastEmergency.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbLastEmergency.Location = New System.Drawing.Point(235, 876)
        Me.tbLastEmergency.Margin = New System.Windows.Forms.Padding(4)
        Me.tbLastEmergency.Name = "tbLastEmergency"
        Me.tbLastEmergency.ReadOnly = True
        Me.tbLastEmergency.Size = New System.Drawing.Size(860, 22)
        Me.tbLastEmergency.TabIndex = 17
        Me.tbLastEmergency.Text = "Last Emergency: None"
        '
        'btnAlarms
        '
        Me.btnAlarms.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAlarms.Location = New System.Drawing.Point(1104, 873)
        Me.btnAlarms.Margin = New System.Windows.Forms.Padding(4)
        Me.btnAlarms.Name = "btnAlarms"
        Me.btnAlarms.Size = New System.Drawing.Size(175, 28)
        Me.btnAlarms.TabIndex = 18
        Me.btnAlarms.Text = "Alarms..."
        Me.btnAlarms.UseVisualStyleBackColor = True
        '
        'mainDGV
        '
        Me.mainDGV.AllowDrop = True
        Me.mainDGV.AllowUserToAddRows = False
        Me.mainDGV.AllowUserToDeleteRows = False
        Me.mainDGV.AllowUserToResizeRows = False
        Me.mainDGV.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mainDGV.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.mainDGV.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.DisplayedCells
        Me.mainDGV.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.mainDGV.ContextMenuStrip = Me.contextMenuForDGV
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle10.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle10.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle10.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle10.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle10.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.mainDGV.DefaultCellStyle = DataGridViewCellStyle10
        Me.mainDGV.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.mainDGV.Location = New System.Drawing.Point(0, 49)
        Me.mainDGV.Margin = New System.Windows.Forms.Padding(4)
        Me.mainDGV.Name = "mainDGV"
        Me.mainDGV.RowTemplate.Height = 20
        Me.mainDGV.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.mainDGV.Size = New System.Drawing.Size(1292, 816)
        Me.mainDGV.TabIndex = 0
        '
        'timerForAlarmCount
        '
        Me.timerForAlarmCount.Enabled = True
        Me.timerForAlarmCount.Interval = 1000
        '
        'MainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1292, 934)
        Me.Controls.Add(Me.btnAlarms)
        Me.Controls.Add(Me.tbLastEmergency)
        Me.Controls.Add(Me.tbNumAlarms)
        Me.Controls.Add(Me.btnAcquireOne)
        Me.Controls.Add(Me.tbLogToFileStatus)
        Me.Controls.Add(Me.tbAutoReadStatus)
        Me.Controls.Add(Me.mainMenu)
        Me.Controls.Add(Me.mainDGV)
        Me.Controls.Add(Me.btnViewLogFile)
        Me.MainMenuStrip = Me.mainMenu
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MinimumSize = New System.Drawing.Size(1198, 367)
        Me.Name = "MainForm"
        Me.Text = "CANOpener"
        Me.contextMenuForDGV.ResumeLayout(False)
        Me.mainMenu.ResumeLayout(False)
        Me.mainMenu.PerformLayout()
        CType(Me.mainDGV, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
