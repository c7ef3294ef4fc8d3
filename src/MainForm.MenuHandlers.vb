Option Strict Off
Imports System.ComponentModel
Imports System.Globalization
Imports System.IO
Imports System.Text

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form
    'this portion of the MainForm class includes event handlers for all visible components
    'in the main form as well as functions that are directly related to the dgv
    'any functions that have to do with *connecting to* or *configuring* the CANOpener 
    'are located in frmMain_Connection.vb

    '======================================================================================
    '=====                                Right-Click Menu Code                       =====
    '======================================================================================
    Private Sub CopySelectedBelowToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopySelectedBelowToolStripMenuItem.Click
        If TestGridEditingAllowedAndShowMessage() = False Then Exit Sub

        'copy whole row
        Dim index As Integer = 0
        Dim r As Integer = 0

        'mainDGV.CurrentRow.Index is dependent on which cell is highlighted, so use selectedindex
        If mainDGV.SelectedRows.Count = 0 Then
            r = mainDGV.HitTest(clickPoint.X, clickPoint.Y).RowIndex
            If r < 0 OrElse mainDGV.Rows(r).IsNewRow Then Exit Sub 'cannot copy heading or newRow
            mainDGV.Rows.Insert(r + 1, CopyRowWithValues(mainDGV.Rows(r)))
        Else

            'insert after last selected row
            'this allows us to preserve previous insert/copy order on a multiple insert/copy
            For Each row As DataGridViewRow In mainDGV.SelectedRows
                If row.Index > index Then index = row.Index
            Next

            'go backwards through selection and copy to index + 1
            For Each row As DataGridViewRow In (From row1 As DataGridViewRow In mainDGV.SelectedRows Order By row1.Index Descending)
                mainDGV.Rows.Insert(index + 1, CopyRowWithValues(row))
            Next
        End If
    End Sub

    Private Sub InsertHeadingToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InsertHeadingToolStripMenuItem.Click
        If TestGridEditingAllowedAndShowMessage() = False Then Exit Sub
        Dim r As Integer = 0

        'mainDGV.CurrentRow.Index is dependent on which cell is highlighted, so use selectedindex
        For Each row As DataGridViewRow In mainDGV.SelectedRows
            If row.Index > r Then r = row.Index
        Next

        'add in a 'default' row
        AddRowWithValues(True, "", "", "", "---Heading---", NO_DATA_STRING, "0", "", "", "", "", "", "", True, False, r + 1)
    End Sub

    Private Sub DeleteSelectionToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteSelectionToolStripMenuItem.Click
        If TestGridEditingAllowedAndShowMessage() = False Then Exit Sub
        If MsgBox("Delete selected rows?", MsgBoxStyle.Question + MsgBoxStyle.OkCancel, "Confirm Deletion") <> MsgBoxResult.Ok Then Exit Sub
        For Each row As DataGridViewRow In mainDGV.SelectedRows
            If row.IsNewRow = False Then mainDGV.Rows.Remove(row)
        Next
    End Sub
    '======================================================================================
    '=====                                End Right-Click Menu Code                   =====
    '======================================================================================

    '======================================================================================
    '=====                                Main GUI Menu Code -- Commands Tab          =====
    '======================================================================================
    Private Sub AutomaticRowAdditionToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AutomaticRowAdditionToolStripMenuItem.Click
        SetAutomaticRowAddition(Not AutomaticRowAdditionToolStripMenuItem.Checked)
    End Sub

    Private Sub WriteSelectedSDOsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WriteSelectedSDOsToolStripMenuItem.Click
        WriteSelectedRowsAndDisplayResults()
    End Sub

    Private Sub ReadSelectedSDOsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReadSelectedSDOsToolStripMenuItem.Click
        ReadSelectedRowsAndDisplayResults()
    End Sub

    Private Sub HighlightSelectedRowsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HighlightSelectedRowsToolStripMenuItem.Click
        HighlightSelectedRows(True)
    End Sub

    Private Sub UnhighlightSelectedRowsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UnhighlightSelectedRowsToolStripMenuItem.Click
        HighlightSelectedRows(False)
    End Sub
    '======================================================================================
    '=====                                End Main GUI Menu Code                      =====
    '======================================================================================

    '======================================================================================
    '=====                                Main DataGridView (mainDGV) Code            =====
    '======================================================================================
    Private Sub mainDGV_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles mainDGV.KeyDown
        If e.KeyCode = Keys.Enter AndAlso e.Modifiers = Keys.None Then
            ReadSelectedRowsAndDisplayResults()
            e.Handled = True

            'pressing shift+enter actually calls both shiftenter-pressed and KeyDown with KeyCode enter and Modifiers shift

        ElseIf e.KeyCode = Keys.Enter AndAlso e.Modifiers = Keys.Shift Then
            WriteSelectedRowsAndDisplayResults()
            e.Handled = True
        End If
    End Sub

    Private Sub mainDGV_EnterPressed(ByVal sender As Object, ByVal e As System.EventArgs) Handles mainDGV.EnterPressed
        HandleCellEdits(True, False)

        ReadSelectedRowsAndDisplayResults()
    End Sub

    Private Sub mainDGV_ShiftEnterPressed(ByVal sender As Object, ByVal e As System.EventArgs) Handles mainDGV.ShiftEnterPressed
        HandleCellEdits(True, False)

        WriteSelectedRowsAndDisplayResults()
    End Sub

    Private Sub mainDGV_FileDropped(ByVal sender As Object, ByVal e As SDOAndPDODataGridView.FileDropEventArgs) Handles mainDGV.FileDropped
        If TestGridEditingAllowedAndShowMessage() = False Then Exit Sub
        For Each fileName As String In e.possibleFiles
            TryOpenCANOpenerFileFromFullPath(fileName)
        Next

        Me.Activate()
    End Sub
    '======================================================================================
    '=====                                End Main DataGridView (mainDGV) Code        =====
    '======================================================================================

    '======================================================================================
    '=====                                Main GUI Menu Code -- File Tab              =====
    '======================================================================================
    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        Me.Close()
    End Sub

    Private Sub OpenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenToolStripMenuItem.Click
        If TestGridEditingAllowedAndShowMessage() = False Then Exit Sub
        OpenConfigFile(False)
    End Sub

    Private Sub AppendToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AppendToolStripMenuItem.Click
        If TestGridEditingAllowedAndShowMessage() = False Then Exit Sub
        OpenConfigFile(True)
    End Sub

    Private Sub SaveToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveToolStripMenuItem.Click
        If saveFileName = "" Then
            ShowBrowseDialogAndSaveCANOpenerFile()
        Else
            SaveCANOpenerFile(saveFileName)
        End If
    End Sub

    Private Sub SaveAsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveAsToolStripMenuItem.Click
        ShowBrowseDialogAndSaveCANOpenerFile()
    End Sub

    Private Sub ExportToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportToolStripMenuItem.Click
        Using saveDialog As New SaveFileDialog
            saveDialog.Title = "Export"
            saveDialog.Filter = "QMAP files (*.qmap)|*.qmap|CANDataLogger files (*.cdl)|*.cdl"
            saveDialog.InitialDirectory = IIf(Directory.Exists(lastCOPFilePath), lastCOPFilePath, "C:")

            If saveDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then

                Dim fileName As String = saveDialog.FileName()
                Select Case saveDialog.FilterIndex
                    Case 1
                        AddExtensionIfNeeded(fileName, ".qmap")
                        WriteQMAPFile(fileName)
                    Case 2
                        AddExtensionIfNeeded(fileName, ".cdl")
                        WriteCDLFile(fileName)
                End Select

                SetLastCOPPath(Path.GetDirectoryName(fileName))
            End If
        End Using
    End Sub

    Private Sub DisplayFormatColumnToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DisplayFormatColumnToolStripMenuItem.Click
        SetDisplayFormatColumn(Not DisplayFormatColumnToolStripMenuItem.Checked)
    End Sub

    Private Sub DisplayByteOffsetColumnToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DisplayByteOffsetColumnToolStripMenuItem.Click
        SetDisplayByteOffsetColumn(Not DisplayByteOffsetColumnToolStripMenuItem.Checked)
    End Sub

    Private Sub DocumentationToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DocumentationToolStripMenuItem.Click
        If helpFrm.Visible = True Then
            helpFrm.Activate()
        Else
            helpFrm.Show(Me)
        End If
    End Sub

    Private Sub AboutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        Dim abForm As New AboutBox
        abForm.AppDetailsButton = True
        abForm.ShowDialog(Me)
    End Sub

    Private Sub FindToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FindToolStripMenuItem.Click
        If frmFind.Visible = True Then
            frmFind.Activate()
        Else
            frmFind.Show(Me)
        End If
    End Sub

    Private Sub FindNextToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FindNextToolStripMenuItem.Click
        frmFind.FindNextValueInGridWithWrap()
    End Sub
    '======================================================================================
    '=====                                End Main GUI Menu Code -- File Tab          =====
    '======================================================================================

    '======================================================================================
    '=====                                Main GUI Events -- Acquire Tab and FileLogger   =====
    '======================================================================================
    Private Sub btnViewLogFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnViewLogFile.Click
        logFile.OpenInMultiVu()
    End Sub

    Private Sub btnAcquireOne_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAcquireOne.Click
        'Read for this button is slightly different than for a regular click of the "ReadRows" button
        If TestReadyForLogging() = False Then Exit Sub

        acquiringOnce = True
        btnAcquireOne.Enabled = False
        loggingFrm.btnLogToFileStart.Enabled = False
        loggingFrm.btnLogToFileBrowse.Enabled = False
        SetLoggingStatus("Once")
        bgdWorkerForLogging.RunWorkerAsync(Me)
    End Sub

    Private Sub HandleLoggingEvent(ByVal sender As Object, ByVal e As FileLogForm.LoggingEventArgs) Handles loggingFrm.LoggingEvent
        Select Case e.action
            Case FileLogForm.LoggingActions.StartLogging
                StartLogging()
            Case FileLogForm.LoggingActions.StopLogging
                StopLogging()
            Case FileLogForm.LoggingActions.ViewFile
                logFile.OpenInMultiVu()
        End Select
    End Sub

    Private Sub timerForLogging_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timerForLogging.Tick
        If bgdWorkerForLogging.IsBusy = True Then
            logFileReadRequestReceivedWhileWorkerBusy = True
        Else
            bgdWorkerForLogging.RunWorkerAsync(Me)
        End If
    End Sub

    Private Sub bgdWorkerForLogging_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgdWorkerForLogging.DoWork
        'can't change any form elements inside bdgWorker (i.e. dgvRows() ); just read into an array and write to file
        Dim bgdWorker As BackgroundWorker = CType(sender, BackgroundWorker)

        Dim newRowForFile As New List(Of String)
        Dim requestedPDOs As PDOList = canEvents.GetRequestedPDOs()
        Dim logOnInterval As Boolean = (loggingFrm.rbPdoOnInterval.Checked Or loggingFrm.rbPdoBoth.Checked)
        For Each row As DataGridViewRow In mainDGV.Rows
            If bgdWorker.CancellationPending = True Then
                e.Cancel = True
                Exit Sub
            End If

            If RowIsEnabled(row.Index) Then
                If RowIsReadable(row.Index) Then
                    Dim result As ReadResult = ReadRow(row.Index)
                    'changed this to always add values for SDO rows
                    newRowForFile.Add(DataFileKeyFromRow(row.Index))
                    newRowForFile.Add(result.value)

                    'must raise the event inside Me.BeginInvoke -- otherwise we come back here before returning from SetCellValueInGridDictInvoke
                    Me.BeginInvoke(New EventArgsDelegate(AddressOf OnSDOReadCompleted), New CANReadEventArgs(row.Index, result))

                    'PDODict contains byteInfo (which needs to be read and recorded) or No pdoData (in which case don't waste time looking)
                ElseIf row.Cells(ColAccess).Value = "PDO" And logOnInterval And row.Cells(DGVColumns.Valid).Value = True Then 'log column value is set to TRUE/FALSE elsewhere; don't need IsDbNull
                    Dim pdo As PDOData = requestedPDOs.Item(NodeFromRow(row.Index), IndexFromRow(row.Index))
                    If pdo IsNot Nothing AndAlso pdo.fresh Then

                        newRowForFile.Add(DataFileKeyFromRow(row.Index))
                        newRowForFile.Add(DisplayStringFromValue(can.GetValueFromDomain(pdo.byteData, ByteOffsetFromRow(row.Index), CANTypeFromRow(row.Index), pdo.length, False), row.Index))
                    End If
                End If
            End If
        Next

        'once everything is read, put rows in file
        If newRowForFile.Count > 0 Then
            SyncLock logFile
                logFile.WriteDataUsingArray(newRowForFile.ToArray, True)
            End SyncLock
        End If
    End Sub

    Private Sub bgdWorkerForLogging_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgdWorkerForLogging.RunWorkerCompleted
        If logFileReadRequestReceivedWhileWorkerBusy And Not e.Cancelled Then
            logFileReadRequestReceivedWhileWorkerBusy = False
            bgdWorkerForLogging.RunWorkerAsync()
        End If

        If acquiringOnce Then
            acquiringOnce = False
            btnAcquireOne.Enabled = True
            loggingFrm.btnLogToFileStart.Enabled = True
            loggingFrm.btnLogToFileBrowse.Enabled = True
            SetLoggingStatus("Off")
        End If
    End Sub

    Private Sub timerForStrobe_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timerForStrobe.Tick
        Const MAX_STROBE As Short = 15

        If My.Settings.BoldStatusOnReadAndWrite = False Then Exit Sub

        Dim reading As Short
        For Each r As DataGridViewRow In mainDGV.Rows
            If CBool(r.Cells(ColHeader).Value) = False Then
                'ignore copybrowser indicators/buttons

                Dim access As String = CStr(r.Cells(ColAccess).Value)
                Select Case access
                    Case "WO"
                        'nothing to update in Read column; all writes know their own value
                    Case Else
                        With r.Cells(ColReadAge)
                            If Short.TryParse(.Value, reading) Then
                                If reading < MAX_STROBE Then

                                    reading = reading + 1
                                    .Value = reading
                                    If reading = MAX_STROBE Then
                                        r.Cells(ColReadStatus).Style = If(CBool(r.Cells(ColHighlight).Value), highlightStyle, normalStyle)
                                    End If
                                End If
                            End If
                        End With
                End Select

                Select Case access
                    Case "RO" 'don't strobe for RO write column; nothing to write
                        'nothing to update in Write column

                    Case "RW", "WO"
                        With r.Cells(ColWriteAge)
                            If Short.TryParse(.Value, reading) Then
                                If reading < MAX_STROBE Then
                                    reading += 1
                                    .Value = reading
                                    If reading = MAX_STROBE Then
                                        r.Cells(ColWriteStatus).Style = If(CBool(r.Cells(ColHighlight).Value), highlightStyle, normalStyle)
                                    End If
                                End If
                            End If
                        End With
                End Select
            End If
        Next
    End Sub
    Private Sub BoldStatusOnReadAndWriteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BoldStatusOnReadAndWriteToolStripMenuItem.Click
        SetBoldStatusOnReadAndWrite(Not BoldStatusOnReadAndWriteToolStripMenuItem.Checked)
    End Sub

    Private Sub BeginnerModeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BeginnerModeToolStripMenuItem.Click
        SetBeginnerMode(Not My.Settings.BeginnerMode)
    End Sub

    Private Sub LogToFileToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LogToFileToolStripMenuItem.Click
        If loggingFrm.Visible = True Then
            loggingFrm.Activate()
        Else
            loggingFrm.Show(Me)
        End If
    End Sub
    '======================================================================================
    '=====                                End Main GUI Events -- Acquire Tab and FileLogger   =====
    '======================================================================================

    '======================================================================================
    '=====                                Main GUI Events -- Alarms Tab           =====
    '======================================================================================
    Private Sub AlarmsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AlarmsToolStripMenuItem.Click
        If alarmFrm.Visible = True Then
            alarmFrm.Activate()
        Else
            alarmFrm.Show(Me)
        End If
    End Sub

    Private Sub btnAlarms_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAlarms.Click
        If alarmFrm.Visible = True Then
            alarmFrm.Activate()
        Else
            alarmFrm.Show(Me)
        End If
    End Sub

    Private Sub timerForAlarmCount_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timerForAlarmCount.Tick
        UpdateAlarmCount()
    End Sub
    '======================================================================================
    '=====                                End Main GUI Events -- Alarms Tab       =====
    '======================================================================================

    '======================================================================================
    '=====                                Main GUI Menu Code -- Utilities Tab         =====
    '======================================================================================
    Private Sub OperationalControlToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OperationalControlToolStripMenuItem.Click
        If operationalFrm.Visible = True Then
            operationalFrm.Activate()
        Else
            operationalFrm.Show(Me)
        End If
    End Sub

    Private Sub PDOToolsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PDOToolsToolStripMenuItem.Click
        If pdoToolsFrm.Visible = True Then
            pdoToolsFrm.Activate()
        Else
            pdoToolsFrm.Show(Me)
        End If
    End Sub

    Private Sub SDOListingsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SDOListingsToolStripMenuItem.Click
        If sdoListingFrm.Visible = True Then
            sdoListingFrm.Activate()
        Else
            sdoListingFrm.Show(Me)
        End If
    End Sub

    Private Sub TimeStampToolsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimeStampToolsToolStripMenuItem.Click
        If timeStampFrm.Visible = True Then
            timeStampFrm.Activate()
        Else
            timeStampFrm.Show(Me)
        End If
    End Sub

    Private Sub SanitizeDescriptionsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SanitizeDescriptionsToolStripMenuItem.Click
        If MsgBox("Press OK to remove all double quotes from descriptions. Double quotes are not allowed in MultiVu data file labels.", MsgBoxStyle.OkCancel, "Remove Quotes?") = MsgBoxResult.Ok Then
            SanitizeDescriptions()
        End If
    End Sub

    Private Sub ReadModel6000DescriptionsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReadModel6000DescriptionsToolStripMenuItem.Click
        'Not to be used in production
        'this reads some 212 CAMERA.CAM files into the COP file to extract descriptions
        'from them to be used in a spreadsheet for easy recording of descriptions (no one has
        'time to do this any other way).
        Dim frm As New GetModel6000Descriptions
        frm.ShowDialog(Me)
    End Sub
    '======================================================================================
    '=====                                End Main GUI Menu Code -- Utilities Tab         =====
    '======================================================================================

    '======================================================================================
    '=====                                Main GUI Menu Code -- About Tab             =====
    '======================================================================================
    Private Sub LargeDisplayToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LargeDisplayToolStripMenuItem.Click
        mainDGV.EndEdit()
        If mainDGV.SelectedRows.Count <> 1 Then
            MsgBox("Select exactly one row for large display.")
            Exit Sub
        End If

        Dim singleRow As Integer = mainDGV.SelectedRows(0).Index
        If mainDGV.Rows(singleRow).Cells(DGVColumns.Valid).Value = "True" Then
            Select Case CStr(mainDGV.Rows(singleRow).Cells(ColAccess).Value)
                Case "RO", "RW"
                    Dim s As New StringBuilder
                    s.Append(mainDGV.Rows(singleRow).Cells(ColDescription).Value.ToString)
                    s.Append(" (SDO ")
                    s.Append(String.Join(".", New String() {NodeFromRow(singleRow), Replace(mainDGV.Rows(singleRow).Cells(ColIndex).Value, "0x", ""), Replace(mainDGV.Rows(singleRow).Cells(ColSubindex).Value, "0x", "")}))
                    s.Append(")")
                    Dim frm As New LargeDisplay(s.ToString, NodeFromRow(singleRow), IndexFromRow(singleRow), SubIndexFromRow(singleRow), CANTypeFromRow(singleRow), ByteOffsetFromRow(singleRow))
                    frm.Show(Me)

                Case Else
                    MsgBox("Please select a ""RO"" or ""RW"" SDO row.")
            End Select
        End If
    End Sub

    '======================================================================================
    '=====                                End Main GUI Menu Code -- About Tab         =====
    '======================================================================================

    '======================================================================================
    '=====                                Background Event Handlers                   =====
    '======================================================================================
    Private Sub OnPDOReadCompleted(ByVal args As PDOEventArgs)
        Dim writeToFile As Boolean = (((loggingFrm.rbPdoOnPdoRead.Checked Or loggingFrm.rbPdoBoth.Checked) And timerForLogging.Enabled))

        ProcessPDO(args.pdo, writeToFile)
    End Sub

    Private Sub ProcessPDO(ByRef pdo As PDOData, ByVal writeToFile As Boolean)
        Dim newRowForFile As New List(Of String)

        For Each row As DataGridViewRow In pdoRows
            If row.Cells(DGVColumns.Valid).Value = True AndAlso NodeFromRow(row.Index) = pdo.nodeID AndAlso IndexFromRow(row.Index) = pdo.pdoNum Then
                Dim value As Object
                Try                 'value was not null -- read into grid
                    With row.Cells(ColReadData)
                        value = can.GetValueFromDomain(pdo.byteData, ByteOffsetFromRow(row.Index), CANTypeFromRow(row.Index), pdo.length, False)
                        .Value = DisplayStringFromValue(value, row.Index)
                    End With
                    row.Cells(ColReadStatus).Value = "Success"
                    If writeToFile Then
                        newRowForFile.Add(DataFileKeyFromRow(row.Index))
                        newRowForFile.Add(row.Cells(ColReadData).Value)
                    End If
                Catch ex As CANException
                    row.Cells(ColReadData).Value = ""
                    row.Cells(ColReadStatus).Value = ex.Message
                End Try

                mainDGV.Rows(row.Index).Cells(ColReadAge).Value = 0
                mainDGV.Rows(row.Index).Cells(ColReadStatus).Style = If(CBool(row.Cells(ColHighlight).Value), boldHighlightStyle, boldStyle)
            End If

        Next row

        'once everything is in dgv, put rows in file
        If writeToFile And newRowForFile.Count > 0 Then
            SyncLock logFile
                newRowForFile.Add(logFile.GetTimeCol)
                newRowForFile.Add(CStr(pdo.TimeStamp))
                logFile.WriteDataUsingArray(newRowForFile.ToArray, False)
            End SyncLock
        End If
    End Sub

    Private Sub OnEmergencyReadCompleted(ByVal args As EmergencyEventArgs)
        alarmFrm.AddAlarmToGrid(args.emcy)
        UpdateAlarmCount()
        tbLastEmergency.Text = "Last Emergency: " & args.emcy.ToString

        If loggingFrm.cbWriteEveryEmergency.Checked And timerForLogging.Enabled Then
            'record alarms in the same file, but without datafilekey
            SyncLock logFile
                logFile.SetValue("Alarm", args.emcy.ToString)
                logFile.WriteData(True)
            End SyncLock
        End If
    End Sub

    '======================================================================================
    '=====                                Helper Functions                            =====
    '======================================================================================
    Private Function ColumnString(ByVal c As DGVColumns) As String
        Select Case c
            Case DGVColumns.Access
                Return "R/W"
            Case DGVColumns.ReadData
                Return "Read Data"
            Case DGVColumns.ReadStatus
                Return "Read Status"
            Case DGVColumns.WriteData
                Return "Write Data"
            Case DGVColumns.WriteStatus
                Return "Write Status"
            Case DGVColumns.SubIndex
                Return "Sub Index"
            Case DGVColumns.ReadFormat
                Return "Read Format"
            Case DGVColumns.ReadButton
                Return "btnRead"
            Case DGVColumns.WriteButton
                Return "btnWrite"
            Case Else
                Return c.ToString
        End Select
    End Function

    Private Function CanTypeToDisplayString(ByVal canType As TCanType) As String
        Select Case canType
            Case TCanType.unknown
                Return "Unknown"
            Case TCanType.Bin
                Return "Byte Array"
            Case TCanType.STR
                Return "String"
            Case Else
                Return Replace(Replace(Replace(canType.ToString, "S", "Signed-"), "U", "Unsigned-"), "F", "Float-")
        End Select
    End Function

    Private Function CANDataLoggerAndCOPBrowserTypeToDisplayString(ByVal canDataLoggerType As String) As String
        Dim dt As String
        If canDataLoggerType = "Double" Then
            dt = "Float-64"
        Else
            dt = canDataLoggerType
        End If

        Dim cb As DataGridViewComboBoxColumn = CType(mainDGV.Columns(ColType), DataGridViewComboBoxColumn)
        If Not cb.Items.Contains(dt) Then dt = "Unknown"

        Return dt
    End Function
    Private Function DisplayTypeToCANDataLoggerType(ByVal displayType As String) As String

        If displayType = "Float-64" Then Return "Double"

        Return displayType
    End Function

    Private Function QMAPTypeToDisplayString(ByVal QMAPType As String) As String
        Dim dt As String
        Select Case QMAPType
            Case "FLT"
                dt = "Float-32"
            Case "DBL"
                dt = "Float-64"
            Case Else
                dt = Replace(Replace(QMAPType, "U", "Unsigned-"), "S", "Signed-")
        End Select

        'check that type is in DGV drop-down; use Unknown if not
        Dim cb As DataGridViewComboBoxColumn = CType(mainDGV.Columns(ColType), DataGridViewComboBoxColumn)
        If Not cb.Items.Contains(dt) Then dt = "Unknown"

        Return dt
    End Function

    Private Function DisplayTypeToQMAPType(ByVal displayType As String) As String
        Select Case displayType
            Case "Float-32"
                Return "FLT"
            Case "Float-64"
                Return "DBL"
            Case Else
                Return Replace(Replace(displayType, "Unsigned-", "U"), "Signed-", "S")
        End Select
    End Function

    Private Function TryConvertIntegerString_HandlesHexAndDecimal(ByVal stringValue As String, ByVal formatAsHex As Boolean) As String
        Dim s As Integer
        Dim isInt As Boolean
        'handles a hex or decimal value
        If stringValue.Contains("0x") Then
            isInt = Integer.TryParse(Replace(stringValue, "0x", ""), NumberStyles.HexNumber, New CultureInfo("en-US"), s)
        Else
            isInt = Integer.TryParse(stringValue, s)
        End If

        If isInt Then
            If formatAsHex Then
                Return s.ToString("X")
            Else
                Return s.ToString
            End If
        Else
            Return stringValue
        End If
    End Function
End Class
