Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then logFile.Dispose()
            If disposing AndAlso (components IsNot Nothing) Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private Sub SetRowAsHeader(ByVal rowIndex As Integer, ByVal enabled As Boolean, ByVal headerText As String)

        ' Set cell types as text cell since these cells will never be used as button, combo, or check cells
        SetCellAsRowHeaderTextCell(rowIndex, ColType)
        SetCellAsRowHeaderTextCell(rowIndex, ColAccess)
        SetCellAsRowHeaderTextCell(rowIndex, ColReadSubmit)
        SetCellAsRowHeaderTextCell(rowIndex, ColWriteSubmit)
        SetCellAsRowHeaderTextCell(rowIndex, ColFormat)

        ' Set cell values
        With mainDGV.Rows(rowIndex)
            .Cells(ColEnable).Value = enabled
            .Cells(ColNode).Value = ""
            .Cells(ColDescription).Value = headerText
            .Cells(ColIndex).Value = ""
            .Cells(ColSubindex).Value = ""
            .Cells(ColByteOffset).Value = ""
            .Cells(ColReadData).Value = ""
            .Cells(ColReadStatus).Value = ""
            .Cells(ColWriteData).Value = ""
            .Cells(ColWriteStatus).Value = ""
            .Cells(ColHeader).Value = True
            .Cells(ColHighlight).Value = False

            ' Set cell styles
            .ReadOnly = True
            .DefaultCellStyle = headingStyle
            .Cells(ColDescription).ReadOnly = False
            .Cells(ColEnable).ReadOnly = False
            ' This style is set after DefaultCellStyle so the description stays bold.
            .Cells(ColDescription).Style = boldHeadingStyle

        End With

    End Sub

    ''' <summary>
    ''' The cell object is replaced, so the old cell's type and value are dropped before the value
    ''' is cleared.
    ''' </summary>
    Private Sub SetCellAsRowHeaderTextCell(ByVal rowIndex As Integer, ByVal columnIndex As Integer)
        '   Sets the specified cell in a header row to be a text cell with no contents
        Me.mainDGV.Item(columnIndex, rowIndex) = New DataGridViewTextBoxCell
        Me.mainDGV.Item(columnIndex, rowIndex).Value = ""
    End Sub

    Private Sub SetRowForAccess(ByVal rowIndex As Integer, ByVal access As String)
        '   Sets the given cell values on this row based on the access type specified
        '   Sets read and write submit button text and sets read and write cell styles

        Dim highlighted As Boolean = mainDGV.Item(ColHighlight, rowIndex).Value ' Set local variable
        With mainDGV.Rows(rowIndex)
            ' Header rows hold text cells in the submit columns, so they are skipped here; the
            ' button cell casts below would fail on them.
            If Not CBool(.Cells(ColHeader).Value) Then
                Dim readSubmitCell As DataGridViewButtonCell = .Cells(ColReadSubmit)
                Dim writeSubmitCell As DataGridViewButtonCell = .Cells(ColWriteSubmit)
                ' An access string that matches no case leaves the row unchanged.
                Select Case access
                    Case "RW"
                        readSubmitCell.Value = "Read"
                        writeSubmitCell.Value = "Write"
                        EnableCell(.Cells(ColNode), True, True, highlighted)
                        EnableCell(.Cells(ColSubindex), True, True, highlighted)
                        EnableCell(.Cells(ColReadData), True, False, highlighted)
                        EnableCell(.Cells(ColReadStatus), True, False, highlighted)
                        EnableCell(.Cells(ColWriteData), True, True, highlighted)
                        EnableCell(.Cells(ColWriteStatus), True, False, highlighted)
                    Case "RO"
                        readSubmitCell.Value = "Read"
                        writeSubmitCell.Value = NO_DATA_STRING
                        EnableCell(.Cells(ColNode), True, True, highlighted)
                        EnableCell(.Cells(ColSubindex), True, True, highlighted)
                        EnableCell(.Cells(ColReadData), True, False, highlighted)
                        EnableCell(.Cells(ColReadStatus), True, False, highlighted)
                        EnableCell(.Cells(ColWriteData), False, True, highlighted)
                        EnableCell(.Cells(ColWriteStatus), False, False, highlighted)
                        ' The write status is cleared so a stale result does not stay on a row
                        ' that can no longer be written.
                        mainDGV.Item(ColWriteStatus, rowIndex).Value = ""
                    Case "WO"
                        readSubmitCell.Value = NO_DATA_STRING
                        writeSubmitCell.Value = "Write"
                        EnableCell(.Cells(ColNode), True, True, highlighted)
                        EnableCell(.Cells(ColSubindex), True, True, highlighted)
                        EnableCell(.Cells(ColReadData), False, False, highlighted)
                        EnableCell(.Cells(ColReadStatus), False, False, highlighted)
                        EnableCell(.Cells(ColWriteData), True, True, highlighted)
                        EnableCell(.Cells(ColWriteStatus), True, False, highlighted)
                        mainDGV.Item(ColReadStatus, rowIndex).Value = ""
                        mainDGV.Item(ColReadData, rowIndex).Value = ""
                    Case "PDO"
                        readSubmitCell.Value = NO_DATA_STRING
                        writeSubmitCell.Value = NO_DATA_STRING
                        EnableCell(.Cells(ColNode), True, True, highlighted)
                        EnableCell(.Cells(ColSubindex), False, True, highlighted)
                        EnableCell(.Cells(ColReadData), True, False, highlighted)
                        EnableCell(.Cells(ColReadStatus), True, False, highlighted)
                        EnableCell(.Cells(ColWriteData), False, True, highlighted)
                        EnableCell(.Cells(ColWriteStatus), False, False, highlighted)
                        mainDGV.Item(ColWriteStatus, rowIndex).Value = ""
                        ' The tip is shown at most once per session, never while a file is being
                        ' opened, and only in beginner mode.
                        If byteOffsetTipHasBeenDisplayed = False And openingCANOpenerFile = False And My.Settings.BeginnerMode Then

                            toolTipMenu.Show(String.Empty, mainMenu, 0)
                            ' The tip is shown for 10000 ms.
                            toolTipMenu.Show("Select 'Options->Display Byte Offset Column' to display" & vbNewLine & _
                                             "the byte offset, which is used to look at different parts " & vbNewLine & _
                                             "of the PDO data.", mainMenu, 95, 10, 10000)
                            byteOffsetTipHasBeenDisplayed = True
                        End If
                    Case "PPMS"
                        readSubmitCell.Value = "Read"
                        writeSubmitCell.Value = NO_DATA_STRING
                        EnableCell(.Cells(ColNode), False, True, highlighted)
                        EnableCell(.Cells(ColSubindex), False, True, highlighted)
                        EnableCell(.Cells(ColReadData), True, False, highlighted)
                        EnableCell(.Cells(ColReadStatus), True, False, highlighted)
                        EnableCell(.Cells(ColWriteData), False, True, highlighted)
                        EnableCell(.Cells(ColWriteStatus), False, False, highlighted)
                        mainDGV.Item(ColWriteStatus, rowIndex).Value = ""
                End Select
            End If
        End With
    End Sub

    ''' <summary>
    ''' When setReadAccess is False, ReadOnly is left as it is and only the style changes.
    ''' </summary>
    Private Sub EnableCell(ByVal dc As DataGridViewCell, ByVal enabled As Boolean, _
                            ByVal setReadAccess As Boolean, ByVal highlighted As Boolean)
        ' Update submit cell status
        If setReadAccess Then dc.ReadOnly = Not enabled

        ' Update cell style
        If enabled Then
            dc.Style = If(highlighted, highlightStyle, normalStyle)
        Else
            dc.Style = disabledStyle
        End If
    End Sub

    Private Sub HighlightSelectedRows(ByVal highlighted As Boolean)
        ' Set the ColHighlight column (hidden column used to store highlight state),
        ' set the description cell style to highlighted or normal,
        ' and validate the row. This routine only affects non-header rows.

        For Each selectedRow As DataGridViewRow In mainDGV.SelectedRows
            If Not CBool(selectedRow.Cells(ColHeader).Value) Then
                selectedRow.Cells(ColHighlight).Value = highlighted
                selectedRow.Cells(ColDescription).Style = If(highlighted, highlightStyle, normalStyle)
                ValidateRow(selectedRow.Index)
            End If
        Next
    End Sub

    Friend Sub AddRowWithValues(ByVal enabled As String, ByVal node As String, ByVal index As String, _
                                ByVal subindex As String, ByVal description As String, ByVal type As String, _
                                ByVal byteOffset As String, _
                                ByVal format As String, ByVal readData As String, _
                                ByVal readStatus As String, ByVal writeData As String, ByVal writeStatus As String, _
                                ByVal access As String, ByVal isHeading As Boolean, ByVal isHighlighted As Boolean, _
                                Optional ByVal atIndex As Integer = -1)

        Dim newRow As Integer
        If atIndex >= 0 Then
            ' An index past the end is clamped, so the row is appended. A negative index also
            ' appends.
            If atIndex > mainDGV.Rows.Count Then atIndex = mainDGV.Rows.Count
            mainDGV.Rows.Insert(atIndex, 1)
            newRow = atIndex
        Else
            newRow = mainDGV.Rows.Add()
        End If
        ' A first row becomes the current cell in edit mode (EditOnEnter); ending that edit now
        ' keeps it from later committing the blank row's Enabled over the value set below.
        mainDGV.EndEdit()

        Dim enabledBool As Boolean = False
        ' Text that cannot be parsed as a Boolean leaves the row disabled.
        Boolean.TryParse(enabled, enabledBool)

        If isHeading Then
            SetRowAsHeader(newRow, enabledBool, description)
        Else

            ' Make sure this is not a row that was inadvertently marked as a heading by earlier program versions
            mainDGV.Item(ColHeader, newRow).Value = False
            ' Set cells to values from file, validating and setting to a default if necessary
            mainDGV.Rows(newRow).Cells(ColEnable).Value = enabledBool
            mainDGV.Rows(newRow).Cells(ColNode).Value = node
            mainDGV.Rows(newRow).Cells(ColIndex).Value = index
            mainDGV.Rows(newRow).Cells(ColSubindex).Value = subindex
            mainDGV.Rows(newRow).Cells(ColDescription).Value = description
            Dim typeColumn As DataGridViewComboBoxColumn = mainDGV.Columns(ColType)
            ' Combo box cells accept only values in their item list, so unknown type, format and
            ' access values fall back to fixed defaults.
            If Not typeColumn.Items.Contains(type) Then type = "Unknown"
            mainDGV.Rows(newRow).Cells(ColType).Value = type
            mainDGV.Rows(newRow).Cells(ColByteOffset).Value = byteOffset
            Dim formatColumn As DataGridViewComboBoxColumn = mainDGV.Columns(ColFormat)
            If Not formatColumn.Items.Contains(format) Then format = "Decimal"
            mainDGV.Rows(newRow).Cells(ColFormat).Value = format
            mainDGV.Rows(newRow).Cells(ColReadData).Value = readData
            mainDGV.Rows(newRow).Cells(ColReadStatus).Value = readStatus
            mainDGV.Rows(newRow).Cells(ColWriteData).Value = writeData
            mainDGV.Rows(newRow).Cells(ColWriteStatus).Value = writeStatus
            Dim accessColumn As DataGridViewComboBoxColumn = mainDGV.Columns(ColAccess)
            If Not accessColumn.Items.Contains(access) Then access = "RW"
            mainDGV.Rows(newRow).Cells(ColAccess).Value = access
            mainDGV.Rows(newRow).Cells(ColReadSubmit).Value = "Read"
            mainDGV.Rows(newRow).Cells(ColWriteSubmit).Value = "Write"
            ' New rows start with read and write ages of 0.
            mainDGV.Rows(newRow).Cells(ColReadAge).Value = 0
            mainDGV.Rows(newRow).Cells(ColWriteAge).Value = 0
            mainDGV.Rows(newRow).Cells(ColHighlight).Value = isHighlighted
            If isHighlighted Then mainDGV.Rows(newRow).Cells(ColDescription).Style = highlightStyle
        End If

        ValidateRow(newRow)
        tbAutoReadStatus.Select()


    End Sub

    ''' <summary>
    ''' The tail is lower-cased before it is compared, so the extension must be passed in lower
    ''' case. With ".dat", "run.DAT" is kept and "run" becomes "run.dat"; a name shorter than the
    ''' extension always gets it appended.
    ''' </summary>
    Friend Shared Sub AddExtensionIfNeeded(ByRef fileName As String, ByVal extension As String)
        ' Appends the extension to the file name if it's not given
        If fileName.Length < extension.Length Then
            fileName = fileName & extension
        Else
            Select Case fileName.Substring(fileName.Length - extension.Length).ToLower
                Case extension
                Case Else
                    fileName = fileName & extension
            End Select
        End If
    End Sub

    ''' <summary>
    ''' A cell stays read-only while its row or its own flag is read-only, so re-enabling the
    ''' columns does not undo settings made by SetRowAsHeader or EnableCell.
    ''' </summary>
    Private Sub EnableDataGridViewEditing(ByVal enabled As Boolean)
        ' Set columns to editable or not editable.
        ' The Enabled, write data and Write button columns are always editable.
        For Each dc As DataGridViewColumn In mainDGV.Columns
            dc.ReadOnly = Not enabled
        Next
        ' These three columns stay editable even while logging, so values can still be written.
        mainDGV.Columns(ColEnable).ReadOnly = False
        mainDGV.Columns(ColWriteData).ReadOnly = False
        mainDGV.Columns(ColWriteSubmit).ReadOnly = False
        ' The result columns stay read-only, as MainForm_Load set them.
        mainDGV.Columns(ColReadData).ReadOnly = True
        mainDGV.Columns(ColReadStatus).ReadOnly = True
        mainDGV.Columns(ColWriteStatus).ReadOnly = True

    End Sub


    Private Sub SetSaveFile(ByVal fileAndPath As String)

        saveFileName = fileAndPath
        SetWindowHeader(False)

    End Sub

    Private Sub SetWindowHeader(ByVal unsavedEdits As Boolean)

        ' gridHasBeenEdited is only set here and never cleared here.
        If unsavedEdits Then gridHasBeenEdited = True

        Dim newText As String = ""
        If saveFileName = "" Then
            newText = "CANOpener"
        Else
            ' The "*" for unsaved edits appears only when a save file name exists.
            If unsavedEdits Then newText = "*"
            newText = newText & System.IO.Path.GetFileName(saveFileName) & " - " & "CANOpener"
        End If

        If can.IsSimulating Then newText = newText & "   **Simulating**"
        Me.Text = newText
    End Sub

    Private Sub EnableDisplayLogging(ByVal enable As Boolean, ByVal interval_msec As Integer, ByRef menuItemToCheck As ToolStripMenuItem)
        ' Enables or disables timed reading at the given interval
        Dim tsmi As ToolStripMenuItem

        ' Clear checks from other interval menu items
        For Each tsmi In DisplayLoggingToolStripMenuItem.DropDownItems
            tsmi.Checked = False
        Next

        ' Set menu item checked and reset text on custom item back to original
        menuItemToCheck.Checked = True
        CustomToolStripMenuItem.Text = "Custom..."

        ' Set interval and enable state
        timerForTimedRead.Interval = interval_msec
        timerForTimedRead.Enabled = enable

        If enable Then
            ' The worker is started only when it is idle, so enabling twice does not start a
            ' second run.
            If Not bgdWorkerForTimedRead.IsBusy Then bgdWorkerForTimedRead.RunWorkerAsync()
            ' For example, 1500 ms is shown as "1.5 sec" and 250 ms as "0.25 sec".
            Me.tbAutoReadStatus.Text = "Auto Read: On (" & Format(interval_msec / 1000, "0.###") & " sec)"
        Else
            ' CancelAsync only asks the worker to stop. The worker must check for cancellation,
            ' and the worker must allow cancellation or this call throws.
            bgdWorkerForTimedRead.CancelAsync()
            Me.tbAutoReadStatus.Text = "Auto Read: Off"
        End If
    End Sub

    ''' <summary>
    ''' The row index is a Short, so passing a row index above 32767 throws OverflowException when
    ''' the function is called.
    ''' </summary>
    Private Function TestRowHasValidDescription(ByVal rowIndex As Short) As Boolean
        ' Tests to make sure specified row (0 based) has a non-blank description without quotes
        ' Selects row if not valid
        Dim description As String = mainDGV.Item(ColDescription, rowIndex).Value
        ' Every result other than Success ends by selecting the row and returning False, even
        ' after sanitizing, so the caller has to test again.
        Select Case MultiVuDataFile.TestLabel(description)
            Case MultiVuDataFile.LabelResult.Success
                Return True
            Case MultiVuDataFile.LabelResult.Blank, MultiVuDataFile.LabelResult.OnlySpaces
                MsgBox("Descriptions must not be blank or contain only spaces. Enter non-blank descriptions for all rows.", MsgBoxStyle.Critical, "CANOpener Error")
            Case MultiVuDataFile.LabelResult.ContainsQuotes
                If MsgBox("Descriptions must not contain quotes: " & vbNewLine & description & vbNewLine & vbNewLine & "Would you like to sanitize the descriptions?", MsgBoxStyle.YesNo + MsgBoxStyle.Critical, "CANOpener Error") = MsgBoxResult.Yes Then
                    SanitizeDescriptions()
                End If
        End Select
        ' Tests failed, go to offending row and exit
        mainDGV.FirstDisplayedScrollingRowIndex = rowIndex
        mainDGV.ClearSelection()
        mainDGV.Rows(rowIndex).Selected = True
        Return False
    End Function

    Private Function TestReadyForLogging() As Boolean
        ' Perform checks to see if app is ready to write to a log
        ' Deletes existing log file if requested by user
        SetAutomaticRowAddition(False)
        HandleCellEdits(True, True)
        ' Test rows to make sure they have valid descriptions
        For Each row As DataGridViewRow In mainDGV.Rows
            If Not TestRowHasValidDescription(row.Index) Then Return False
        Next

        ' Enforce overwrite checkbox
        If loggingFrm.cbOverwriteLogFile.Checked Then
            ' Overwrite existing file
            If MsgBox("Overwrite existing file?", MsgBoxStyle.OkCancel + MsgBoxStyle.Critical + MsgBoxStyle.Question, "Overwrite file?") = MsgBoxResult.Ok Then
                ' The file is deleted only after confirmation; Cancel aborts the start. If the box
                ' is unchecked, the existing file is kept.
                If IO.File.Exists(LogFilePathAndName) Then
                    IO.File.Delete(LogFilePathAndName)
                End If
            Else
                Return False
            End If
        End If

        ' Set columns here to prevent problems if grid layout is changed during stop time.
        ' A log file title of "" is OK since this will format the same as the existing file.
        logFile = New MultiVuDataFile

        ' Set up columns
        Dim startOfHeadingDesc As String = ""
        For Each row As DataGridViewRow In mainDGV.Rows
            ' Heading rows add no column. Their description is passed as the group for the rows
            ' that follow; rows before the first heading get "".
            If row.Cells(ColHeader).Value Then
                ' Current row is a heading
                startOfHeadingDesc = row.Cells(ColDescription).Value
            Else
                ' Column keys come from the row index, so rows must not move or change while
                ' logging; StartLogging turns off drag-drop and editing for this reason.
                logFile.AddColumn(DataFileKeyFromRow(row.Index), _
                                    row.Cells(ColDescription).Value, _
                                    TStartupAxisType.mvStartupAxisNone, _
                                    TScaleType.mvLinearScale, _
                                    False, _
                                    startOfHeadingDesc)
            End If
        Next

        ' Add alarm column
        logFile.AddColumn("Alarm", _
                          TStartupAxisType.mvStartupAxisNone, _
                          TScaleType.mvLinearScale, _
                          False, _
                          "")

        ' Write file header
        Try
            ' Only MultiVuFileException is turned into a message; other exceptions reach the
            ' caller.
            logFile.CreateFileAndWriteHeader(LogFilePathAndName, loggingFrm.tbLogFileTitle.Text, TTimeUnits.mvSeconds, TTimeMode.mvRelative)
        Catch ex As MultiVuFileException
            MsgBox(ex.Message, MsgBoxStyle.Critical, "File Error")
            Return False
        End Try

        Return True
    End Function

    Private Sub StartLogging()

        Dim interval_msec As Integer
        ' The interval is checked before TestReadyForLogging, because that step may delete the
        ' existing log file.
        If TestInterval(loggingFrm.tbLogReadIntervalSec.Text, interval_msec) Then
            If TestReadyForLogging() Then
                timerForLogging.Interval = interval_msec
                mainDGV.dragDropAllowed = False
                btnAcquireOne.Enabled = False
                EnableDataGridViewEditing(False)
                loggingFrm.EnableLogFileEditing(False)
                ' The timer is enabled only after editing is locked, because
                ' TestGridEditingAllowedAndShowMessage uses the timer state to decide whether
                ' logging is running.
                timerForLogging.Enabled = True
                SetLoggingStatus("On (" & Format(interval_msec / 1000, "0.###") & " sec)")
                If Not bgdWorkerForLogging.IsBusy Then bgdWorkerForLogging.RunWorkerAsync()
            End If
        End If

    End Sub

    Private Sub StopLogging()
        btnAcquireOne.Enabled = True
        EnableDataGridViewEditing(True)
        loggingFrm.EnableLogFileEditing(True)
        ' Disabling the timer here is what lets grid editing and SetAutomaticRowAddition work
        ' again.
        timerForLogging.Enabled = False
        mainDGV.dragDropAllowed = True
        SetLoggingStatus("Off")

        bgdWorkerForLogging.CancelAsync()
    End Sub

    Private Sub SetLoggingStatus(ByVal status As String)
        tbLogToFileStatus.Text = "Logging to File: " & status & ".   Log file: " & LogFilePathAndName()
    End Sub

    Private Function TestInterval(ByVal sInterval As String, ByRef interval_msec As Integer) _
                                    As Boolean
        ' Tests validity of interval and shows message if not valid
        Try
            ' The text is in seconds and parsed with the current culture. "0.5" gives 500 ms and
            ' "3600" gives 3600000 ms. Text that is not a number throws InvalidCastException, and
            ' very large values throw OverflowException; both are caught below.
            interval_msec = CInt(CSng(sInterval) * 1000)
            ' Only 1 to 3600000 ms is accepted. A value that rounds to 0 ms, such as 0.0004 s, is
            ' rejected.
            If interval_msec < 1 Or interval_msec > MaxInterval_sec * 1000 Then Throw New ArgumentOutOfRangeException
        Catch ex As Exception When TypeOf ex Is InvalidCastException Or TypeOf ex Is OverflowException Or TypeOf ex Is ArgumentOutOfRangeException
            MsgBox("Enter a valid value for the repeat interval (>0.001 and <=" & MaxInterval_sec & ").", MsgBoxStyle.Exclamation, "CANOpener Error")
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Quotes become spaces, so lengths stay the same; a description made only of quotes becomes
    ''' only spaces and still fails TestLabel.
    ''' </summary>
    Private Sub SanitizeDescriptions()
        ' Removes all quotes from the description cells in the DGV
        For Each row As DataGridViewRow In mainDGV.Rows
            If Convert.ToString(row.Cells(ColDescription).Value).Contains(ControlChars.Quote) Then
                row.Cells(ColDescription).Value = row.Cells(ColDescription).Value.ToString.Replace(ControlChars.Quote, " "c)
            End If
        Next
    End Sub

    Friend Function TestGridEditingAllowedAndShowMessage() As Boolean
        ' Tests whether grid editing is allowed.
        ' If editing is not allowed, returns false and shows message.
        ' Currently, grid editing is not allowed while logging is running.
        If timerForLogging.Enabled Then
            MsgBox("Adding, deleting, and editing rows is not allowed while logging to file.", MsgBoxStyle.Exclamation, "CANOpener Error")
            Return False
        Else
            Return True
        End If
    End Function


    Private Sub SetBeginnerMode(ByVal mode As Boolean)
        My.Settings.BeginnerMode = mode
        BeginnerModeToolStripMenuItem.Checked = My.Settings.BeginnerMode
    End Sub
    Private Sub SetDisplayByteOffsetColumn(ByVal mode As Boolean)
        My.Settings.DisplayByteOffsetColumn = mode
        DisplayByteOffsetColumnToolStripMenuItem.Checked = My.Settings.DisplayByteOffsetColumn
        mainDGV.Columns(ColByteOffset).Visible = My.Settings.DisplayByteOffsetColumn
    End Sub
    Private Sub SetDisplayFormatColumn(ByVal mode As Boolean)
        My.Settings.DisplayFormatColumn = mode
        DisplayFormatColumnToolStripMenuItem.Checked = My.Settings.DisplayFormatColumn
        mainDGV.Columns(ColFormat).Visible = My.Settings.DisplayFormatColumn
    End Sub
    Private Sub SetAutomaticRowAddition(ByVal mode As Boolean)
        ' Changes are refused, with a message, while logging is running.
        If TestGridEditingAllowedAndShowMessage() Then
            My.Settings.AutomaticRowAddition = mode
            AutomaticRowAdditionToolStripMenuItem.Checked = My.Settings.AutomaticRowAddition
            mainDGV.AllowUserToAddRows = My.Settings.AutomaticRowAddition
        End If
    End Sub
    Private Sub SetBoldStatusOnReadAndWrite(ByVal mode As Boolean)
        My.Settings.BoldStatusOnReadAndWrite = mode
        BoldStatusOnReadAndWriteToolStripMenuItem.Checked = My.Settings.BoldStatusOnReadAndWrite
        If Not My.Settings.BoldStatusOnReadAndWrite Then
            ' Reset all cell styles back to normal
            For Each row As DataGridViewRow In mainDGV.Rows
                row.Cells(ColReadStatus).Style = mainDGV.DefaultCellStyle
                row.Cells(ColWriteStatus).Style = mainDGV.DefaultCellStyle
            Next
        End If
    End Sub
    Friend Sub SetLogFile(ByVal logFileNameAndPath As String)
        ' Sets the log file path and name and saves the path to the settings.
        ' Changes relevant UI labels.

        AddExtensionIfNeeded(logFileNameAndPath, ".dat")
        ' Set log file path
        logFilePath = System.IO.Path.GetDirectoryName(logFileNameAndPath)
        My.Settings.LogFilePath = logFilePath
        ' Set log file name
        logFileName = System.IO.Path.GetFileName(logFileNameAndPath)

        SetLoggingStatus("Off")

    End Sub

    Friend Function LogFilePathAndName() As String
        ' Returns full path + file name
        Return logFilePath & "\" & logFileName
    End Function

    Private Sub UpdateAlarmCount()
        tbNumAlarms.Text = "Number of Alarms: " & alarmFrm.dgvEmcy.RowCount.ToString
    End Sub

    Private Sub EnablePDORead(ByVal enable As Boolean)
        Try
            canEvents.PDOReadEnabled = enable
        Catch ex As CANException
            MsgBox(GetErrorStringFromCANException(ex), MsgBoxStyle.Exclamation, "CANOpener Error")
        End Try
        ' The PDO grid is refreshed even when the change failed, so it shows the state actually in
        ' effect.
        pdoToolsFrm.UpdatePDOGridView()
    End Sub

    Private Sub BuildPDOList()
        ' Builds list containing nodes and index to listen for. 
        ' Note only PDO rows are read. Disabled rows are not read.
        Dim pdoList As New PDOList
        ' pdoRows is rebuilt in the same loop and order as pdoList, so matching positions refer to
        ' the same grid row.
        pdoRows.Clear()
        For Each row As DataGridViewRow In mainDGV.Rows
            ' A row is listened to only if its access is PDO, it is enabled, and its Valid
            ' cell is True.
            If row.Cells(ColAccess).Value = "PDO" And RowIsEnabled(row.Index) And row.Cells(DGVColumns.Valid).Value = True Then
                pdoList.Add(New PDOData(NodeFromRow(row.Index), IndexFromRow(row.Index)))
                pdoRows.Add(row)
            End If
        Next
        canEvents.SetPDOList(pdoList)
    End Sub

End Class
