Imports C = CANOpener.MainForm.DGVColumns

Public Class BusTests

    ''' <summary>
    ''' Hex text given as the SDO answer for index 0x2004 in EveryEmergencyWrittenWhenChecked, where
    ''' the resulting emergency text is asserted.
    ''' </summary>
    Private Const LimitText As String = "7B332C31377D204C696D6974202564" ' "{3,17} Limit %d"

    ''' <summary>
    ''' Reads a grid cell by column enum and row index and converts its value with CStr, so callers
    ''' compare plain strings such as "4660".
    ''' </summary>
    Private Shared Function Cell(ByVal form As CANOpener.MainForm, ByVal row As Integer, ByVal col As C) As String
        Return CStr(form.mainDGV(col, row).Value)
    End Function

    Private Shared Sub AddRow(ByVal form As CANOpener.MainForm, ByVal enabled As Boolean, ByVal node As String, ByVal index As String,
                              ByVal subindex As String, ByVal description As String, ByVal type As String,
                              ByVal access As String, Optional ByVal byteOffset As String = "0")
        ' Passes every value as text. The Boolean becomes "True" or "False", the read format is
        ' always "Decimal", and the read and write data and status cells start empty, so values
        ' seen there later were written by the program.
        form.AddRowWithValues(enabled.ToString(), node, index, subindex, description, type, byteOffset, "Decimal", "", "", "", "", access, False, False, -1)
    End Sub

    ''' <summary>Ends an edit of the row's Access cell, as the user does when making a PDO row.</summary>
    Private Shared Sub EndAccessEdit(ByVal form As CANOpener.MainForm, ByVal row As Integer)
        ' Called through reflection because OnCellEndEdit is protected on the grid. Tests call it
        ' once, after adding all PDO rows; in PdoFillsEnabledPdoRowsAtTheirOffsets the row given
        ' is the disabled one, yet the enabled rows above it still fill.
        UI.CallPrivate(form.mainDGV, "OnCellEndEdit", New DataGridViewCellEventArgs(C.Access, row))
    End Sub

    ''' <summary>Opens Log to File with default choices, the given file and interval.</summary>
    Private Shared Function LogForm(ByVal form As CANOpener.MainForm, ByVal file As String, ByVal interval As String) As CANOpener.FileLogForm
        ' The menu click must come first, because it is what makes the log form that the private
        ' field _loggingFrm then returns.
        form.LogToFileToolStripMenuItem.PerformClick()
        Dim frm = CType(UI.GetField(form, "_loggingFrm"), CANOpener.FileLogForm)
        ' Each test starts from the same choices: append rather than overwrite, no line per
        ' emergency, and PDO values written only on the interval.
        frm.cbOverwriteLogFile.Checked = False
        frm.cbWriteEveryEmergency.Checked = False
        frm.rbPdoOnInterval.Checked = True
        frm.tbLogReadIntervalSec.Text = interval
        ' Set through the main form, which holds the log file path, after the log form's own
        ' fields.
        form.SetLogFile(file)
        Return frm
    End Function

    Private Shared Sub StopLog(ByVal form As CANOpener.MainForm, ByVal frm As CANOpener.FileLogForm)
        ' Stop is clicked first and the logging worker is then awaited, so callers that count data
        ' lines afterwards see a file nothing is still writing to.
        frm.btnLogToFileStop.PerformClick()
        UI.WaitFor(Function() Not form.bgdWorkerForLogging.IsBusy)
        ' Lets queued UI work from the worker's completion run before the form is hidden.
        UI.Pump()
        Release(frm)
    End Sub

    Private Shared Sub Release(ByVal frm As Form)
        ' The form is hidden rather than closed, so LogForm reaches the same form again through
        ' _loggingFrm, and StartAppendsToOldFileOrOverwritesAfterAsking can Show it again.
        frm.Hide()
        frm.Owner = Nothing ' an owned form left behind fails in Mono's finalizer at exit
    End Sub

    ''' <summary>The lines after "[Data]" (the column labels first); none when there is no file.</summary>
    Private Shared Function DataLines(ByVal file As String) As String()
        ' A file not yet created counts as no lines, so WaitFor polling can begin before logging
        ' has written anything.
        If Not IO.File.Exists(file) Then Return New String() {}
        Dim text As String
        ' FileShare.ReadWrite lets the test read while the logger may still hold the file open for
        ' writing.
        Using reader As New StreamReader(New FileStream(file, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
            text = reader.ReadToEnd()
        End Using
        ' Splits only on CRLF and drops empty lines, then SkipWhile and Skip(1) drop everything up
        ' to and including the "[Data]" marker. A file ending with "[Data]", a label line and one
        ' value line gives length 2, which is why tests wait for 2 after Start.
        Return text.Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries).SkipWhile(Function(l) l <> "[Data]").Skip(1).ToArray()
    End Function

    ' Display logging

    <Fact>
    Public Sub AutoReadReadsEnabledRowsUntilOff()
        ' Row 0 is enabled and row 1 disabled on the same object. The bus answers node 10, index
        ' 0x6000, subindex 1 with bytes 34 12, which as Unsigned-16 read 0x1234 = 4660.
        UI.Run(Sub()
                   Dim form = UI.Main()
                   UI.AppendBus("SDO 10 0x6000 1 3412")
                   UI.Pump(300)
                   AddRow(form, True, "10", "0x6000", "0x1", "On", "Unsigned-16", "RO")
                   AddRow(form, False, "10", "0x6000", "0x1", "Off", "Unsigned-16", "RO")
                   Try
                       ' The one-second choice sets both the status text and the timed read.
                       form.OneSecondToolStripMenuItem.PerformClick()
                       Assert.Equal("Auto Read: On (1 sec)", form.tbAutoReadStatus.Text)
                       Assert.True(UI.WaitFor(Function() Cell(form, 0, C.ReadData) = "4660"))
                       Assert.Equal("Success", Cell(form, 0, C.ReadStatus))
                       ' Clearing the cell and waiting for 4660 again shows that a later pass
                       ' reads the row again, not only the first pass.
                       form.mainDGV(C.ReadData, 0).Value = ""
                       Assert.True(UI.WaitFor(Function() Cell(form, 0, C.ReadData) = "4660"))
                       ' Rows added while a pass runs don't end the pass.
                       For n = 1 To 1000
                           AddRow(form, True, "10", "0x6000", "0x1", "More", "Unsigned-16", "RO")
                       Next
                       ' Collects the first error reported by any completed pass; If(failure,
                       ' e.Error) keeps an earlier error instead of overwriting it with Nothing.
                       Dim failure As Exception = Nothing
                       Dim completed As ComponentModel.RunWorkerCompletedEventHandler = Sub(s, e) failure = If(failure, e.Error)
                       AddHandler form.bgdWorkerForTimedRead.RunWorkerCompleted, completed
                       Try
                           ' Waiting for idle and then for busy makes sure the rows below are
                           ' added while a fresh pass is running, not between passes.
                           UI.WaitFor(Function() Not form.bgdWorkerForTimedRead.IsBusy)
                           Assert.True(UI.WaitFor(Function() form.bgdWorkerForTimedRead.IsBusy))
                           ' For half a second rows are added, each one growing the grid the
                           ' worker is walking.
                           Dim addUntil = DateTime.Now.AddSeconds(0.5)
                           Do While DateTime.Now < addUntil
                               AddRow(form, True, "10", "0x6000", "0x1", "Added", "Unsigned-16", "RO")
                           Loop
                           Assert.True(UI.WaitFor(Function() Not form.bgdWorkerForTimedRead.IsBusy))
                           ' A pass that ended with an exception while the grid grew would have
                           ' set failure.
                           Assert.Null(failure)
                       Finally
                           RemoveHandler form.bgdWorkerForTimedRead.RunWorkerCompleted, completed
                       End Try
                   Finally
                       ' Placed in Finally so the timed read stops even when an assertion fails.
                       form.OffToolStripMenuItem.PerformClick()
                   End Try
                   Assert.Equal("Auto Read: Off", form.tbAutoReadStatus.Text)
                   Assert.True(form.OffToolStripMenuItem.Checked)
                   ' After Off, a pass that is already running is allowed to finish before the
                   ' cell is cleared, so the check below sees only what happens after stopping.
                   UI.WaitFor(Function() Not form.bgdWorkerForTimedRead.IsBusy)
                   UI.Pump()
                   form.mainDGV(C.ReadData, 0).Value = ""
                   ' 1.5 seconds is longer than the 1-second interval, so a timer still running
                   ' would have refilled row 0.
                   UI.Pump(1500)
                   Assert.Equal("", Cell(form, 0, C.ReadData))
                   ' Row 1, being disabled, was not read at any point in the test.
                   Assert.Equal("", Cell(form, 1, C.ReadData))
               End Sub)
    End Sub

    <Fact>
    Public Sub CustomAutoReadIntervalTakesInputOrShowsError()
        UI.Run(Sub()
                   Dim form = UI.Main()
                   Try
                       ' The input prompt opened by the Custom item takes the queued answers in
                       ' order. "2.5" seconds becomes a 2500 ms timer interval and shows in the
                       ' menu text.
                       UI.Answers.Enqueue("2.5")
                       form.CustomToolStripMenuItem.PerformClick()
                       Assert.Equal("Auto Read: On (2.5 sec)", form.tbAutoReadStatus.Text)
                       Assert.Equal("Custom (2.5 sec) ...", form.CustomToolStripMenuItem.Text)
                       Assert.True(form.CustomToolStripMenuItem.Checked)
                       Assert.Equal(2500, form.timerForTimedRead.Interval)
                       ' "0" and "3601" lie outside the allowed range and "abc" is not a number.
                       ' The four answers produce only three messages, and none of them changes
                       ' the 2.5-second setting.
                       For Each answer In {"", "abc", "0", "3601"}
                           UI.Answers.Enqueue(answer)
                           form.CustomToolStripMenuItem.PerformClick()
                       Next
                       Assert.Equal(Enumerable.Repeat("CANOpener Error: Enter a valid value for the repeat interval (>0.001 and <=3600).", 3), UI.Messages)
                       Assert.Equal("Auto Read: On (2.5 sec)", form.tbAutoReadStatus.Text)
                       Assert.Equal(2500, form.timerForTimedRead.Interval)
                   Finally
                       ' Off stops the timer and resets the Custom item's text to "Custom...".
                       form.OffToolStripMenuItem.PerformClick()
                   End Try
                   Assert.False(form.timerForTimedRead.Enabled)
                   Assert.Equal("Custom...", form.CustomToolStripMenuItem.Text)
               End Sub)
    End Sub

    ' Log to file

    <Fact>
    Public Sub LogToFileWritesMultiVuFileUntilStop()
        UI.Run(Sub()
                   Dim form = UI.Main()
                   ' Each test uses its own file name in the shared temp folder, so lines from
                   ' other tests don't mix in.
                   Dim file = Path.Combine(UI.TempFolder, "bus-main.dat")
                   UI.AppendBus("SDO 11 0x6000 1 3412")
                   UI.Pump(300)
                   AddRow(form, True, "11", "0x6000", "0x1", "Speed", "Unsigned-16", "RO")
                   ' Interval "1" means one value line per second after the start line.
                   Dim frm = LogForm(form, file, "1")
                   frm.tbLogFileTitle.Text = "Bus Test"
                   Try
                       frm.btnLogToFileStart.PerformClick()
                       Assert.StartsWith("Logging to File: On (1 sec).", form.tbLogToFileStatus.Text)
                       ' Waits up to 10 for three lines: the column labels plus at least two value
                       ' lines.
                       Assert.True(UI.WaitFor(Function() DataLines(file).Length >= 3, 10))
                       ' Editing rows is refused while logging, so the grid keeps its one row.
                       form.AddRowToolStripMenuItem.PerformClick()
                       Assert.Equal({"CANOpener Error: Adding, deleting, and editing rows is not allowed while logging to file."}, UI.Messages)
                       Assert.Equal(1, form.mainDGV.Rows.Count)
                   Finally
                       StopLog(form, frm)
                   End Try
                   Assert.StartsWith("Logging to File: Off.", form.tbLogToFileStatus.Text)
                   ' After stopping, Description is editable again while ReadData stays read-only.
                   Assert.Equal({False, True}, {form.mainDGV.Columns(C.Description).ReadOnly, form.mainDGV.Columns(C.ReadData).ReadOnly})
                   ' Counting, waiting 1.5 seconds (more than one interval) and counting again
                   ' shows that no line is written after Stop.
                   Dim count = DataLines(file).Length
                   UI.Pump(1500)
                   Assert.Equal(count, DataLines(file).Length)
                   Dim lines = IO.File.ReadAllLines(file)
                   Assert.Equal("[Header]", lines(0))
                   Assert.Contains("TITLE, Bus Test", lines)
                   Dim data = DataLines(file)
                   ' The labels are quoted: Comment, Time Stamp, one label per row description,
                   ' then Alarm.
                   Assert.Equal("""Comment"",""Time Stamp (sec)"",""Speed"",""Alarm""", data(0))
                   ' Each value line has an empty comment, a time stamp, the read 4660 and an
                   ' empty alarm field.
                   Assert.All(data.Skip(1), Sub(l) Assert.Matches("^,[^,]+,4660,$", l))
               End Sub)
    End Sub

    <Fact>
    Public Sub AcquireOnceWritesOneLine()
        UI.Run(Sub()
                   Dim form = UI.Main()
                   Dim file = Path.Combine(UI.TempFolder, "bus-once.dat")
                   UI.AppendBus("SDO 11 0x6000 1 3412")
                   UI.Pump(300)
                   AddRow(form, True, "11", "0x6000", "0x1", "Speed", "Unsigned-16", "RO")
                   ' Only the settings are needed, so the form is released at once; Acquire One is
                   ' a button on the main form.
                   Release(LogForm(form, file, "1"))
                   ' A decimal comma in the user's culture stays out of the file's fields.
                   Dim culture = Threading.Thread.CurrentThread.CurrentCulture
                   ' DefaultThreadCurrentCulture also covers threads started afterwards, such as a
                   ' background worker, not only the current thread.
                   Globalization.CultureInfo.DefaultThreadCurrentCulture = New Globalization.CultureInfo("de-DE")
                   Threading.Thread.CurrentThread.CurrentCulture = Globalization.CultureInfo.DefaultThreadCurrentCulture
                   Try
                       form.btnAcquireOne.PerformClick()
                       ' Waits for the label line plus exactly one value line, and for the button
                       ' to be enabled again, which marks the acquisition as finished.
                       Assert.True(UI.WaitFor(Function() DataLines(file).Length = 2 AndAlso form.btnAcquireOne.Enabled))
                   Finally
                       ' Restored in Finally so a failure doesn't leave the German culture in
                       ' place for later tests.
                       Globalization.CultureInfo.DefaultThreadCurrentCulture = Nothing
                       Threading.Thread.CurrentThread.CurrentCulture = culture
                   End Try
                   ' Acquire One writes a line without turning logging on.
                   Assert.StartsWith("Logging to File: Off.", form.tbLogToFileStatus.Text)
                   UI.Pump(1500)
                   Assert.Equal(2, DataLines(file).Length)
                   ' The time stamp uses "." and not ",", so the de-DE decimal comma did not reach
                   ' the file.
                   Assert.Matches("^,[0-9.]+,4660,$", DataLines(file)(1))
                   ' The FILEOPENTIME line holds a dot-decimal number and a slash-separated date,
                   ' and it appears exactly once.
                   Assert.Single(IO.File.ReadAllLines(file), Function(l) Text.RegularExpressions.Regex.IsMatch(l, "^FILEOPENTIME, [0-9.]+, [0-9]+/[0-9]+/[0-9]+, "))
               End Sub)
    End Sub

    <Fact>
    Public Sub StartRefusesBlankOrQuotedDescriptions()
        UI.Run(Sub()
                   Dim form = UI.Main()
                   Dim file = Path.Combine(UI.TempFolder, "bus-desc.dat")
                   ' Row 1 has an empty description, which Start must reject before any file is
                   ' made.
                   AddRow(form, True, "11", "0x6000", "0x1", "Fine", "Unsigned-16", "RO")
                   AddRow(form, True, "11", "0x6000", "0x1", "", "Unsigned-16", "RO")
                   Dim frm = LogForm(form, file, "1")
                   Try
                       frm.btnLogToFileStart.PerformClick()
                       Assert.Equal({"CANOpener Error: Descriptions must not be blank or contain only spaces. Enter non-blank descriptions for all rows."}, UI.Messages)
                       ' The offending row is selected for the user.
                       Assert.True(form.mainDGV.Rows(1).Selected)
                       form.mainDGV(C.Description, 1).Value = "Say ""hi"""
                       UI.Messages.Clear()
                       ' Answering No declines sanitizing, so the description keeps its quotes.
                       UI.Answers.Enqueue(DialogResult.No)
                       frm.btnLogToFileStart.PerformClick()
                       Assert.Equal({"CANOpener Error: Descriptions must not contain quotes: " & vbNewLine & "Say ""hi""" & vbNewLine & vbNewLine & "Would you like to sanitize the descriptions?"}, UI.Messages)
                       Assert.Equal("Say ""hi""", Cell(form, 1, C.Description))
                       ' Answering Yes replaces each quote with a space: Say "hi" becomes "Say  hi
                       ' ", with two spaces before hi and one after.
                       UI.Answers.Enqueue(DialogResult.Yes)
                       frm.btnLogToFileStart.PerformClick()
                       Assert.Equal("Say  hi ", Cell(form, 1, C.Description))
                       ' Even after sanitizing, that click does not start logging: there is no
                       ' timer and no file.
                       Assert.False(form.timerForLogging.Enabled)
                       Assert.False(IO.File.Exists(file))
                       Assert.StartsWith("Logging to File: Off.", form.tbLogToFileStatus.Text)
                   Finally
                       StopLog(form, frm)
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub StartAppendsToOldFileOrOverwritesAfterAsking()
        UI.Run(Sub()
                   Dim form = UI.Main()
                   Dim file = Path.Combine(UI.TempFolder, "bus-overwrite.dat")
                   UI.AppendBus("SDO 11 0x6000 1 3412")
                   UI.Pump(300)
                   AddRow(form, True, "11", "0x6000", "0x1", "Speed", "Unsigned-16", "RO")
                   ' Interval 3600 keeps each run to its start line within the test's time.
                   Dim frm = LogForm(form, file, "3600")
                   Try
                       ' The first start writes the labels and one value line (2). The second
                       ' start on the same file appends one more value line (3) under the same
                       ' header.
                       For Each expected In {2, 3}
                           frm.btnLogToFileStart.PerformClick()
                           Assert.True(UI.WaitFor(Function() DataLines(file).Length = expected))
                           StopLog(form, frm)
                           ' StopLog hid the form, so showing it again with the main form as owner
                           ' allows another Start.
                           frm.Show(form)
                       Next
                       ' Appending kept a single [Header] block.
                       Assert.Single(IO.File.ReadAllLines(file), "[Header]")
                       ' A second logged row gives the new run one more column than the file has,
                       ' so appending is refused.
                       AddRow(form, True, "11", "0x6000", "0x1", "More", "Unsigned-16", "RO")
                       frm.btnLogToFileStart.PerformClick()
                       Assert.Equal({"File Error: Failed to append to existing file '" & form.LogFilePathAndName() & "' - mismatch in number of columns."}, UI.Messages)
                       UI.Messages.Clear()
                       frm.cbOverwriteLogFile.Checked = True
                       ' Answering Cancel to the overwrite question leaves both the file and
                       ' logging untouched.
                       UI.Answers.Enqueue(DialogResult.Cancel)
                       frm.btnLogToFileStart.PerformClick()
                       Assert.Equal({"Overwrite file?: Overwrite existing file?"}, UI.Messages)
                       Assert.False(form.timerForLogging.Enabled)
                       Assert.Equal(3, DataLines(file).Length)
                       ' With no answer queued this time, the start overwrites the file. It then
                       ' holds only the new labels, now including More, and one value line.
                       frm.btnLogToFileStart.PerformClick()
                       Assert.True(UI.WaitFor(Function() DataLines(file).Length = 2))
                       Assert.Equal("""Comment"",""Time Stamp (sec)"",""Speed"",""More"",""Alarm""", DataLines(file)(0))
                   Finally
                       StopLog(form, frm)
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub PdoValuesLoggedOnIntervalOnReadOrBoth()
        UI.Run(Sub()
                   Dim form = UI.Main()
                   UI.AppendBus("SDO 12 0x6000 1 3412")
                   UI.Pump(300)
                   ' S is read by SDO, while P is a PDO row for PDO 1 of node 12.
                   AddRow(form, True, "12", "0x6000", "0x1", "S", "Unsigned-16", "RO")
                   AddRow(form, True, "12", "0x1", "", "P", "Unsigned-16", "PDO")
                   EndAccessEdit(form, 1)
                   ' Each phase sets the PDO mode, the interval and a data byte. phase.Data
                   ' followed by "00" forms the two PDO bytes, so "05" gives the Unsigned-16 value
                   ' 5, the same number that Convert.ToInt32(phase.Data, 16) yields for
                   ' comparison.
                   Dim phases = {New With {.Mode = "interval", .Interval = "1", .Data = "05"},
                               New With {.Mode = "read", .Interval = "3600", .Data = "06"},
                               New With {.Mode = "both", .Interval = "1", .Data = "07"}}
                   For Each phase In phases
                       Dim file = Path.Combine(UI.TempFolder, "bus-pdo-" & phase.Mode & ".dat")
                       Dim value = CStr(Convert.ToInt32(phase.Data, 16))
                       Dim frm = LogForm(form, file, phase.Interval)
                       frm.rbPdoOnPdoRead.Checked = phase.Mode = "read"
                       frm.rbPdoBoth.Checked = phase.Mode = "both"
                       ' An interval line carries the SDO value and the PDO value together, for
                       ' example ",4660,5," followed by the empty alarm field. A line written on
                       ' PDO receipt leaves the SDO field empty, for example ",,5,".
                       Dim onInterval = Function() DataLines(file).Any(Function(l) l.EndsWith(",4660," & value & ","))
                       Dim onRead = Function() DataLines(file).Any(Function(l) l.EndsWith(",," & value & ","))
                       Try
                           frm.btnLogToFileStart.PerformClick()
                           Assert.True(UI.WaitFor(Function() DataLines(file).Length = 2))
                           UI.AppendBus("PDO 12 1 " & phase.Data & "00")
                           Select Case phase.Mode
                               Case "interval"
                                   Assert.True(UI.WaitFor(onInterval, 5), phase.Mode)
                                   ' Later interval lines end with ",4660,,", so the PDO value
                                   ' appears in one interval line and not in the ones after it.
                                   Assert.True(UI.WaitFor(Function() DataLines(file).Last().EndsWith(",4660,,"), 5), phase.Mode)
                                   Assert.False(onRead())
                               Case "read"
                                   Assert.True(UI.WaitFor(onRead, 5), phase.Mode)
                                   ' In read mode the 3600 interval adds no line, so the file
                                   ' holds the labels, the start line and the one PDO line.
                                   Assert.Matches("^,[^,]+,,6,$", DataLines(file).Last())
                                   Assert.Equal(3, DataLines(file).Length)
                               Case "both"
                                   Assert.True(UI.WaitFor(Function() onRead() AndAlso onInterval(), 5), phase.Mode)
                           End Select
                           ' In every mode, the grid cell shows the received value.
                           Assert.Equal(value, Cell(form, 1, C.ReadData))
                       Finally
                           ' Each phase uses its own file and closes its form before the next
                           ' phase opens one.
                           StopLog(form, frm)
                       End Try
                   Next
               End Sub)
    End Sub

    <Fact>
    Public Sub EveryEmergencyWrittenWhenChecked()
        UI.Run(Sub()
                   Dim form = UI.Main()
                   Dim file = Path.Combine(UI.TempFolder, "bus-emcy.dat")
                   ' Node 14 gets answers at 0x6000, 0x2004 (LimitText) and 0x2007 before the
                   ' emergency arrives.
                   UI.AppendBus("SDO 14 0x6000 1 3412", "SDO 14 0x2004 1 " & LimitText, "SDO 14 0x2007 1 02")
                   UI.Pump(300)
                   AddRow(form, True, "14", "0x6000", "0x1", "S", "Unsigned-16", "RO")
                   Dim frm = LogForm(form, file, "3600")
                   Try
                       frm.btnLogToFileStart.PerformClick()
                       Assert.True(UI.WaitFor(Function() DataLines(file).Length = 2))
                       UI.AppendBus("EMCY 14 0x1000 1 010500")
                       ' The emergency is shown on the main form whatever the checkbox says.
                       Assert.True(UI.WaitFor(Function() form.tbLastEmergency.Text = "Last Emergency: Node 14: {3, 17} Limit 5"))
                       ' With the checkbox off, the file still has only the labels and the start
                       ' line after a pause.
                       UI.Pump(300)
                       Assert.Equal(2, DataLines(file).Length)
                       frm.cbWriteEveryEmergency.Checked = True
                       UI.AppendBus("EMCY 14 0x1000 1 010600")
                       Assert.True(UI.WaitFor(Function() DataLines(file).Length = 3))
                       ' In the file, the comma inside "{3, 17}" becomes ";", which keeps the text
                       ' in one CSV field. The SDO field is empty and the line ends with the
                       ' emergency text.
                       Assert.Matches("^,[^,]+,,Node 14: \{3; 17\} Limit 6$", DataLines(file)(2))
                   Finally
                       StopLog(form, frm)
                   End Try
               End Sub)
    End Sub

    ' PDO rows

    <Fact>
    Public Sub PdoFillsEnabledPdoRowsAtTheirOffsets()
        UI.Run(Sub()
                   Dim form = UI.Main()
                   ' All three rows share PDO 2 of node 15: A at offset 0, B at offset 2, and C
                   ' disabled.
                   AddRow(form, True, "15", "0x2", "", "A", "Unsigned-16", "PDO")
                   AddRow(form, True, "15", "0x2", "", "B", "Unsigned-8", "PDO", "2")
                   AddRow(form, False, "15", "0x2", "", "C", "Unsigned-16", "PDO")
                   EndAccessEdit(form, 2)
                   ' The data bytes are 34 12 AB. A reads bytes 0-1 as 0x1234 = 4660, and B reads
                   ' byte 2 as 0xAB = 171.
                   UI.AppendBus("PDO 15 2 3412AB")
                   Assert.True(UI.WaitFor(Function() Cell(form, 0, C.ReadData) = "4660"))
                   Assert.Equal("Success", Cell(form, 0, C.ReadStatus))
                   Assert.Equal("171", Cell(form, 1, C.ReadData))
                   Assert.Equal("Success", Cell(form, 1, C.ReadStatus))
                   ' The disabled row keeps both of its cells empty.
                   Assert.Equal("", Cell(form, 2, C.ReadData))
                   Assert.Equal("", Cell(form, 2, C.ReadStatus))
               End Sub)
    End Sub

    <Fact>
    Public Sub PdoTooShortForTypeShowsError()
        UI.Run(Sub()
                   Dim form = UI.Main()
                   ' An Unsigned-32 at offset 2 needs bytes 2 through 5, but the frame below has
                   ' only four bytes, 0 to 3.
                   AddRow(form, True, "15", "0x3", "", "Long", "Unsigned-32", "PDO", "2")
                   AddRow(form, True, "15", "0x4", "", "Other", "Unsigned-8", "PDO")
                   EndAccessEdit(form, 1)
                   UI.AppendBus("PDO 15 3 01020304")
                   Assert.True(UI.WaitFor(Function() Cell(form, 0, C.ReadStatus) <> ""))
                   Assert.Equal("Not enough data for type U32 at byte offset 2.", Cell(form, 0, C.ReadStatus))
                   Assert.Equal("", Cell(form, 0, C.ReadData))
                   ' Row 1 belongs to PDO 4, so the PDO 3 frame leaves it alone.
                   Assert.Equal("", Cell(form, 1, C.ReadStatus))
               End Sub)
    End Sub

    ' PDO Tools

    <Fact>
    Public Sub PdoToolsListsPdosConvertsCOBIDAndConfiguresPdo()
        UI.Run(Sub()
                   Dim form = UI.Main()
                   ' These are node 17's PDO 1 and PDO 2 parameters. Subindex 1, bytes 91 01 00
                   ' 00, reads as 0x191; subindex 2, FF, as 255; and subindex 3 as 0.
                   UI.AppendBus("SDO 17 0x1800 1 91010000", "SDO 17 0x1800 2 FF", "SDO 17 0x1800 3 0000",
                              "SDO 17 0x1801 1 91020000", "SDO 17 0x1801 2 FF", "SDO 17 0x1801 3 0000")
                   form.PDOToolsToolStripMenuItem.PerformClick()
                   Dim tools = CType(UI.GetField(form, "pdoToolsFrm"), CANOpener.PDOToolsForm)
                   ' Lists node 16's rows as "PDONumber COBID", in grid order.
                   Dim node16 = Function() (From r As DataGridViewRow In tools.recentPDOGridView.Rows
                                            Where CInt(r.Cells("Node").Value) = 16
                                            Select CStr(r.Cells("PDONumber").Value) & " " & CStr(r.Cells("COBID").Value)).ToArray()
                   Try
                       ' Frames arrive for PDO 3 first and then PDO 1, yet the list shows PDO 1
                       ' first.
                       UI.AppendBus("PDO 16 3 02", "PDO 16 1 01")
                       UI.Pump(500)
                       ' The form's own timer may have shown them already.
                       If node16().Length < 2 Then tools.UpdatePDOGridView()
                       Assert.Equal({"0x1 0x190", "0x3 0x390"}, node16())
                       ' A second update with no new frames leaves node 16 out, so the list holds
                       ' only PDOs seen since the previous update.
                       tools.UpdatePDOGridView()
                       Assert.Empty(node16())

                       tools.tbNode.Text = "16"
                       tools.tbPDONum.Text = "2"
                       ' COBID = PDO number × 0x100 + 0x80 + node. PDO 2 and node 16 (0x10) give
                       ' 0x280 + 0x10 = 0x290.
                       tools.btnCOBIDFromNodeAndPDONum.PerformClick()
                       Assert.Equal("0x290", tools.tbCOBID.Text)
                       tools.tbCOBID.Text = "0x391"
                       ' The reverse: 0x391 splits into 0x380 for PDO 3 and 0x11 = 17 for the
                       ' node.
                       tools.btnNodeAndPDONumberFromCOBID.PerformClick()
                       Assert.Equal({"17", "0x3"}, {tools.tbNode.Text, tools.tbPDONum.Text})

                       tools.tbNodeConfigure.Text = "17"
                       tools.tbPDONumberConfigure.Text = "1"
                       ' Reads node 17's PDO 1 from the SDO answers above.
                       tools.btnReadConfiguration.PerformClick()
                       Assert.Equal({"0x191", "255", "0"}, {tools.tbCOBIDConfigure.Text, tools.tbMode.Text, tools.tbInhibitTime.Text})
                       tools.tbPDONumberConfigure.Text = "2"
                       tools.tbCOBIDConfigure.Text = "0x292"
                       tools.tbMode.Text = "254"
                       tools.tbInhibitTime.Text = "100"
                       ' Sends PDO 2's new settings. Clearing the fields before reading again
                       ' shows that the values come back from the bus, not from the fields, and
                       ' PDO 1 stays unchanged.
                       tools.btnSendConfiguration.PerformClick()
                       tools.tbCOBIDConfigure.Text = ""
                       tools.tbMode.Text = ""
                       tools.tbInhibitTime.Text = ""
                       tools.btnReadConfiguration.PerformClick()
                       Assert.Equal({"0x292", "254", "100"}, {tools.tbCOBIDConfigure.Text, tools.tbMode.Text, tools.tbInhibitTime.Text})
                       tools.tbPDONumberConfigure.Text = "1"
                       tools.btnReadConfiguration.PerformClick()
                       Assert.Equal({"0x191", "255", "0"}, {tools.tbCOBIDConfigure.Text, tools.tbMode.Text, tools.tbInhibitTime.Text})
                       Assert.Empty(UI.Messages)
                   Finally
                       Release(tools)
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub COBIDConversionRejectsInvalidInput()
        UI.Run(Sub()
                   Dim form = UI.Main()
                   form.PDOToolsToolStripMenuItem.PerformClick()
                   Dim tools = CType(UI.GetField(form, "pdoToolsFrm"), CANOpener.PDOToolsForm)
                   Try
                       ' PDO number 0x10 is above 0xF, so no COBID is made and the old 0x183 is
                       ' cleared.
                       tools.tbPDONum.Text = "0x10"
                       tools.tbNode.Text = "3"
                       tools.tbCOBID.Text = "0x183"
                       tools.btnCOBIDFromNodeAndPDONum.PerformClick()
                       Assert.Equal("", tools.tbCOBID.Text)
                       tools.tbPDONum.Text = "1"
                       ' Node 64 is above 63.
                       tools.tbNode.Text = "64"
                       tools.btnCOBIDFromNodeAndPDONum.PerformClick()
                       Assert.Equal("", tools.tbCOBID.Text)
                       ' 0x17F lies just below and 0x580 just above the 0x180-0x57F range, and
                       ' both clear Node and PDO Number.
                       For Each cobid In {"0x17F", "0x580"}
                           tools.tbCOBID.Text = cobid
                           tools.tbNode.Text = "3"
                           tools.tbPDONum.Text = "0x1"
                           tools.btnNodeAndPDONumberFromCOBID.PerformClick()
                           Assert.Equal({"", ""}, {tools.tbNode.Text, tools.tbPDONum.Text})
                       Next
                       Dim nodeMessage = "Invalid Input: Enter valid Node (1 - 63) and PDO Number (0x1 - 0xF). Note that not all Node and PDO Number combinations result in valid COBIDs."
                       Dim cobidMessage = "Invalid Input: Enter valid COBID (0x180 - 0x57F). Note that not all COBIDs in this range are used in RENRIRIA."
                       ' Each rejected click gives one message, in click order.
                       Assert.Equal({nodeMessage, nodeMessage, cobidMessage, cobidMessage}, UI.Messages)
                   Finally
                       Release(tools)
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub PdoConfigurationErrorsShowMessages()
        UI.Run(Sub()
                   Dim form = UI.Main()
                   form.PDOToolsToolStripMenuItem.PerformClick()
                   Dim tools = CType(UI.GetField(form, "pdoToolsFrm"), CANOpener.PDOToolsForm)
                   Try
                       ' No SDO answers for node 19 are appended in this test, and COBID 0x100
                       ' lies outside 0x180-0x57F.
                       tools.tbNodeConfigure.Text = "19"
                       tools.tbPDONumberConfigure.Text = "1"
                       tools.tbCOBIDConfigure.Text = "0x100"
                       tools.tbMode.Text = "1"
                       tools.tbInhibitTime.Text = "0"
                       ' Each of the four clicks gives one message, in order: invalid input on
                       ' send, a read failure, a send failure, and an invalid node 0 on read.
                       tools.btnSendConfiguration.PerformClick()
                       tools.btnReadConfiguration.PerformClick()
                       ' The failed read leaves the field as it was typed.
                       Assert.Equal("0x100", tools.tbCOBIDConfigure.Text)
                       ' 0x193 is PDO 1 of node 19 (0x180 + 19), so validation passes and the
                       ' error comes from configuring the node.
                       tools.tbCOBIDConfigure.Text = "0x193"
                       tools.btnSendConfiguration.PerformClick()
                       tools.tbNodeConfigure.Text = "0"
                       tools.btnReadConfiguration.PerformClick()
                       Assert.Equal(4, UI.Messages.Count)
                       Assert.StartsWith("Invalid Input: Enter valid values for the following:" & vbCrLf & "Node (1 - 63)", UI.Messages(0))
                       Assert.StartsWith("CANOpener Error: Error while reading PDO configuration:" & vbCrLf, UI.Messages(1))
                       Assert.StartsWith("CANOpener Error: Error while configuring PDO:" & vbCrLf, UI.Messages(2))
                       Assert.Equal("Invalid Input: Enter valid Node (1 - 63) and PDO Number (0x1 - 0xF).", UI.Messages(3))
                   Finally
                       Release(tools)
                   End Try
               End Sub)
    End Sub

End Class
