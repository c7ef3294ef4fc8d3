Imports System.Drawing
Imports System.Text.RegularExpressions
Imports System.Threading

Public Class FileTests

    ''' <summary>
    ''' These are the grid column indices a .cop file keeps and Rows compares; 11, 13 and 15 to 17
    ''' are left out.
    ''' </summary>
    Private Shared ReadOnly SavedColumns As Integer() = {0, 1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 12, 14, 18, 19}
    ''' <summary>
    ''' Names of the same fifteen columns, in the same order, which WriteCop puts on the Columns=
    ''' line.
    ''' </summary>
    Private Const Columns As String = "Enabled|Node|Description|Index|Sub Index|Type|ByteOffset|R/W|Read Format|Read Data|Read Status|Write Data|Write Status|isHeading|isHighlighted"

    Private Shared Function Folder(ByVal name As String) As String
        ' CreateDirectory does nothing when the folder exists, so Folder can be called twice with
        ' one name, as FileNamedOnCommandLineOpensAtStart does.
        Dim dir = Path.Combine(UI.TempFolder, name)
        Directory.CreateDirectory(dir)
        Return dir
    End Function

    ''' <summary>The saved cells of each grid row, "|"-joined ("~" for Nothing).</summary>
    Private Shared Function Rows(ByVal form As CANOpener.MainForm, Optional ByVal columns As Integer() = Nothing) As List(Of String)
        ' When columns are given, they are grid column indices, not positions in SavedColumns, so
        ' Rows(form, {2}) gives the descriptions only.
        Return (From r As DataGridViewRow In form.mainDGV.Rows
                Select String.Join("|", (If(columns, SavedColumns)).Select(Function(c) If(r.Cells(c).Value Is Nothing, "~", CStr(r.Cells(c).Value))))).ToList()
    End Function

    ''' <summary>A .cop file as documented: signature, log settings, columns, one line per row ("|" for tab).</summary>
    Private Shared Sub WriteCop(ByVal file As String, ByVal ParamArray rowLines() As String)
        IO.File.WriteAllLines(file, {"CANOpener file", "LogFile=", "LogTitle=", "LogRead_Interval_sec=1", "Columns=" & Columns.Replace("|", vbTab)}.
                              Concat(rowLines.Select(Function(r) "Row=" & r.Replace("|", vbTab))))
    End Sub

    Private Shared Sub Choose(ByVal item As ToolStripMenuItem, ByVal file As String, Optional ByVal filterIndex As Integer = 0)
        ' The file dialog opened by the menu item takes the queued answer. filterIndex picks the
        ' file type; the export tests use 1 for .qmap and 2 for .cdl.
        UI.Answers.Enqueue(UI.ChooseFile(file, filterIndex))
        item.PerformClick()
    End Sub

    Private Shared Function LogForm(ByVal form As CANOpener.MainForm) As CANOpener.FileLogForm
        ' Reads the private field without clicking the menu, so the form's fields can be set while
        ' the form stays hidden.
        Return CType(UI.GetField(form, "_loggingFrm"), CANOpener.FileLogForm)
    End Function

    <Fact>
    Public Sub SaveAsThenOpenGivesSameRowsAndLogSettings()
        UI.Run(Sub()
                   Dim form = UI.Main(), logFrm = LogForm(form)
                   Dim saveDir = Folder("saveas"), openDir = Folder("open")
                   ' The description holds a tab, a backslash, a CRLF and a literal "\N", and the
                   ' write data is Nothing; all of these must survive the tab-separated file. The
                   ' final True marks the row as highlighted.
                   form.AddRowWithValues(True, "3", "0x6000", "0x1", "tab" & vbTab & "back\slash" & vbCrLf & "\N", "Unsigned-16", "0", "Hex", "0x1234", "OK", Nothing, "", "RW", False, True)
                   ' A heading row with empty cells.
                   form.AddRowWithValues(False, "", "", "", "Heading", "", "", "", "", "", "", "", "", True, False)
                   ' Read data and status are Nothing, which the Rows result shows as "~".
                   form.AddRowWithValues(False, "5", "0x2002", "0x2", "", "Float-32", "1", "Decimal", Nothing, Nothing, "", "", "RO", False, False)
                   form.SetLogFile(Path.Combine(saveDir, "run.dat"))
                   logFrm.tbLogFileTitle.Text = "Title 1"
                   logFrm.tbLogReadIntervalSec.Text = "2.5"
                   Dim expected = Rows(form), logFile = form.LogFilePathAndName()

                   ' "rows" has no extension; saving adds .cop and remembers the folder in the
                   ' settings.
                   Choose(form.SaveAsToolStripMenuItem, Path.Combine(saveDir, "rows"))
                   Assert.StartsWith("rows.cop - CANOpener", form.Text)
                   Assert.Equal(saveDir, CANOpener.My.MySettings.Default.COPFilePath)
                   ' The copy lives in another folder, so the log path read back must come from
                   ' the file and not from the folder it was opened from.
                   File.Copy(Path.Combine(saveDir, "rows.cop"), Path.Combine(openDir, "copy.cop"))

                   ' The fresh form gets a different log file and blank fields, so matching values
                   ' below can only have come from the file.
                   form = UI.Main()
                   form.SetLogFile(Path.Combine(openDir, "other.dat"))
                   logFrm.tbLogFileTitle.Text = ""
                   logFrm.tbLogReadIntervalSec.Text = ""
                   Choose(form.OpenToolStripMenuItem, Path.Combine(openDir, "copy.cop"))
                   Assert.Equal(expected, Rows(form))
                   ' The highlighted row is shown with a yellow description.
                   Assert.Equal(Color.Yellow, form.mainDGV(CANOpener.MainForm.DGVColumns.Description, 0).Style.BackColor)
                   Assert.Equal(logFile, form.LogFilePathAndName())
                   Assert.Equal("Title 1", logFrm.tbLogFileTitle.Text)
                   Assert.Equal("2.5", logFrm.tbLogReadIntervalSec.Text)
                   Assert.StartsWith("copy.cop - CANOpener", form.Text)
                   Assert.Equal(openDir, CANOpener.My.MySettings.Default.COPFilePath)
                   Assert.Empty(UI.Messages)
               End Sub)
    End Sub

    <Fact>
    Public Sub SaveWritesOpenedFileAndAppendAddsRowsBelow()
        UI.Run(Sub()
                   Dim form = UI.Main()
                   Dim cop = Path.Combine(Folder("append"), "list.cop")
                   ' One row, with the same fifteen fields as Columns.
                   WriteCop(cop, "True|3|First|0x6000|0x1|Unsigned-16|0|RO|Decimal|||||False|False")
                   Choose(form.OpenToolStripMenuItem, cop)
                   ' Any edit after opening marks the title with "*" until Save writes to the
                   ' opened file.
                   form.AddRowWithValues(True, "3", "0x6001", "0x0", "Second", "Unsigned-32", "0", "Decimal", "", "", "", "", "RW", False, False)
                   Assert.StartsWith("*list.cop - CANOpener", form.Text)
                   form.SaveToolStripMenuItem.PerformClick()
                   Assert.StartsWith("list.cop - CANOpener", form.Text)

                   form = UI.Main()
                   form.AddRowWithValues(True, "3", "0x1008", "0x0", "Zero", "String", "0", "Decimal", "", "", "", "", "RO", False, False)
                   ' Append keeps the existing rows and adds the file's rows after them.
                   Choose(form.AppendToolStripMenuItem, cop)
                   Assert.Equal({"Zero", "First", "Second"}, Rows(form, {2}))
                   ' Answering Cancel to the "Clear Entries?" question keeps all three rows.
                   ' Messages come as "title: text", so the part before the first ":" is the
                   ' title.
                   UI.Answers.Enqueue(DialogResult.Cancel)
                   form.OpenToolStripMenuItem.PerformClick()
                   Assert.Equal(3, form.mainDGV.Rows.Count)
                   Assert.Equal("Clear Entries?", UI.Messages.Single().Split(":"c)(0))
               End Sub)
    End Sub

    <Fact>
    Public Sub FileDroppedOnGridOpens()
        UI.Run(Sub()
                   Dim form = UI.Main()
                   Dim cop = Path.Combine(Folder("drop"), "dropped.cop")
                   WriteCop(cop, "True|3|Dropped|0x6000|0x1|Unsigned-16|0|RO|Decimal|||||False|False")
                   form.AddRowWithValues(True, "3", "0x1008", "0x0", "Old", "String", "0", "Decimal", "", "", "", "", "RO", False, False)
                   UI.SetField(form, "gridHasBeenEdited", False) ' as after start: one unedited row
                   Dim data As New DataObject(DataFormats.FileDrop, New String() {cop})
                   ' The protected OnDragDrop is called through reflection, with the file path as
                   ' FileDrop data.
                   UI.CallPrivate(form.mainDGV, "OnDragDrop", New DragEventArgs(data, 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy))
                   ' The old row is replaced, not kept.
                   Assert.Equal({"Dropped"}, Rows(form, {2}))
                   Assert.StartsWith("dropped.cop - CANOpener", form.Text)
               End Sub)
    End Sub

    ' The file keeps its own log file: Acquire One, clicked in the started program, writes it.
    <Fact>
    Public Sub FileNamedOnCommandLineOpensAtStart()
        ' These variables are filled inside UI.Run and used after it, where the program runs as a
        ' separate process.
        Dim cop As String = Nothing, ownLog As String = Nothing
        UI.Run(Sub()
                   cop = Path.Combine(Folder("cmdline"), "cmdline.cop")
                   ownLog = Path.Combine(Folder("cmdline"), "own.dat")
                   WriteCop(cop, "True|3|Started|0x6000|0x1|Unsigned-16|0|RO|Decimal|||||False|False")
                   File.WriteAllText(cop, File.ReadAllText(cop).Replace("LogFile=", "LogFile=" & ownLog))
               End Sub)
        ' CANOpener.exe is looked up next to the test assembly and run under mono, with the .cop
        ' path as its only argument.
        Dim exe = Path.Combine(Path.GetDirectoryName(New Uri(GetType(FileTests).Assembly.CodeBase).LocalPath), "CANOpener.exe")
        Dim info As New ProcessStartInfo("mono", """" & exe & """ """ & cop & """") With {.UseShellExecute = False}
        info.EnvironmentVariables("MONO_IOMAP") = "all"
        ' CANCOMM_BUS points the started program at the same bus file the tests append to.
        info.EnvironmentVariables("CANCOMM_BUS") = UI.BusFile
        Using program = Process.Start(info)
            Try
                Dim deadline = DateTime.Now.AddSeconds(30)
                ' Polls xwininfo for up to 30 seconds until a window titled with the opened file
                ' appears, which shows the file was loaded at start.
                Do Until WindowNames().Contains("""cmdline.cop - CANOpener""") OrElse DateTime.Now > deadline
                    Thread.Sleep(300)
                Loop
                Assert.Contains("""cmdline.cop - CANOpener""", WindowNames())
                ' Singleline lets .*? cross lines. Group 1 is the main window's id, and group 2 is
                ' the first "Acquire One" window listed after it.
                Dim ids = Regex.Match(WindowNames(), "(0x[0-9a-f]+) ""cmdline\.cop - CANOpener"".*?(0x[0-9a-f]+) ""Acquire One""", RegexOptions.Singleline).Groups
                ' xdotool raises the main window, moves to 5,5 inside the button and clicks it.
                Process.Start("xdotool", "windowraise " & ids(1).Value & " mousemove --window " & ids(2).Value & " 5 5 click 1").WaitForExit()
                deadline = DateTime.Now.AddSeconds(10)
                ' ownLog is named only by the file's own LogFile entry, so its existence shows
                ' that the opened file's settings were used.
                Do Until File.Exists(ownLog) OrElse DateTime.Now > deadline
                    Thread.Sleep(300)
                Loop
                Assert.True(File.Exists(ownLog))
            Finally
                ' Killed in Finally so a failed assertion doesn't leave the program running.
                program.Kill()
            End Try
        End Using
    End Sub

    Private Shared Function WindowNames() As String
        ' Lists every window under the root with its id and quoted name. The output is read fully
        ' before waiting for exit, so a full pipe can't block the process.
        Using xwininfo = Process.Start(New ProcessStartInfo("xwininfo", "-root -tree") With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Dim text = xwininfo.StandardOutput.ReadToEnd()
            xwininfo.WaitForExit()
            Return text
        End Using
    End Function

    <Fact>
    Public Sub BadFilesGiveErrorAndProgramGoesOn()
        UI.Run(Sub()
                   Dim form = UI.Main()
                   Dim dir = Folder("bad")
                   Dim foreign = Path.Combine(dir, "foreign.cop"), uneven = Path.Combine(dir, "uneven.cop"), cdl = Path.Combine(dir, "garbage.cdl")
                   ' foreign lacks the signature line, uneven's second row has three fields
                   ' instead of fifteen, and the .cdl has "many" where the import tests have a
                   ' number.
                   File.WriteAllText(foreign, "Not a CANOpener file" & vbLf)
                   WriteCop(uneven, "True|3|Kept|0x6000|0x1|Unsigned-16|0|RO|Decimal|||||False|False", "True|3|Short")
                   File.WriteAllLines(cdl, {"Version", "1000", "log.dat", "many"})

                   Choose(form.OpenToolStripMenuItem, foreign)
                   Assert.Equal("CANOpener Error: File " & foreign & " is not a CANOpener file.", UI.Messages.Last())
                   Assert.Empty(Rows(form))
                   Choose(form.OpenToolStripMenuItem, uneven)
                   ' The row before the bad line is kept.
                   Assert.Equal("CANOpener Error: Error reading file " & uneven & ": line 7 does not have one value for each column.", UI.Messages.Last())
                   Assert.Equal({"Kept"}, Rows(form, {2}))
                   Choose(form.AppendToolStripMenuItem, cdl)
                   ' Appending the broken .cdl leaves the rows as they were, as the check after
                   ' Save confirms.
                   Assert.Equal("CANOpener Error: Error reading file " & cdl, UI.Messages.Last())

                   ' Opening uneven still made it the current file, so putting a directory at its
                   ' path makes Save fail.
                   File.Delete(uneven)
                   Directory.CreateDirectory(uneven)
                   form.SaveToolStripMenuItem.PerformClick()
                   Assert.StartsWith("CANOpener Error: Error writing file " & uneven, UI.Messages.Last())
                   Assert.Equal({"Kept"}, Rows(form, {2}))
                   ' Every failure came as a named error, and none as "Unexpected".
                   Assert.DoesNotContain(UI.Messages, Function(m) m.StartsWith("Unexpected"))
               End Sub)
    End Sub

    <Fact>
    Public Sub LogBrowseChoosesLogFileAndRemembersFolder()
        UI.Run(Sub()
                   Dim form = UI.Main(), logFrm = LogForm(form)
                   Dim dir = Folder("logs")
                   form.LogToFileToolStripMenuItem.PerformClick()
                   Try
                       ' "run" has no extension and becomes run.dat.
                       UI.Answers.Enqueue(UI.ChooseFile(Path.Combine(dir, "run")))
                       logFrm.btnLogToFileBrowse.PerformClick()
                       Assert.Equal(dir, form.logFilePath)
                       Assert.Equal("run.dat", form.logFileName)
                       Assert.Equal("run.dat", logFrm.tbLogFileName.Text)
                       Assert.Equal(dir, CANOpener.My.MySettings.Default.LogFilePath)
                       ' The status text names the full log path.
                       Assert.Equal("Logging to File: Off.   Log file: " & form.LogFilePathAndName(), form.tbLogToFileStatus.Text)
                       Assert.Equal(Path.Combine(dir, "run.dat"), Path.GetFullPath(form.LogFilePathAndName()))
                   Finally
                       logFrm.Hide()
                       logFrm.Owner = Nothing ' an owned form left behind fails in Mono's finalizer at exit
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub ImportCdlBroAndQmapThroughOpen()
        UI.Run(Sub()
                   Dim form = UI.Main()
                   Dim dir = Folder("import")
                   Dim cdl = Path.Combine(dir, "log.cdl"), bro = Path.Combine(dir, "list.bro"), qmap = Path.Combine(dir, "map.qmap")
                   ' In the .cdl, node "0x03" becomes 3, index 24578 becomes 0x6002, subindex 1
                   ' becomes 0x1 and Double becomes Float-64. Read records become RO rows and the
                   ' write record becomes a WO row.
                   File.WriteAllLines(cdl, {"Version 2.00.008", "1000", "log.dat", "2",
                                            "0x03", "Temp", "0x6000", "1", "Unsigned-16", "f1", "i1", "1", "Hex",
                                            "3", "Gain", "24578", "0x2", "Double", "", "", "0", "Decimal",
                                            "1", "3", "Setpoint", "0x10", "0x2002", "2", "Float-32", "w1", "0"})
                   ' In the .bro, RD records become RO rows, with their two values as read data
                   ' and status. WR records become WO rows, with those values as write data and
                   ' status.
                   File.WriteAllLines(bro, {"3",
                                            "Temp", "3", "0x6000", "1", "RD", "Unsigned-16", "f1", "i1", "x",
                                            "Out", "3", "0x6001", "0", "WR", "Unsigned-32", "b1", "w1", "x"})
                   ' The qmap type codes map U16 to Unsigned-16 and DBL to Float-64, and an
                   ' unknown code gives Unknown. The line with no "=" adds no row and no message.
                   File.WriteAllLines(qmap, {"Channel1=3,0x6000,1,U16,Temp", "Channel2=3,0x2002,2,DBL,Gain", "Channel3=3,0x1008,0,XYZ,Name", "garbage"})

                   Choose(form.OpenToolStripMenuItem, cdl)
                   Assert.Equal({"True|3|Temp|0x6000|0x1|Unsigned-16|0|RO|Hex|f1|i1|||False|False",
                                 "False|3|Gain|0x6002|0x2|Float-64|0|RO|Decimal|||||False|False",
                                 "True|3|Setpoint|0x2002|0x2|Float-32|0|WO|Decimal|||0x10|w1|False|False"}, Rows(form))
                   ' Each import starts from a fresh form so rows from earlier imports don't add
                   ' up.
                   form = UI.Main()
                   Choose(form.OpenToolStripMenuItem, bro)
                   Assert.Equal({"True|3|Temp|0x6000|0x1|Unsigned-16|0|RO|Decimal|f1|i1|||False|False",
                                 "True|3|Out|0x6001|0x0|Unsigned-32|0|WO|Decimal|||b1|w1|False|False"}, Rows(form))
                   ' Records whose types name none of the datatype lines are read to the end of the file.
                   File.WriteAllLines(bro, {"3", "Temp", "3", "0x6000", "1", "RD", "String", "f1", "i1",
                                            "Name", "3", "0x1008", "0", "RD", "String", "f2", "i2"})
                   form = UI.Main()
                   Choose(form.OpenToolStripMenuItem, bro)
                   Assert.Equal({"True|3|Temp|0x6000|0x1|String|0|RO|Decimal|f1|i1|||False|False",
                                 "True|3|Name|0x1008|0x0|String|0|RO|Decimal|f2|i2|||False|False"}, Rows(form))
                   form = UI.Main()
                   Choose(form.OpenToolStripMenuItem, qmap)
                   ' Only node, description, index, subindex, type and access are compared, since
                   ' a qmap carries nothing more.
                   Assert.Equal({"3|Temp|0x6000|0x1|Unsigned-16|RO", "3|Gain|0x2002|0x2|Float-64|RO", "3|Name|0x1008|0x0|Unknown|RO"}, Rows(form, {1, 2, 3, 4, 5, 7}))
                   Assert.Empty(UI.Messages)
               End Sub)
    End Sub

    <Fact>
    Public Sub ExportQmapAndCdlOpenAgain()
        UI.Run(Sub()
                   Dim form = UI.Main()
                   Dim dir = Folder("export"), qmap = Path.Combine(dir, "out.qmap"), cdl = Path.Combine(dir, "out.cdl")
                   ' Five rows: an RO Unsigned-16, a disabled Float-64, a String, a WO row with
                   ' write data, and a PDO.
                   form.AddRowWithValues(True, "3", "0x6000", "0x1", "Temp", "Unsigned-16", "0", "Hex", "5", "OK", "", "", "RO", False, False)
                   form.AddRowWithValues(False, "3", "0x2002", "0x2", "Gain", "Float-64", "0", "Decimal", "", "", "", "", "RO", False, False)
                   form.AddRowWithValues(True, "3", "0x1008", "0x0", "Name", "String", "0", "Decimal", "", "", "", "", "RO", False, False)
                   form.AddRowWithValues(True, "3", "0x6001", "0x0", "Out", "Unsigned-32", "0", "Decimal", "", "", "7", "Done", "WO", False, False)
                   form.AddRowWithValues(True, "3", "0x1", "", "Pdo", "Unsigned-8", "0", "Decimal", "", "", "", "", "PDO", False, False)
                   ' The first four rows, all but the PDO, are what the .cdl must give back.
                   Dim cdlRows = Rows(form).Take(4).ToList()

                   ' Filter 1 writes out.qmap. Only Temp and Gain count, the disabled Gain
                   ' included, while the String, write-only and PDO rows are skipped.
                   Choose(form.ExportToolStripMenuItem, Path.Combine(dir, "out"), 1)
                   Assert.Equal("Export Results: Exported 2 SDOs to " & qmap & ". " & vbNewLine & vbNewLine & "Note that PDOs, write-only SDOs, and SDOs of type String or Byte Array are not exported.", UI.Messages.Single())
                   Assert.Equal(dir, CANOpener.My.MySettings.Default.COPFilePath)
                   Choose(form.ExportToolStripMenuItem, cdl, 2)
                   ' The .cdl takes three read rows, the String included, and the one write row.
                   Assert.Equal("Export Results: Exported 3 read SDOs and 1 and write SDOs. PDOs are not exported.", UI.Messages.Last())

                   form = UI.Main()
                   Choose(form.OpenToolStripMenuItem, qmap)
                   Assert.Equal({"3|Temp|0x6000|0x1|Unsigned-16|RO", "3|Gain|0x2002|0x2|Float-64|RO"}, Rows(form, {1, 2, 3, 4, 5, 7}))
                   form = UI.Main()
                   Choose(form.OpenToolStripMenuItem, cdl)
                   ' Read data, status, Hex format and write data all come back through the .cdl.
                   Assert.Equal(cdlRows, Rows(form))
               End Sub)
    End Sub

    <Fact>
    Public Sub QmapExportQuotesCommasAndRefusesBlankDescriptions()
        UI.Run(Sub()
                   Dim form = UI.Main()
                   Dim dir = Folder("qmap"), good = Path.Combine(dir, "good.qmap"), blank = Path.Combine(dir, "blank.qmap")
                   ' A description containing a comma, on an RW row, which is exported like an RO
                   ' row.
                   form.AddRowWithValues(True, "3", "0x6000", "0x1", "a, b", "Signed-32", "0", "Decimal", "", "", "", "", "RW", False, False)
                   form.AddRowWithValues(True, "3", "0x2002", "0x2", "Gain", "Float-32", "0", "Decimal", "", "", "", "", "RO", False, False)
                   Choose(form.ExportToolStripMenuItem, good, 1)
                   Assert.Equal("Export Results: All items exported.", UI.Messages.Single())
                   ' The comma description is quoted; Signed-32 is written as S32 and Float-32 as
                   ' FLT.
                   Assert.Equal({"Channel1=3,0x6000,0x1,S32,""a, b""", "Channel2=3,0x2002,0x2,FLT,Gain"}, File.ReadAllLines(good))

                   ' A description of one space counts as blank.
                   form.AddRowWithValues(True, "3", "0x6001", "0x0", " ", "Unsigned-8", "0", "Decimal", "", "", "", "", "RO", False, False)
                   Choose(form.ExportToolStripMenuItem, blank, 1)
                   Assert.StartsWith("CANOpener Error: Descriptions must not be blank", UI.Messages.Last())
                   ' The refusal happens before any file is created.
                   Assert.False(File.Exists(blank))
               End Sub)
    End Sub

End Class
