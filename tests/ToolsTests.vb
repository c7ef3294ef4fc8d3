Imports System.Text
Imports System.Text.RegularExpressions
Imports CANOpener

''' <summary>
''' Drives the program's tool windows on the UI thread through UI.Run, feeding node data by
''' appending lines to the bus file and checking results in the forms' controls and in UI.Messages;
''' each test starts from UI.Main, which empties the grid, Messages and Answers.
''' </summary>
Public Class ToolsTests

    ''' <summary>
    ''' Turns text into its UTF-8 bytes as uppercase hex with the separators removed, so it can be
    ''' appended to an SDO bus line as a string value; for example "AB" gives "4142".
    ''' </summary>
    Private Shared Function HexOf(ByVal text As String) As String
        Return BitConverter.ToString(Encoding.UTF8.GetBytes(text)).Replace("-", "")
    End Function

    ''' <summary>
    ''' Opens the alarm window with its button, takes it from the main form's alarmFrm field and
    ''' resets it: first filter column, empty filter text and an emptied grid, so rows from an
    ''' earlier test don't count.
    ''' </summary>
    Private Shared Function Alarms(ByVal form As MainForm) As AlarmForm
        form.btnAlarms.PerformClick()
        Dim frm = CType(UI.GetField(form, "alarmFrm"), AlarmForm)
        frm.cbFilter.SelectedIndex = 0
        frm.txtFilter.Text = ""
        frm.btnClear.PerformClick()
        Return frm
    End Function

    ''' <summary>
    ''' Reads one named column of every grid row as strings, in row order, so a whole column can be
    ''' compared in one assertion; an empty grid gives an empty array.
    ''' </summary>
    Private Shared Function Col(ByVal frm As AlarmForm, ByVal column As String) As String()
        Return (From r As DataGridViewRow In frm.dgvEmcy.Rows Select CStr(r.Cells(column).Value)).ToArray()
    End Function

    <Fact>
    Public Sub OperationalControlSetsAndReadsState()
        UI.Run(Sub()
                   Dim form = UI.Main()
                   ' Gives node 20 an object at 0x2001 sub 6; the next test's node 22, which has
                   ' only 0x1008, is instead reported as not supporting state reads. Pump(300)
                   ' gives the program time to see the appended line.
                   UI.AppendBus("SDO 20 0x2001 6 00")
                   UI.Pump(300)
                   form.OperationalControlToolStripMenuItem.PerformClick()
                   Dim op = CType(UI.GetField(form, "operationalFrm"), OperationalForm)
                   op.tbNodeForOperational.Text = "20"
                   ' Until a button is pressed the state box holds a prompt rather than a state.
                   Assert.Equal("Press Read for State", op.tbState.Text)
                   ' Set Operational and Set Preoperational each show the new state at once.
                   op.btnSetOp.PerformClick()
                   Assert.Equal("Operational", op.tbState.Text)
                   op.btnSetPreop.PerformClick()
                   Assert.Equal("Preoperational", op.tbState.Text)
                   ' A fresh read returns the state last set, so the preoperational value came
                   ' back from the node.
                   op.btnReadOperationalStatus.PerformClick()
                   Assert.Equal("Preoperational", op.tbState.Text)
                   ' No message box appeared during the whole sequence.
                   Assert.Empty(UI.Messages)
                   op.Hide()
               End Sub)
    End Sub

    <Fact>
    Public Sub OperationalControlReportsNodeErrors()
        UI.Run(Sub()
                   Dim form = UI.Main()
                   UI.AppendBus("SDO 22 0x1008 0 00")
                   UI.Pump(300)
                   form.OperationalControlToolStripMenuItem.PerformClick()
                   Dim op = CType(UI.GetField(form, "operationalFrm"), OperationalForm)
                   ' Node 39 has no entry on the bus anywhere in these tests, so it is reported as
                   ' not found.
                   op.tbNodeForOperational.Text = "39"
                   op.btnReadOperationalStatus.PerformClick()
                   Assert.Equal("Node not found", op.tbState.Text)
                   op.tbNodeForOperational.Text = "22"
                   op.btnReadOperationalStatus.PerformClick()
                   Assert.Equal("Node does not support reading operational state.", op.tbState.Text)
                   ' 64 is outside 1-63, yet the state box shows "Unknown" instead of an error
                   ' text.
                   op.tbNodeForOperational.Text = "64"
                   op.btnReadOperationalStatus.PerformClick()
                   Assert.Equal("Unknown", op.tbState.Text)
                   op.tbNodeForOperational.Text = "x"
                   op.btnSetOp.PerformClick()
                   ' Two identical node-ID messages are expected by the end, although only "64"
                   ' and the non-numeric "x" fall outside 1-63.
                   Assert.Equal({"CANOpener Error: Enter a valid node ID (1-63).",
                                 "CANOpener Error: Enter a valid node ID (1-63)."}, UI.Messages)
                   op.Hide()
               End Sub)
    End Sub

    <Fact>
    Public Sub EmergencyIsListedAndShownInMainWindow()
        UI.Run(Sub()
                   Dim form = UI.Main()
                   ' Gives node 23 a format string with two %d placeholders at 0x2004 sub 2 and a
                   ' byte at 0x2007 sub 2 that matches the expected severity 3.
                   UI.AppendBus("SDO 23 0x2004 2 " & HexOf("{5,42} Over %d of %d"), "SDO 23 0x2007 2 03")
                   ' The alarm window is opened and reset before the EMCY line is appended, so the
                   ' emergency lands in an empty grid.
                   Dim frm = Alarms(form)
                   UI.Pump(300)
                   ' Emergencies arrive without any button press, so the grid is polled with
                   ' WaitFor, up to its default five seconds, rather than checked straight after
                   ' appending.
                   UI.AppendBus("EMCY 23 0x1000 1 022C010500")
                   Assert.True(UI.WaitFor(Function() frm.dgvEmcy.Rows.Count = 1))
                   Assert.Equal({"23"}, Col(frm, "Node"))
                   ' The placeholders are filled to give "Over 300 of 5", and the "{5,42}" prefix
                   ' is left out of Error String while its two numbers match Subsystem and Error
                   ' Number below.
                   Assert.Equal({"Over 300 of 5"}, Col(frm, "Error String"))
                   Assert.Equal({"3"}, Col(frm, "Severity"))
                   Assert.Equal({"5"}, Col(frm, "Subsystem"))
                   Assert.Equal({"42"}, Col(frm, "Error Number"))
                   ' "E" marks an alarm received as an emergency; the FIFO test expects "F" for
                   ' alarms read back from the node.
                   Assert.Equal({"E"}, Col(frm, "Source"))
                   ' The time stamp is compared with the clock, allowing five seconds back and one
                   ' second ahead.
                   Assert.InRange(CDate(frm.dgvEmcy.Rows(0).Cells("Time Stamp").Value), DateTime.Now.AddSeconds(-5), DateTime.Now.AddSeconds(1))
                   ' The main window keeps the braces, with a space after the comma, in front of
                   ' the text, unlike the grid's Error String.
                   Assert.Equal("Last Emergency: Node 23: {5, 42} Over 300 of 5", form.tbLastEmergency.Text)
                   ' The alarm count is updated apart from the grid, so it is polled too.
                   Assert.True(UI.WaitFor(Function() form.tbNumAlarms.Text = "Number of Alarms: 1"))
                   frm.Hide()
               End Sub)
    End Sub

    <Fact>
    Public Sub GetAlarmsFromFIFOReadsEntriesUntilMarker()
        UI.Run(Sub()
                   Dim form = UI.Main()
                   ' Node 24 gets a 0x2002 sub 2 value, two format strings each with a severity
                   ' byte, and three 0x2008 sub 0 entries that the test expects to be read in
                   ' turn, the short third one ending the read.
                   UI.AppendBus("SDO 24 0x2002 2 00409C44",
                                "SDO 24 0x2004 1 " & HexOf("{3,17} Limit %d"), "SDO 24 0x2007 1 02",
                                "SDO 24 0x2004 2 " & HexOf("{5,42} Over %d"), "SDO 24 0x2007 2 FD",
                                "SDO 24 0x2008 0 00000200FEFF00000C300000",
                                "SDO 24 0x2008 0 0000010064000000E02E0000",
                                "SDO 24 0x2008 0 000000")
                   Dim frm = Alarms(form)
                   UI.Pump(300)
                   frm.tbNode.Text = "24"
                   ' Reads node 24's alarm FIFO into the grid, which should then hold exactly the
                   ' two full entries.
                   frm.btnGetAlarmsFromFIFO.PerformClick()
                   Assert.Equal(2, frm.dgvEmcy.Rows.Count)
                   ' Sorted by time: raw 12000 / 10 - 1250 = 50 s ago, then 1230 - 1250 = 20 s ago.
                   Assert.Equal({"Limit 100", "Over -2"}, Col(frm, "Error String"))
                   ' Severity bytes 02 and FD are read as signed values, so FD, which is 253
                   ' unsigned, shows as -3.
                   Assert.Equal({"2", "-3"}, Col(frm, "Severity"))
                   Assert.Equal({"3", "5"}, Col(frm, "Subsystem"))
                   Assert.Equal({"17", "42"}, Col(frm, "Error Number"))
                   ' "F" marks alarms read from the FIFO, as opposed to "E" for emergencies
                   ' received live.
                   Assert.Equal({"F", "F"}, Col(frm, "Source"))
                   Assert.Equal({"24", "24"}, Col(frm, "Node"))
                   ' t0 is the expected time of the older alarm; the newer one is checked in a
                   ' window of 27 to 31 seconds after it, around its expected 30-second gap.
                   Dim t0 = DateTime.Now.AddSeconds(-50)
                   Assert.InRange(CDate(frm.dgvEmcy.Rows(0).Cells("Time Stamp").Value), t0.AddSeconds(-3), t0.AddSeconds(1))
                   Assert.InRange(CDate(frm.dgvEmcy.Rows(1).Cells("Time Stamp").Value), t0.AddSeconds(27), t0.AddSeconds(31))
                   ' Node 39 fails on the bus and node 0 fails the 1-63 check, so each click only
                   ' adds a message.
                   frm.tbNode.Text = "39"
                   frm.btnGetAlarmsFromFIFO.PerformClick()
                   frm.tbNode.Text = "0"
                   frm.btnGetAlarmsFromFIFO.PerformClick()
                   Assert.Equal({"CANOpener Error: Error reading alarm FIFO on node 39:" & vbNewLine & "Node not found",
                                 "CANOpener Error: Enter a valid node ID (1-63)."}, UI.Messages)
                   ' The failed reads leave the two rows already in the grid.
                   Assert.Equal(2, frm.dgvEmcy.Rows.Count)
                   frm.Hide()
               End Sub)
    End Sub

    <Fact>
    Public Sub ForceAlarmWritesParameterThenNumber()
        UI.Run(Sub()
                   Dim form = UI.Main()
                   ' Both subs must exist for node 25 so each write has an entry to land in and to
                   ' be read back from.
                   UI.AppendBus("SDO 25 0x2212 3 00000000", "SDO 25 0x2212 4 00")
                   Dim frm = Alarms(form)
                   ' The CAN singleton is read directly to see what the Force button wrote,
                   ' without going through the form.
                   Dim can = RenriRia.Instance()
                   UI.Pump(300)
                   frm.tbForceNode.Text = "25"
                   frm.tbForceAlarmNumber.Text = "7"
                   frm.tbForceParameter.Text = "2.5"
                   frm.rbFloat.Checked = True
                   ' With Float selected, the parameter is read back from sub 3 as a 32-bit float
                   ' and the alarm number from sub 4 as a signed byte.
                   frm.btnForceAlarm.PerformClick()
                   Assert.Equal(2.5F, can.ReadSDO(25, &H2212, 3, TCanType.F32, 0))
                   Assert.Equal(CSByte(7), can.ReadSDO(25, &H2212, 4, TCanType.S8, 0))
                   ' Unsigned-32 accepts 4000000000, which is beyond the range of Integer, and 127
                   ' is the highest alarm number the form allows.
                   frm.rbU32.Checked = True
                   frm.tbForceParameter.Text = "4000000000"
                   frm.tbForceAlarmNumber.Text = "127"
                   frm.btnForceAlarm.PerformClick()
                   Assert.Equal(4000000000UI, can.ReadSDO(25, &H2212, 3, TCanType.U32, 0))
                   Assert.Equal(CSByte(127), can.ReadSDO(25, &H2212, 4, TCanType.S8, 0))
                   Assert.Empty(UI.Messages)
                   frm.Hide()
               End Sub)
    End Sub

    <Fact>
    Public Sub ForceAlarmRejectsBadInput()
        UI.Run(Sub()
                   Dim form = UI.Main()
                   UI.AppendBus("SDO 26 0x2212 3 00000000", "SDO 26 0x2212 4 05")
                   Dim frm = Alarms(form)
                   UI.Pump(300)
                   frm.rbU32.Checked = True
                   ' Each triple is node, alarm number, parameter: 64 fails the node check, 128
                   ' and -1 fail the alarm range, -1 fails Unsigned-32, and 39 passes every check
                   ' but fails on the bus.
                   For Each args In {({"64", "1", "1"}), ({"26", "128", "1"}), ({"26", "-1", "1"}), ({"26", "9", "-1"}), ({"39", "9", "1"})}
                       frm.tbForceNode.Text = args(0)
                       frm.tbForceAlarmNumber.Text = args(1)
                       frm.tbForceParameter.Text = args(2)
                       frm.btnForceAlarm.PerformClick()
                   Next
                   frm.rbFloat.Checked = True
                   frm.tbForceNode.Text = "26"
                   ' Non-numeric text fails the Float-32 check while the node and alarm number are
                   ' still valid.
                   frm.tbForceParameter.Text = "abc"
                   frm.btnForceAlarm.PerformClick()
                   Assert.Equal({"CANOpener Error: Enter a valid node ID (1-63).",
                                 "CANOpener Error: Enter a valid alarm number (0 to 127).",
                                 "CANOpener Error: Enter a valid alarm number (0 to 127).",
                                 "CANOpener Error: Enter a valid Unsigned-32 value for Alarm Parmeter.",
                                 "CANOpener Error: Failed to force alarm. Not all modules support alarm forcing. CAN error was:" & vbNewLine & "Node not found",
                                 "CANOpener Error: Enter a valid Float-32 value for Alarm Parmeter."}, UI.Messages)
                   ' Sub 4 still holds the 05 from setup, so none of the rejected attempts wrote
                   ' an alarm number.
                   Assert.Equal(CSByte(5), RenriRia.Instance().ReadSDO(26, &H2212, 4, TCanType.S8, 0))
                   frm.Hide()
               End Sub)
    End Sub

    <Fact>
    Public Sub AlarmFilterAndClear()
        UI.Run(Sub()
                   Dim form = UI.Main()
                   Dim frm = Alarms(form)
                   ' Rows go straight in through AddAlarmToGrid, without the bus, with only node,
                   ' text and time stamp set.
                   For Each a In {New EmergencyReader.Emergency With {.NodeID = 27, .ErrorString = "Limit 100", .TimeStamp = 1},
                                  New EmergencyReader.Emergency With {.NodeID = 28, .ErrorString = "Limit 7 it's low", .TimeStamp = 2},
                                  New EmergencyReader.Emergency With {.NodeID = 27, .ErrorString = "Over 7", .TimeStamp = 3}}
                       frm.AddAlarmToGrid(a)
                   Next
                   Dim shown = Function() Col(frm, "Error String")
                   ' The text filter matches anywhere in Error String, so "7" keeps both texts
                   ' that contain a 7.
                   frm.txtFilter.Text = "7"
                   Assert.Equal({"Limit 7 it's low", "Over 7"}, shown())
                   ' An asterisk stands for any run of characters, so "Lim*7" keeps only the text
                   ' with Limit before a 7.
                   frm.txtFilter.Text = "Lim*7"
                   Assert.Equal({"Limit 7 it's low"}, shown())
                   ' An apostrophe in the filter is matched as an ordinary character.
                   frm.txtFilter.Text = "it's"
                   Assert.Equal({"Limit 7 it's low"}, shown())
                   ' A filter of asterisks only matches every row.
                   frm.txtFilter.Text = "**"
                   Assert.Equal(3, shown().Length)
                   ' Index 1 of cbFilter filters on the node instead, so "27" keeps both node-27
                   ' rows.
                   frm.cbFilter.SelectedIndex = 1
                   frm.txtFilter.Text = "27"
                   Assert.Equal({"Limit 100", "Over 7"}, shown())
                   ' Clear empties the grid, so even an empty filter shows nothing afterwards.
                   frm.btnClear.PerformClick()
                   frm.txtFilter.Text = ""
                   Assert.Empty(shown())
                   frm.Hide()
               End Sub)
    End Sub

    <Fact>
    Public Sub TimeStampNowShowsCurrentTime()
        UI.Run(Sub()
                   Dim form = UI.Main()
                   form.TimeStampToolsToolStripMenuItem.PerformClick()
                   Dim ts = CType(UI.GetField(form, "timeStampFrm"), TimeStampForm)
                   ' Now writes the current time to the output box; the ten-second window covers
                   ' the loss of precision in the displayed text.
                   ts.btnNow.PerformClick()
                   Assert.InRange(DateTime.Parse(ts.tbOutputTime.Text), DateTime.Now.AddSeconds(-5), DateTime.Now.AddSeconds(5))
                   ts.Hide()
               End Sub)
    End Sub

    <Fact>
    Public Sub TimeStampConvertsSecondsFromOrigin()
        UI.Run(Sub()
                   Dim form = UI.Main()
                   form.TimeStampToolsToolStripMenuItem.PerformClick()
                   Dim ts = CType(UI.GetField(form, "timeStampFrm"), TimeStampForm)
                   ' Converts the time stamp as seconds from a fixed origin, so 60 gives one
                   ' minute past the origin named in the assertion, formatted with "G".
                   ts.tbTimeStamp.Text = "60"
                   ts.btnConvert.PerformClick()
                   Assert.Equal(New DateTime(2000, 1, 1, 0, 1, 0).ToString("G"), ts.tbOutputTime.Text)
                   ' Non-numeric and empty input both show the same error text in the output box.
                   For Each bad In {"abc", ""}
                       ts.tbTimeStamp.Text = bad
                       ts.btnConvert.PerformClick()
                       Assert.Equal("Error in input", ts.tbOutputTime.Text)
                   Next
                   ts.Hide()
               End Sub)
    End Sub

    <Fact>
    Public Sub LargeDisplayShowsAndFollowsValue()
        UI.Run(Sub()
                   Dim form = UI.Main()
                   ' Node 29's entry shows as 10 at first; a second line for the same entry,
                   ' appended later, changes it to 11, which the open display has to follow.
                   UI.AppendBus("SDO 29 0x6000 1 0A00")
                   UI.Pump(300)
                   ' Adds a read-only decimal row for that entry; the large display needs exactly
                   ' this one row selected.
                   form.AddRowWithValues(True, "29", "0x6000", "1", "Pressure", "Unsigned-16", 0, "Decimal", "", "", "", "", "RO", False, False, -1)
                   form.mainDGV.ClearSelection()
                   form.mainDGV.Rows(0).Selected = True
                   form.LargeDisplayToolStripMenuItem.PerformClick()
                   ' The large display is a separate form found through OpenForms; Single fails
                   ' the test when none or more than one is open.
                   Dim big = Application.OpenForms.OfType(Of LargeDisplay)().Single()
                   Try
                       ' The title joins the description with the SDO node, index in hex and sub.
                       Assert.Equal("Pressure (SDO 29.6000.1)", big.Text)
                       Assert.Equal("10", big.lblValue.Text)
                       UI.AppendBus("SDO 29 0x6000 1 0B00")
                       ' The display refreshes on its own, so the new value is polled for up to
                       ' five seconds.
                       Assert.True(UI.WaitFor(Function() big.lblValue.Text = "11", 5))
                   Finally
                       ' Closed in Finally so a failed assertion doesn't leave the window open for
                       ' later tests.
                       big.Close()
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub LargeDisplayNeedsOneReadableRow()
        UI.Run(Sub()
                   Dim form = UI.Main()
                   form.AddRowWithValues(True, "29", "0x6000", "1", "A", "Unsigned-16", 0, "Decimal", "", "", "", "", "RO", False, False, -1)
                   ' The second row is write-only, which the large display refuses.
                   form.AddRowWithValues(True, "29", "0x6000", "1", "B", "Unsigned-16", 0, "Decimal", "", "", "", "", "WO", False, False, -1)
                   form.mainDGV.ClearSelection()
                   ' Three attempts, with nothing selected, with both rows selected and with only
                   ' the write-only row; each must give one message and open no window.
                   form.LargeDisplayToolStripMenuItem.PerformClick()
                   form.mainDGV.SelectAll()
                   form.LargeDisplayToolStripMenuItem.PerformClick()
                   form.mainDGV.ClearSelection()
                   form.mainDGV.Rows(1).Selected = True
                   form.LargeDisplayToolStripMenuItem.PerformClick()
                   Assert.Equal(3, UI.Messages.Count)
                   Assert.EndsWith(": Select exactly one row for large display.", UI.Messages(0))
                   Assert.EndsWith(": Select exactly one row for large display.", UI.Messages(1))
                   Assert.EndsWith(": Please select a ""RO"" or ""RW"" SDO row.", UI.Messages(2))
                   Assert.Empty(Application.OpenForms.OfType(Of LargeDisplay)())
               End Sub)
    End Sub

    <Fact>
    Public Sub HelpAndAboutShow()
        UI.Run(Sub()
                   Dim form = UI.Main()
                   ' Help shows exactly the program's Help resource text.
                   form.DocumentationToolStripMenuItem.PerformClick()
                   Dim help = CType(UI.GetField(form, "helpFrm"), frmHelp)
                   Assert.True(help.Visible)
                   Assert.False(String.IsNullOrEmpty(help.tbHelp.Text))
                   Assert.Equal(CANOpener.My.Resources.Resources.Help, help.tbHelp.Text)
                   ' Closing Help only hides it: the form is not disposed and the menu shows the
                   ' same instance again.
                   help.Close()
                   Assert.False(help.Visible)
                   Assert.False(help.IsDisposed)
                   form.DocumentationToolStripMenuItem.PerformClick()
                   Assert.True(help.Visible)
                   help.Hide()

                   Dim title As String = Nothing, details As Boolean
                   ' The About box is modal, so its answer is queued before the menu click; the
                   ' queued action records the title and whether Details is visible, then presses
                   ' Details and OK.
                   UI.Answers.Enqueue(New Action(Of Form)(
                       Sub(dialog)
                           Dim about = CType(dialog, AboutBox)
                           title = about.Text
                           details = about.btnDetails.Visible
                           about.btnDetails.PerformClick()
                           about.btnOK.PerformClick()
                       End Sub))
                   form.AboutToolStripMenuItem.PerformClick()
                   Assert.StartsWith("About ", title)
                   Assert.True(details)
                   ' Pressing Details raises exactly one message box, titled "Application
                   ' Details".
                   Assert.Single(UI.Messages)
                   Assert.StartsWith("Application Details: Full name: CANOpener,", UI.Messages(0))
               End Sub)
    End Sub

    <Fact>
    Public Sub SDOListingsStayBehindPassword()
        UI.Run(Sub()
                   Dim form = UI.Main()
                   form.SDOListingsToolStripMenuItem.PerformClick()
                   Dim listing = CType(UI.GetField(form, "sdoListingFrm"), SDOListingForm)
                   ' The module list holds 30 entries and starts with node 3's module selected.
                   Assert.Equal(30, listing.cbModules.Items.Count)
                   Assert.Equal("Node 3:  Temperature Control Module", listing.cbModules.SelectedItem)
                   Assert.Equal("Node 62:  BRIRIREX CAN Common", listing.cbModules.Items(28))
                   ' A wrong password gives one message and leaves the module list and the Open
                   ' button disabled.
                   listing.tbPassword.Text = "guess"
                   listing.btnEnable.PerformClick()
                   Assert.Equal({"CANOpener: Sorry, wrong password."}, UI.Messages)
                   Assert.False(listing.cbModules.Enabled)
                   Assert.False(listing.btnOpen.Enabled)
                   listing.Hide()
               End Sub)
    End Sub

    <Fact>
    Public Sub EmbeddedListingsHaveSectionTables()
        ' Reads only the assembly's embedded resources, so unlike the other tests it needs no UI
        ' thread.
        Dim asm = GetType(MainForm).Assembly
        For Each name In {"CANOpener.RENRIRIA_Dictionary.html", "CANOpener.Model6000_Dictionary.html"}
            Dim html As String
            Using s = asm.GetManifestResourceStream(name)
                Assert.NotNull(s)
                html = New StreamReader(s).ReadToEnd()
            End Using
            Dim entries As New List(Of String())
            ' Each tbody is one section; its cells are taken with the h or d of their tag in
            ' front, so header cells can be told from data cells before that letter is cut off.
            Dim sections = Regex.Matches(html, "<tbody>(.*?)</tbody>", RegexOptions.Singleline)
            Assert.NotEmpty(sections)
            For Each section As Match In sections
                Dim rows = (From r As Match In Regex.Matches(section.Groups(1).Value, "<tr>(.*?)</tr>", RegexOptions.Singleline)
                            Select (From c As Match In Regex.Matches(r.Groups(1).Value, "<t([dh])[^>]*>(.*?)</t\1>")
                                    Select c.Groups(1).Value & c.Groups(2).Value).ToArray()).ToList()
                ' Every section needs at least three rows, a second row of exactly five header
                ' cells, and five cells in each row after it; the first row is not checked.
                Assert.True(rows.Count >= 3)
                Assert.All(rows(1), Sub(c) Assert.StartsWith("h", c))
                Assert.Equal(5, rows(1).Length)
                For Each row In rows.Skip(2)
                    Assert.Equal(5, row.Length)
                    entries.Add(row.Select(Function(c) c.Substring(1)).ToArray())
                Next
            Next
            If name.Contains("Model6000") Then
                ' The Model6000 listing must hold exactly entries 0 to 31 in order, each with PPMS
                ' access and the description "Item n".
                Assert.Equal(Enumerable.Range(0, 32).Select(Function(i) i & "|PPMS|Item " & i), entries.Select(Function(e) e(0) & "|" & e(1) & "|" & e(4)))
            Else
                ' In the other listing every entry needs a hex index.sub, an access code and a
                ' type name, and together they must include every object these tests put on the
                ' bus.
                Assert.All(entries, Sub(e)
                                        Assert.Matches("^0x[0-9A-F]{4}\.[0-9A-F]+$", e(0))
                                        Assert.Contains(e(1), {"RO", "RW", "WO"})
                                        Assert.Matches("^(unsigned \d+-bit|signed \d+-bit|float|string|domain)$", e(2))
                                    End Sub)
                Assert.Subset(entries.Select(Function(e) e(0)).ToHashSet(),
                              New HashSet(Of String)({"0x1008.0", "0x1800.1", "0x1800.2", "0x1800.3", "0x2001.6", "0x2002.2", "0x2004.1", "0x2007.1", "0x2008.0", "0x2212.3", "0x2212.4"}))
            End If
        Next
    End Sub

    <Fact>
    Public Sub Model6000IsAbsentOnMono()
        UI.Run(Sub()
                   Dim form = UI.Main()
                   ' Under Mono the reader is disabled, its menu item is hidden and reading an
                   ' entry throws.
                   Assert.False(Model6000.Instance().Enabled)
                   Dim access = CType(form.mainDGV.Columns(MainForm.DGVColumns.Access), DataGridViewComboBoxColumn)
                   ' Without that reader the access column offers no PPMS choice.
                   Assert.Equal({"RW", "RO", "WO", "PDO"}, access.Items.Cast(Of String)())
                   Assert.False(form.ReadModel6000DescriptionsToolStripMenuItem.Available)
                   Assert.True(form.SanitizeDescriptionsToolStripMenuItem.Available)
                   Assert.Throws(Of Model6000Exception)(Function() Model6000.Instance().GetOne(1))
               End Sub)
    End Sub

    ' Read Model 6000 Descriptions, with the PPMS access the grid has when Model6000 is enabled.
    <Fact>
    Public Sub Model6000DescriptionsAddPPMSRows()
        UI.Run(Sub()
                   Dim form = UI.Main(), g = form.mainDGV
                   Dim access = CType(g.Columns(MainForm.DGVColumns.Access), DataGridViewComboBoxColumn)
                   ' Of the three lines in the descriptions file, the middle one has no number
                   ' before "x", and only the other two are expected to become rows.
                   Dim file = Path.Combine(UI.TempFolder, "descriptions.txt")
                   IO.File.WriteAllLines(file, {"207xField Set", "no PPMS line", "101xHeater"})
                   ' PPMS is added to the access choices so the new rows' access value is
                   ' accepted; Finally removes it and the rows so later tests see the Mono setup
                   ' again.
                   access.Items.Add("PPMS")
                   Try
                       ' Answers are queued in the order the dialogs open: first the descriptions
                       ' form, then the file dialog that its Choose Files button opens.
                       UI.Answers.Enqueue(New Action(Of Form)(
                           Sub(dialog)
                               Dim frm = CType(dialog, GetModel6000Descriptions)
                               frm.btnChooseFiles.PerformClick()
                               frm.btnAddToGrid.PerformClick()
                               frm.btnClose.PerformClick()
                           End Sub))
                       UI.Answers.Enqueue(UI.ChooseFile(file))
                       form.ReadModel6000DescriptionsToolStripMenuItem.PerformClick()
                       ' The program reports two added rows, so the line without a number is
                       ' skipped without a message.
                       Assert.Equal({"CANOpener: 2 row(s) added to the grid."}, UI.Messages)
                       Assert.Equal({"39|PPMS|Field Set", "1|PPMS|Heater"},
                                    From r As DataGridViewRow In g.Rows Select r.Cells(MainForm.DGVColumns.Index).Value & "|" & r.Cells(MainForm.DGVColumns.Access).Value & "|" & r.Cells(MainForm.DGVColumns.Description).Value)
                   Finally
                       g.Rows.Clear()
                       access.Items.Remove("PPMS")
                   End Try
               End Sub)
    End Sub

End Class
