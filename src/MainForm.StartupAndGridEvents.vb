Imports System.ComponentModel
Imports System.Globalization

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Initialize window:
        Me.Icon = My.Resources.CANOpener
        ' Carries the previous version's user settings forward. The flag is then cleared so this
        ' happens once.
        If My.Settings.UpgradeRequired Then
            My.Settings.Upgrade()
            My.Settings.UpgradeRequired = False
        End If
        lastCOPFilePath = My.Settings.COPFilePath
        can.numberOfAttempts = 1

        'Register for Can events:
        canEvents.RegisterForPDOs(AddressOf OnPDOReadCompleted, Me)
        canEvents.RegisterForEmergencies(AddressOf OnEmergencyReadCompleted, Me)
        canEvents.EmergencyReadEnabled = True

        'Initialize alarm forms:
        alarmFrm.Initialize()

        'Build columns in column enum order:
        For column As DGVColumns = DGVColumns.Enabled To DGVColumns.isHighlighted
            Select Case column
                Case DGVColumns.Enabled
                    Dim enabledColumn As New DataGridViewCheckBoxColumn
                    enabledColumn.Name = ColumnString(column)
                    enabledColumn.SortMode = DataGridViewColumnSortMode.Programmatic
                    mainDGV.Columns.Add(enabledColumn)
                Case DGVColumns.Access
                    Dim accessColumn As New DataGridViewComboBoxColumn()
                    mainDGV.Columns.Add(accessColumn)
                    accessColumn.DisplayStyle = DataGridViewComboBoxDisplayStyle.ComboBox
                    accessColumn.Name = ColumnString(column)
                    accessColumn.SortMode = DataGridViewColumnSortMode.Programmatic
                    accessColumn.Items.Add("RW")
                    accessColumn.Items.Add("RO")
                    accessColumn.Items.Add("WO")
                    accessColumn.Items.Add("PDO")
                    If ppms.Enabled Then
                        accessColumn.Items.Add("PPMS")
                    End If
                Case DGVColumns.Type
                    Dim typeColumn As New DataGridViewComboBoxColumn()
                    mainDGV.Columns.Add(typeColumn)
                    typeColumn.SortMode = DataGridViewColumnSortMode.Programmatic
                    typeColumn.Name = ColumnString(column)
                    typeColumn.DisplayStyle = DataGridViewComboBoxDisplayStyle.ComboBox
                    ' Type items are added in TCanType order from unknown to Bin, so an item's
                    ' position matches its TCanType value.
                    For i As TCanType = TCanType.unknown To TCanType.Bin
                        typeColumn.Items.Add(CanTypeToDisplayString(i))
                    Next
                Case DGVColumns.ReadFormat
                    Dim formatColumn As New DataGridViewComboBoxColumn()
                    formatColumn.SortMode = DataGridViewColumnSortMode.Programmatic
                    mainDGV.Columns.Add(formatColumn)
                    formatColumn.Name = ColumnString(column)
                    formatColumn.DisplayStyle = DataGridViewComboBoxDisplayStyle.ComboBox
                    formatColumn.Items.Add("Decimal")
                    formatColumn.Items.Add("Hex")
                Case DGVColumns.ReadButton
                    Dim readButtonColumn As New DataGridViewButtonColumn()
                    readButtonColumn.SortMode = DataGridViewColumnSortMode.Programmatic
                    mainDGV.Columns.Add(readButtonColumn)
                    readButtonColumn.Text = "Read"
                    readButtonColumn.Name = ColumnString(column)
                    ' With this False, the button caption comes from each cell's value, not from
                    ' the column Text.
                    readButtonColumn.UseColumnTextForButtonValue = False
                Case DGVColumns.WriteButton
                    Dim writeButtonColumn As New DataGridViewButtonColumn()
                    writeButtonColumn.SortMode = DataGridViewColumnSortMode.Programmatic
                    mainDGV.Columns.Add(writeButtonColumn)
                    writeButtonColumn.Text = "Write"
                    writeButtonColumn.Name = ColumnString(column)
                    writeButtonColumn.UseColumnTextForButtonValue = False
                Case Else
                    Dim textColumn As New DataGridViewTextBoxColumn
                    textColumn.SortMode = DataGridViewColumnSortMode.Programmatic
                    textColumn.Name = ColumnString(column)
                    mainDGV.Columns.Add(textColumn)
            End Select
        Next
        mainDGV.Columns(ColIndex).HeaderText =
            "SDO Idx/" & vbNewLine & "PDO Num" & If(ppms.Enabled, "/" & vbNewLine & "M6000 Ch", "")
        mainDGV.Columns(ColSubindex).HeaderText = "SDO Subidx"
        mainDGV.Columns(ColReadSubmit).HeaderText = "Read"
        mainDGV.Columns(ColWriteSubmit).HeaderText = "Write"
        mainDGV.Columns(ColEnable).HeaderText = ""
        mainDGV.Columns(ColAccess).HeaderText =
            "R/W/" & vbNewLine & "PDO" & If(ppms.Enabled, "/" & vbNewLine & "PPMS", "")
        mainDGV.Columns(ColByteOffset).HeaderText = "Byte" & vbNewLine & "Offset"
        mainDGV.Columns(ColDescription).FillWeight = 200
        mainDGV.Columns(ColReadData).FillWeight = 150
        mainDGV.Columns(ColReadStatus).FillWeight = 100
        mainDGV.Columns(ColWriteData).FillWeight = 150
        mainDGV.Columns(ColWriteStatus).FillWeight = 100
        mainDGV.Columns(ColReadData).ReadOnly = True
        mainDGV.Columns(ColReadStatus).ReadOnly = True
        mainDGV.Columns(ColWriteStatus).ReadOnly = True

        'Set column widths:
        'Enabled:
        mainDGV.Columns(ColEnable).Resizable = DataGridViewTriState.False
        mainDGV.Columns(ColEnable).AutoSizeMode = DataGridViewAutoSizeColumnMode.DisplayedCells
        'ID:
        mainDGV.Columns(ColNode).Width = 45
        mainDGV.Columns(ColNode).Resizable = DataGridViewTriState.False
        mainDGV.Columns(ColNode).AutoSizeMode = DataGridViewAutoSizeColumnMode.None
        'SDO Index:
        mainDGV.Columns(ColIndex).Width = If(ppms.Enabled, 90, 80)
        mainDGV.Columns(ColIndex).Resizable = DataGridViewTriState.False
        mainDGV.Columns(ColIndex).AutoSizeMode = DataGridViewAutoSizeColumnMode.None
        'SDO subindex:
        mainDGV.Columns(ColSubindex).Width = 50
        mainDGV.Columns(ColSubindex).Resizable = DataGridViewTriState.False
        mainDGV.Columns(ColSubindex).AutoSizeMode = DataGridViewAutoSizeColumnMode.None
        'Read:
        mainDGV.Columns(ColReadSubmit).Width = 40
        mainDGV.Columns(ColReadSubmit).Resizable = DataGridViewTriState.False
        mainDGV.Columns(ColReadSubmit).AutoSizeMode = DataGridViewAutoSizeColumnMode.None
        'Write:
        mainDGV.Columns(ColWriteSubmit).Width = 40
        mainDGV.Columns(ColWriteSubmit).Resizable = DataGridViewTriState.False
        mainDGV.Columns(ColWriteSubmit).AutoSizeMode = DataGridViewAutoSizeColumnMode.None
        'Access:
        mainDGV.Columns(ColAccess).Width = If(ppms.Enabled, 60, 55)
        mainDGV.Columns(ColAccess).Resizable = DataGridViewTriState.False
        mainDGV.Columns(ColAccess).AutoSizeMode = DataGridViewAutoSizeColumnMode.None

        'Set remaining column widths:
        'Type:
        mainDGV.Columns(ColType).Width = 90
        mainDGV.Columns(ColType).Resizable = DataGridViewTriState.False
        mainDGV.Columns(ColType).AutoSizeMode = DataGridViewAutoSizeColumnMode.None
        'Format:
        mainDGV.Columns(ColFormat).Width = 70
        mainDGV.Columns(ColFormat).Resizable = DataGridViewTriState.False
        mainDGV.Columns(ColFormat).AutoSizeMode = DataGridViewAutoSizeColumnMode.None
        'Byte Offset:
        mainDGV.Columns(ColByteOffset).Width = 40
        mainDGV.Columns(ColByteOffset).Resizable = DataGridViewTriState.False
        mainDGV.Columns(ColByteOffset).AutoSizeMode = DataGridViewAutoSizeColumnMode.None

        'Set Tool Tip text for PDO columns:
        mainDGV.Columns(ColEnable).ToolTipText = "Enable/disable for auto read" & vbCr & "and logging to file."
        mainDGV.Columns(ColNode).ToolTipText = "1 - 127 (Decimal)"
        mainDGV.Columns(ColIndex).ToolTipText = "SDO: 0x0000 to 0xFFFF (Hex)" & vbCr & "PDO: 0x0 to 0xF (Hex)" & If(ppms.Enabled, vbNewLine & "PPMS: 0 - 255 (Decimal)", "")
        mainDGV.Columns(ColSubindex).ToolTipText = "0x00 to 0xFF (Hex)"
        mainDGV.Columns(ColByteOffset).ToolTipText = "0 - 255 (Decimal)"

        'Hide some columns:
        mainDGV.Columns(DGVColumns.Valid).Visible = False
        mainDGV.Columns(ColFormat).Visible = False
        mainDGV.Columns(ColReadAge).Visible = False
        mainDGV.Columns(ColWriteAge).Visible = False
        mainDGV.Columns(ColByteOffset).Visible = False
        mainDGV.Columns(ColHeader).Visible = False
        mainDGV.Columns(ColHighlight).Visible = False

        'Indentify what should be saved on save:
        saveColumnIndices.Add(ColEnable) 'Enable/Disable
        saveColumnIndices.Add(ColNode) 'Node Id
        saveColumnIndices.Add(ColDescription)
        saveColumnIndices.Add(ColIndex) 'SDO Index
        saveColumnIndices.Add(ColSubindex) 'SDO Subindex
        saveColumnIndices.Add(ColType) 'Type
        saveColumnIndices.Add(ColByteOffset) 'Byte offset
        saveColumnIndices.Add(ColAccess) 'Access
        saveColumnIndices.Add(ColFormat) 'Read format
        saveColumnIndices.Add(ColReadData)
        saveColumnIndices.Add(ColReadStatus)
        saveColumnIndices.Add(ColWriteData)
        saveColumnIndices.Add(ColWriteStatus)
        saveColumnIndices.Add(ColHeader)
        saveColumnIndices.Add(ColHighlight)

        'Define styles that need to be defined at run time:
        boldStyle = mainDGV.DefaultCellStyle.Clone
        boldStyle.Font = New System.Drawing.Font(mainDGV.Font, System.Drawing.FontStyle.Bold)
        headingStyle = mainDGV.DefaultCellStyle.Clone
        headingStyle.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        headingStyle.WrapMode = DataGridViewTriState.True
        boldHeadingStyle = headingStyle.Clone
        boldHeadingStyle.Font = New System.Drawing.Font(mainDGV.Font, System.Drawing.FontStyle.Bold)
        ' This overrides the wrapping inherited from headingStyle.
        boldHeadingStyle.WrapMode = DataGridViewTriState.False
        disabledStyle = mainDGV.DefaultCellStyle.Clone
        disabledStyle.BackColor = System.Drawing.SystemColors.ControlLight
        disabledStyle.ForeColor = System.Drawing.SystemColors.InactiveCaptionText
        normalStyle = mainDGV.DefaultCellStyle.Clone
        errorStyle = mainDGV.DefaultCellStyle.Clone
        errorStyle.BackColor = System.Drawing.Color.Salmon
        highlightStyle = normalStyle.Clone
        highlightStyle.BackColor = System.Drawing.Color.Yellow
        boldHighlightStyle = boldStyle.Clone
        boldHighlightStyle.BackColor = System.Drawing.Color.Yellow

        'Show Model6000 menu command if connected by hardware:
        ReadModel6000DescriptionsToolStripMenuItem.Visible = ppms.Enabled

        'Start log file off:
        SetLoggingStatus("Off")
        EnablePDORead(True)

        'Set display mode from settings:
        SetBeginnerMode(My.Settings.BeginnerMode)
        SetDisplayByteOffsetColumn(My.Settings.DisplayByteOffsetColumn)
        SetDisplayFormatColumn(My.Settings.DisplayFormatColumn)
        SetAutomaticRowAddition(My.Settings.AutomaticRowAddition)
        SetBoldStatusOnReadAndWrite(My.Settings.BoldStatusOnReadAndWrite)

        'Load log file:
        SetLogFile(My.Settings.LogFilePath & "\CANOpener.dat")

        'Check for and open *.cop file from command line:
        Dim commandArgs() As String = Environment.GetCommandLineArgs()
        Dim commandLineFileOpened As Boolean = False
        ' Element 0 is the program path, so the file to open is element 1. Any later arguments are
        ' ignored.
        If commandArgs.Count > 1 Then
            commandLineFileOpened = TryOpenCANOpenerFileFromFullPath(commandArgs(1))
        End If
        If Not commandLineFileOpened And My.Settings.BeginnerMode Then
            'Add blank row for use in Beginner Mode:
            Dim newRow As DataGridViewRow = mainDGV.Rows(mainDGV.Rows.Add(1))
            ' As in AddRowWithValues: end the new row's edit so it can't commit a blank Enabled later.
            mainDGV.EndEdit()
            SetDefaultCellValues(newRow)
            'Clear edited (not sure if/why it's necessary):
            gridHasBeenEdited = False
        End If

        SetLoggingStatus("Off")

    End Sub

    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        'Verify if user wants to close. Only prompt if not a windows shutdown and the alt key is not pressed:
        If Not e.CloseReason.Equals(CloseReason.WindowsShutDown) AndAlso Not My.Computer.Keyboard.AltKeyDown AndAlso
                MsgBox("Close CANOpener?", MsgBoxStyle.OkCancel Or MsgBoxStyle.Question, "CANOpener") = MsgBoxResult.Cancel Then
            e.Cancel = True
        Else

            'Cancel timers and background workers but don't dispose: 
            'This stops them for "can not access disposed object" errors when timer
            'tick events are still acted on.
            timerForLogging.Enabled = False
            timerForStrobe.Enabled = False
            timerForTimedRead.Enabled = False
            ' CancelAsync only requests a stop. DoWork notices it before the next row.
            bgdWorkerForTimedRead.CancelAsync()
            bgdWorkerForLogging.CancelAsync()

            'Releases the data file:
            logFile.Dispose()
        End If

    End Sub

    Private Sub mainDGV_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles mainDGV.CellClick

        ' A row index of -1 means a header cell was clicked.
        If e.RowIndex > -1 Then

            'Read button pressed:
            If e.ColumnIndex = DGVColumns.ReadButton And RowIsReadable(e.RowIndex) Then
                ReadRowAndDisplayResult(e.RowIndex)
            ElseIf e.ColumnIndex = DGVColumns.WriteButton Then
                WriteRowAndDisplayResults(e.RowIndex)
            End If

        End If
    End Sub

    Private Sub mainDGV_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles mainDGV.CellEndEdit

        ValidateRow(e.RowIndex)
        ' Node ID, index/PDO number, Access and Enabled are the columns that feed the PDO
        ' list, so only edits to them rebuild it.
        If e.ColumnIndex = DGVColumns.Access Or e.ColumnIndex = ColIndex Or e.ColumnIndex = ColNode Or e.ColumnIndex = DGVColumns.Enabled Then
            'Build PDO list on certain columns if edit changed:
            BuildPDOList()
        End If

    End Sub

    Private Sub mainDGV_DefaultValuesNeeded(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewRowEventArgs) Handles mainDGV.DefaultValuesNeeded

        'This event is fired when a new row is added to a DataGridView.

        'Set default values for all cells in current row:
        If e.Row.Index = 0 Then
            'Use blank template for first row:
            SetDefaultCellValues(e.Row)
        ElseIf mainDGV.Item(ColHeader, e.Row.Index - 1).Value Then
            ' When the row above is a header (heading flag set), the new row is also made a header
            ' and takes its description.
            SetRowAsHeader(e.Row.Index, True, mainDGV.Item(ColDescription, e.Row.Index - 1).Value)
        Else
            'Else new row should come with default values of previous row if not first row:
            For column As DGVColumns = DGVColumns.Enabled To DGVColumns.WriteStatus
                If column = DGVColumns.SubIndex Then
                    'SDO subindex should auto increment on add row:
                    Dim subIX As Short
                    ' The subindex is parsed as hex after "0x" is removed, and the new row gets
                    ' the next value. For example, "0x0A" gives 10, and the new row gets "0x" &
                    ' Hex(11) = "0xB". Hex does not pad, so leading zeros are lost. If the parse
                    ' fails, the previous row's text is copied unchanged.
                    If Short.TryParse(Replace(CStr(mainDGV.Item(ColSubindex, e.Row.Index - 1).Value), "0x", ""), NumberStyles.HexNumber, CultureInfo.InvariantCulture, subIX) Then
                        e.Row.Cells(ColSubindex).Value = "0x" & Hex(subIX + 1)
                    Else
                        e.Row.Cells(ColSubindex).Value =
                            mainDGV.Item(ColSubindex, e.Row.Index - 1).Value
                    End If
                Else
                    e.Row.Cells(column).Value =
                        mainDGV.Item(column, e.Row.Index - 1).Value
                End If
            Next
        End If


    End Sub

    Private Sub mainDGV_EditingControlShowing(
    ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles mainDGV.EditingControlShowing

        'This sub allows the access comboBox validation code to
        'be run immediately when a comboBox option is changed in cells with comboBoxes
        'as opposed to waiting for the DataGridView to loose focus

        If TypeOf e.Control Is ComboBox Then
            Dim CB As ComboBox = CType(e.Control, ComboBox)
            If CB IsNot Nothing Then
                ' The grid reuses its editing control, so the handler is attached once only.
                RemoveHandler CB.SelectedIndexChanged, AddressOf accessComboBox_SelectedIndexChanged
                AddHandler CB.SelectedIndexChanged, AddressOf accessComboBox_SelectedIndexChanged
            End If
        End If
    End Sub

    Private Sub mainDGV_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles mainDGV.CellValueChanged

        'Propigate header states on Enabled column edit:
        If e.RowIndex >= 0 AndAlso e.ColumnIndex = DGVColumns.Enabled AndAlso mainDGV.Item(ColHeader, e.RowIndex).Value Then
            Dim RowIX As Integer = e.RowIndex + 1
            Dim EnabledVal As Boolean = mainDGV.Item(DGVColumns.Enabled, e.RowIndex).Value
            While RowIX < mainDGV.Rows.Count
                If mainDGV.Item(ColHeader, RowIX).Value Then Exit While
                mainDGV.Item(DGVColumns.Enabled, RowIX).Value = EnabledVal
                RowIX += 1
            End While
        End If

        'Set window header indicating changes available after edit, except for
        'certain columns that don't represent a change to what needs saving:
        If saveColumnIndices.Contains(e.ColumnIndex) And
                e.ColumnIndex <> ColReadData And
                e.ColumnIndex <> ColReadStatus Then
            SetWindowHeader(True)
        End If

    End Sub

    Private Sub mainDGV_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles mainDGV.CurrentCellDirtyStateChanged
        ' Check box edits otherwise stay uncommitted until the cell loses focus. Committing here
        ' makes CellValueChanged, and with it the header cascade, run on the click itself.
        If mainDGV.CurrentCell.ColumnIndex = DGVColumns.Enabled Then
            'Commit check box changes right away:
            mainDGV.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If

    End Sub

    Private Sub mainDGV_RowsAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles mainDGV.RowsAdded

        'Change save window header, build PDO list:
        SetWindowHeader(True)
        BuildPDOList()

    End Sub

    Private Sub mainDGV_RowsRemoved(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsRemovedEventArgs) Handles mainDGV.RowsRemoved

        'Change save window header, build PDO list:
        SetWindowHeader(True)
        BuildPDOList()

    End Sub

    Private Sub accessComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        'Perform code runed when comboBox selected value is changed whether Grid is exited or not:
        Dim selectedAccess As String = CType(sender, DataGridViewComboBoxEditingControl).EditingControlFormattedValue.ToString
        ' The editing control's event has no row index, so the current row is the row being
        ' edited.
        SetRowForAccess(mainDGV.CurrentRow.Index, selectedAccess)

    End Sub

    Private Sub OffToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OffToolStripMenuItem.Click
        EnableDisplayLogging(False, 1, OffToolStripMenuItem)
        OffToolStripMenuItem.Checked = True
    End Sub

    Private Sub OneSecondToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OneSecondToolStripMenuItem.Click
        EnableDisplayLogging(True, 1000, OneSecondToolStripMenuItem)
    End Sub

    Private Sub ThreeSecondsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ThreeSecondsToolStripMenuItem.Click
        EnableDisplayLogging(True, 3000, ThreeSecondsToolStripMenuItem)
    End Sub

    Private Sub TenSecondsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TenSecondsToolStripMenuItem.Click
        EnableDisplayLogging(True, 10000, TenSecondsToolStripMenuItem)
    End Sub

    Private Sub CustomToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CustomToolStripMenuItem.Click
        Dim NewInterval As String
        Dim ms As Integer
        NewInterval = InputBox("Logging interval: ", "Logging Interval", "3")
        ' InputBox returns an empty string on Cancel, which leaves the interval unchanged.
        If NewInterval <> "" Then
            'verify new interval. If OK, start it.
            If TestInterval(NewInterval, ms) Then
                EnableDisplayLogging(True, ms, CustomToolStripMenuItem)
                'Set custom menu item text:
                CustomToolStripMenuItem.Text = "Custom (" &
                    Format(ms / 1000, "0.###") & " sec) ..."
            End If
        End If
    End Sub

    Private Sub timerForTimedRead_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timerForTimedRead.Tick

        'Only handle timer click if worker not busy. Ignore if busy.
        'That way, the call to the Post_Edit function is not executed while editing the cell content
        'which could cause an exception and block up the code if a read value is not numeric.
        If bgdWorkerForTimedRead.IsBusy Then
            ' A tick that arrives during a pass is not dropped. This flag makes RunWorkerCompleted
            ' start exactly one more pass, so any number of missed ticks collapse into a single
            ' rerun.
            displayReadRequestReceivedWhileWorkerBusy = True
            Exit Sub
        Else
            HandleEditsAndRunbgdWorkerForTimedRead()
        End If

    End Sub

    ''' <summary>
    ''' Runs on the worker thread. Each row's result goes to OnSDOReadCompleted through BeginInvoke,
    ''' so the grid is updated on the UI thread. BeginInvoke does not wait, so the loop moves on to
    ''' the next row at once.
    ''' </summary>
    Private Sub bgdWorkerForTimedRead_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgdWorkerForTimedRead.DoWork

        Dim worker As BackgroundWorker = CType(sender, BackgroundWorker)

        ' A copy of the row list, made on the UI thread, is walked, so rows added or removed there
        ' during the pass don't end it; a row removed meanwhile (Index -1) is passed over.
        For Each row As DataGridViewRow In CType(Invoke(New Func(Of DataGridViewRow())(Function() mainDGV.Rows.Cast(Of DataGridViewRow)().ToArray())), DataGridViewRow())
            ' Cancellation is checked once per row. A pending cancel stops the pass before the
            ' next row, never in the middle of a ReadRow call.
            If worker.CancellationPending Then
                e.Cancel = True
                Exit Sub
            End If
            If row.Index >= 0 AndAlso (RowIsEnabled(row.Index) And RowIsReadable(row.Index)) Then
                Dim rr As ReadResult
                ' The row being edited is not read. It gets the no-data text and a status asking
                ' the user to leave the cell, so a timed read never lands in a cell that is being
                ' typed in.
                If row.Index = EditingRowIndex Then
                    rr.value = NO_DATA_STRING
                    rr.status = "Editing. Exit cell to commit edits."
                Else
                    rr = ReadRow(row.Index)
                End If
                BeginInvoke(New EventArgsDelegate(AddressOf OnSDOReadCompleted), New CANReadEventArgs(row.Index, rr))
            End If
        Next

    End Sub

    Private Sub bgdWorkerForTimedRead_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgdWorkerForTimedRead.RunWorkerCompleted

        ' The rerun is skipped when the pass was cancelled. This way the CancelAsync in
        ' FormClosing does not start a new read on a closing form.
        If displayReadRequestReceivedWhileWorkerBusy And Not e.Cancelled Then
            displayReadRequestReceivedWhileWorkerBusy = False
            HandleEditsAndRunbgdWorkerForTimedRead()
        End If

    End Sub

    Private Sub mainDGV_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles mainDGV.MouseUp
        ' This point is kept for Copy Selected To End, which uses it to find the right-clicked row
        ' when no rows are selected.
        clickPoint = New Point(e.X, e.Y)
    End Sub

    Private Sub EnableSelectedRowsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EnableSelectedRowsToolStripMenuItem.Click

        'Enable the check box column:
        If TestGridEditingAllowedAndShowMessage() Then
            For Each selectedRow As DataGridViewRow In mainDGV.SelectedRows
                selectedRow.Cells(ColEnable).Value = True
            Next
            ' RefreshEdit makes a cell that is being edited show the value set in code.
            mainDGV.RefreshEdit()
        End If

    End Sub

    Private Sub DisableSelectedRowsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DisableSelectedRowsToolStripMenuItem.Click

        'Disable the check box column:
        If TestGridEditingAllowedAndShowMessage() Then
            For Each selectedRow As DataGridViewRow In mainDGV.SelectedRows
                selectedRow.Cells(ColEnable).Value = False
            Next
            mainDGV.RefreshEdit()
        End If

    End Sub

    Private Sub SetNodeForSelectedRowsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetNodeForSelectedRowsToolStripMenuItem.Click

        'Get input dialog reply:
        If TestGridEditingAllowedAndShowMessage() Then
            Dim newNodeID As String
            newNodeID = InputBox("Enter Node ID:", "Edit Node ID", mainDGV.CurrentRow.Cells(ColNode).Value)
            'Set Node ID for selected grid rows:
            If newNodeID <> "" Then
                For Each selectedRow As DataGridViewRow In mainDGV.SelectedRows
                    'Don't change header rows:
                    If Not selectedRow.Cells(ColHeader).Value Then
                        selectedRow.Cells(ColNode).Value = newNodeID
                        ValidateRow(selectedRow.Index)
                    End If
                Next
                mainDGV.RefreshEdit()
            End If
        End If
    End Sub

    Private Sub SetIndexForSelectedRowsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetIndexForSelectedRowsToolStripMenuItem.Click

        'Get input dialog reply:
        If TestGridEditingAllowedAndShowMessage() Then
            Dim newSDOIndex As String
            newSDOIndex = InputBox("Enter SDO Index:", "Edit SDO Index", mainDGV.CurrentRow.Cells(ColIndex).Value)
            'Set SDO Index for selected grid rows:
            If newSDOIndex <> "" Then
                For Each selectedRow As DataGridViewRow In mainDGV.SelectedRows
                    'Don't change header rows:
                    If Not selectedRow.Cells(ColHeader).Value Then
                        selectedRow.Cells(ColIndex).Value = newSDOIndex
                        ValidateRow(selectedRow.Index)
                    End If
                Next
                mainDGV.RefreshEdit()
            End If
        End If

    End Sub

    Private Sub AddRowToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddRowToolStripMenuItem.Click

        If TestGridEditingAllowedAndShowMessage() Then
            AddRowWithValues(True, "", "", "", "", "Unknown", 0, "Decimal", "", "", "", "", "RW", False, False, -1)
        End If

    End Sub

    Private Sub CopySelectedToEndToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopySelectedToEndToolStripMenuItem.Click

        'Copy selected columns and paste at end:
        If TestGridEditingAllowedAndShowMessage() Then
            If mainDGV.SelectedRows.Count = 0 Then
                'Add single row from right click:
                Dim clickedRow As Integer = mainDGV.HitTest(clickPoint.X, clickPoint.Y).RowIndex
                ' HitTest returns -1 when the click missed every row; that case and the blank new
                ' row are skipped.
                If clickedRow >= 0 AndAlso Not mainDGV.Rows(clickedRow).IsNewRow Then mainDGV.Rows.Add(CopyRowWithValues(mainDGV.Rows(clickedRow)))
            Else
                ' SelectedRows is not in grid order, so rows are sorted by index to keep their
                ' order when appended. Each Add raises RowsAdded, which marks the window changed
                ' and rebuilds the PDO list.
                For Each selectedRow As DataGridViewRow In From row As DataGridViewRow In mainDGV.SelectedRows Order By row.Index
                    mainDGV.Rows.Add(CopyRowWithValues(selectedRow))
                Next
            End If
        End If

    End Sub

End Class
