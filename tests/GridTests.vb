Imports System.Drawing
Imports C = CANOpener.MainForm.DGVColumns

''' <summary>
''' Drives the main form's SDO grid through its buttons, keys, menus and mouse handlers, then checks
''' cell values, statuses, colours and settings. Every test runs inside UI.Run, takes the form from
''' Grid, fills rows with Add or Heading, acts on the form, and reads results back with Texts or by
''' indexing single cells. Node 40's bus entries are appended only on the first Grid call, guarded
''' by the shared busReady flag. Dialogs are answered by queueing a value on UI.Answers before the
''' click that raises them. Tests that flip Automatic Row Addition or Options items flip them back
''' in Finally, so later tests start from the same state.
''' </summary>
Public Class GridTests

    ''' <summary>
    ''' Shared by every test in the class, so node 40's entries are appended once no matter how many
    ''' tests call Grid.
    ''' </summary>
    Private Shared busReady As Boolean

    ''' <summary>The main form with an empty grid; node 40's objects on the bus.</summary>
    Private Shared Function Grid() As CANOpener.MainForm
        If Not busReady Then
            ' Node 40 gets index 0x3000 subindices 1 to 7 as storage for the write tests, and
            ' 0x3001 subindices 1 and 2 with fixed data. The read tests show FEFF read as 0xFFFE,
            ' which is -2 as Signed-16, so the bytes are taken low byte first.
            UI.AppendBus("SDO 40 0x3000 1 0000", "SDO 40 0x3000 2 0000", "SDO 40 0x3000 3 0000",
                         "SDO 40 0x3000 4 00", "SDO 40 0x3000 5 00", "SDO 40 0x3000 6 00", "SDO 40 0x3000 7 00",
                         "SDO 40 0x3001 1 FEFF", "SDO 40 0x3001 2 0000A03F")
            UI.Pump(400)
            busReady = True
        End If
        ' Each test's row indexes count from 0 because the grid starts empty.
        Return UI.Main()
    End Function

    ''' <summary>
    ''' Adds one enabled, non-heading row through the form's own AddRowWithValues and returns its
    ''' index. The defaults give Decimal format, byte offset 0, description d and no write data, so
    ''' each test names only what it checks.
    ''' </summary>
    Private Shared Function Add(ByVal form As CANOpener.MainForm, ByVal node As String, ByVal index As String, ByVal subindex As String,
                                ByVal type As String, ByVal access As String, Optional ByVal format As String = "Decimal",
                                Optional ByVal writeData As String = "", Optional ByVal description As String = "d",
                                Optional ByVal byteOffset As String = "0") As Integer
        form.AddRowWithValues("True", node, index, subindex, description, type, byteOffset, format, "", "", writeData, "", access, False, False, -1)
        ' Returns Rows.Count - 1, so it must be called while AllowUserToAddRows is off; when it is
        ' on, the last row is the blank new row.
        Return form.mainDGV.Rows.Count - 1
    End Function

    Private Shared Function Heading(ByVal form As CANOpener.MainForm, ByVal text As String) As Integer
        ' Passes only the description text and True for isHeading, which is why the selected-row
        ' tests later find a heading's Node, Index and isHighlighted cells left blank or False.
        form.AddRowWithValues("True", "", "", "", text, "", "", "", "", "", "", "", "", True, False, -1)
        Return form.mainDGV.Rows.Count - 1
    End Function

    ''' <summary>Selects whole rows, the current cell on a read-only column (Mono clones a cell's
    ''' edit state into copied rows).</summary>
    Private Shared Sub SelectRows(ByVal g As DataGridView, ByVal ParamArray rows() As Integer)
        ' CurrentCell is set before ClearSelection because setting it can select that cell, and
        ' the clear drops that selection so only the listed rows end up selected.
        g.CurrentCell = g(C.ReadData, rows(0))
        g.ClearSelection()
        For Each r In rows
            g.Rows(r).Selected = True
        Next
    End Sub

    Private Shared Sub Click(ByVal g As DataGridView, ByVal column As C, ByVal row As Integer)
        ' Calls the grid's protected OnCellClick directly, as a mouse click on that cell would, so
        ' button columns fire without real mouse input.
        UI.CallPrivate(g, "OnCellClick", New DataGridViewCellEventArgs(column, row))
    End Sub

    Private Shared Function Texts(ByVal g As DataGridView, ByVal column As C) As String
        ' CStr turns Nothing into an empty string, so a blank new row shows up as a trailing
        ' comma, as in r1,r2,r0,r3, in the drag test.
        Return String.Join(",", From r As DataGridViewRow In g.Rows Select CStr(r.Cells(column).Value))
    End Function

    ' Read button, Enter and Read Selected.
    <Fact>
    Public Sub ReadButtonEnterAndReadSelectedShowValues()
        UI.Run(Sub()
                   Dim form = Grid(), g = form.mainDGV
                   Dim hex = Add(form, "3", "0x6000", "1", "Unsigned-16", "RO", "Hex")
                   Dim dec = Add(form, "3", "0x6000", "1", "Unsigned-16", "RW")
                   Dim str = Add(form, "3", "0x1008", "0", "String", "RO")
                   Dim s16 = Add(form, "40", "0x3001", "1", "Signed-16", "RO")
                   ' The Hex row shows node 3's 0x1234 object in hex. The Decimal row on the same
                   ' object shows 4660, because 0x1234 = 4660.
                   Click(g, C.ReadButton, hex)
                   Assert.Equal("0x1234", g(C.ReadData, hex).Value)
                   Assert.Equal("Success", g(C.ReadStatus, hex).Value)
                   g.CurrentCell = g(C.ReadData, dec)
                   ' Plain Enter reads the current cell's row, here row dec, without any button
                   ' click.
                   UI.CallPrivate(g, "ProcessDialogKey", Keys.Enter)
                   Assert.Equal("4660", g(C.ReadData, dec).Value)
                   SelectRows(g, str, s16)
                   ' Read Selected reads both selected rows in one action. The String row gives
                   ' its text and node 40's Signed-16 object gives -2.
                   form.ReadSelectedSDOsToolStripMenuItem.PerformClick()
                   Assert.Equal("TCM,-2", g(C.ReadData, str).Value & "," & g(C.ReadData, s16).Value)
                   Assert.Equal("Success", g(C.ReadStatus, s16).Value)
               End Sub)
    End Sub

    ' Display of values by format, type and byte offset.
    <Fact>
    Public Sub ReadShowsValuesByFormatTypeAndByteOffset()
        UI.Run(Sub()
                   Dim form = Grid(), g = form.mainDGV
                   Add(form, "40", "0x3001", "1", "Signed-16", "RO", "Hex")
                   Add(form, "40", "0x3001", "2", "Float-32", "RO")
                   Add(form, "3", "0x6000", "1", "Unknown", "RO")
                   Add(form, "3", "0x6000", "1", "Unsigned-8", "RO", byteOffset:="1")
                   Add(form, "3", "0x1008", "0", "String", "RO", "Hex")
                   SelectRows(g, 0, 1, 2, 3, 4)
                   ' One Read Selected fills all five rows. FEFF as Hex Signed-16 gives 0xFFFE and
                   ' 0000A03F as Float-32 gives 1.25. The Unknown type falls back to hex 0x1234
                   ' even with Decimal format. Byte offset 1 of that object gives 18, the high
                   ' byte 0x12. The String in Hex shows its bytes as 0x54434D.
                   form.ReadSelectedSDOsToolStripMenuItem.PerformClick()
                   Assert.Equal("0xFFFE,1.25,0x1234,18,0x54434D", Texts(g, C.ReadData))
               End Sub)
    End Sub

    ' Errors named in the status.
    <Fact>
    Public Sub ReadErrorsAreNamed()
        UI.Run(Sub()
                   Dim form = Grid(), g = form.mainDGV
                   Add(form, "100", "0x6000", "1", "Unsigned-16", "RO")
                   Add(form, "40", "0x3FFF", "0", "Unsigned-16", "RO")
                   Add(form, "200", "0x6000", "1", "Unsigned-16", "RO")
                   Dim wo = Add(form, "3", "0x6000", "1", "Unsigned-16", "WO")
                   ' Row 3 is write-only. Clicking its Read button sets no status, and its
                   ' ReadData stays empty, which is the empty last field in ---,---,---,.
                   For r = 0 To 3
                       Click(g, C.ReadButton, r)
                   Next
                   ' Node 100 has no bus entries, 0x3FFF is absent from node 40's dictionary, and
                   ' node 200 is past 127, the highest node the validation test accepts. So row 2
                   ' is an invalid entry and its status points at the red cell.
                   Assert.Equal("Error: Node not found", g(C.ReadStatus, 0).Value)
                   Assert.Equal("Error: Object does not exist in the object dictionary.", g(C.ReadStatus, 1).Value)
                   Assert.Equal("Invalid entry. Fix item highlighted in red.", g(C.ReadStatus, 2).Value)
                   Assert.Equal("---,---,---,", Texts(g, C.ReadData))
                   Assert.Equal("", g(C.ReadStatus, wo).Value)
               End Sub)
    End Sub

    ' Write button, Shift+Enter and Write Selected, read back.
    <Fact>
    Public Sub WriteButtonShiftEnterAndWriteSelectedStoreValues()
        UI.Run(Sub()
                   Dim form = Grid(), g = form.mainDGV
                   Dim r1 = Add(form, "40", "0x3000", "1", "Unsigned-16", "RW", writeData:="0x10")
                   Dim r2 = Add(form, "40", "0x3000", "2", "Unsigned-16", "RW", writeData:="300")
                   Dim r3 = Add(form, "40", "0x3000", "3", "Unsigned-32", "RW", writeData:="70000")
                   ' Three routes to a write: the Write button for r1, Shift+Enter on r2 and Write
                   ' Selected on r3.
                   Click(g, C.WriteButton, r1)
                   g.CurrentCell = g(C.ReadData, r2)
                   ' With Shift held, Enter writes the current row where plain Enter reads it.
                   UI.CallPrivate(g, "ProcessDialogKey", Keys.Enter Or Keys.Shift)
                   SelectRows(g, r3)
                   form.WriteSelectedSDOsToolStripMenuItem.PerformClick()
                   Assert.Equal("Success,Success,Success", Texts(g, C.WriteStatus))
                   SelectRows(g, r1, r2, r3)
                   form.ReadSelectedSDOsToolStripMenuItem.PerformClick()
                   ' The input 0x10 reads back as 16, so hex input is accepted on a write and
                   ' shown in the row's Decimal format.
                   Assert.Equal("16,300,70000", Texts(g, C.ReadData))
               End Sub)
    End Sub

    ' Typed conversion of the input, read back as the bytes written.
    <Fact>
    Public Sub WriteConvertsInputByType()
        UI.Run(Sub()
                   Dim form = Grid(), g = form.mainDGV
                   Add(form, "40", "0x3000", "4", "String", "RW", writeData:="hello")
                   Add(form, "40", "0x3000", "5", "Float-32", "RW", writeData:="2.5")
                   Add(form, "40", "0x3000", "6", "Signed-8", "RW", writeData:="-1")
                   ' The value is above Int64.MaxValue, so this row checks that Unsigned-64 input
                   ' keeps all 64 bits.
                   Add(form, "40", "0x3000", "7", "Unsigned-64", "RW", "Hex", writeData:="0xFFFFFFFFFFFFFFF0")
                   SelectRows(g, 0, 1, 2, 3)
                   form.WriteSelectedSDOsToolStripMenuItem.PerformClick()
                   Assert.Equal("Success,Success,Success,Success", Texts(g, C.WriteStatus))
                   ' The same four rows stay selected, so this read covers exactly what was
                   ' written, and -1 as Signed-8 and 2.5 as Float-32 come back unchanged.
                   form.ReadSelectedSDOsToolStripMenuItem.PerformClick()
                   Assert.Equal("hello,2.5,-1,0xFFFFFFFFFFFFFFF0", Texts(g, C.ReadData))
               End Sub)
    End Sub

    ' Errors named in the write status.
    <Fact>
    Public Sub WriteErrorsAreNamed()
        UI.Run(Sub()
                   Dim form = Grid(), g = form.mainDGV
                   ' Each row aims at one failure: 300 is past Unsigned-8's 0 to 255, abc is not a
                   ' number, the write cell is empty, node 100 is not on the bus, the subindex is
                   ' zz, the type is Unknown, the type is Byte Array.
                   Add(form, "40", "0x3000", "1", "Unsigned-8", "RW", writeData:="300")
                   Add(form, "40", "0x3000", "1", "Unsigned-16", "RW", writeData:="abc")
                   Add(form, "40", "0x3000", "1", "Unsigned-16", "RW")
                   Add(form, "100", "0x3000", "1", "Unsigned-16", "RW", writeData:="1")
                   Add(form, "40", "0x3000", "zz", "Unsigned-16", "RW", writeData:="1")
                   Add(form, "40", "0x3000", "1", "Unknown", "RW", writeData:="1")
                   Add(form, "40", "0x3000", "1", "Byte Array", "RW", writeData:="1")
                   ' The last row is read-only; clicking its Write button leaves the status empty,
                   ' the final expected entry.
                   Dim ro = Add(form, "3", "0x1008", "0", "String", "RO", writeData:="x")
                   ' ro is the last row index, so the loop clicks every row's Write button once.
                   For r = 0 To ro
                       Click(g, C.WriteButton, r)
                   Next
                   Assert.Equal({"Error: invalid input for type.", "Error: invalid input for type.", "Error: no input value",
                                 "Error: Node not found", "Invalid node, index, or subindex. Fix item highlighted in red.",
                                 "Error: writing with Unknown type is not supported. Select a valid type.",
                                 "Error: writing byte array data is not supported (yet).", ""},
                                 (From r As DataGridViewRow In g.Rows Select CStr(r.Cells(C.WriteStatus).Value)).ToArray())
               End Sub)
    End Sub

    ' Add row, copy to end / below, insert heading, delete.
    <Fact>
    Public Sub EditMenusAddCopyInsertHeadingAndDelete()
        UI.Run(Sub()
                   Dim form = Grid(), g = form.mainDGV
                   Add(form, "3", "0x6000", "1", "Unsigned-16", "RO", description:="A")
                   Add(form, "3", "0x1008", "0", "String", "RO", description:="B")
                   form.AddRowToolStripMenuItem.PerformClick()
                   ' A row from Add Row starts with type Unknown, access RW and Valid False.
                   Assert.Equal("Unknown,RW,False", g(C.Type, 2).Value & "," & g(C.Access, 2).Value & "," & g(C.Valid, 2).Value)
                   SelectRows(g, 1)
                   form.CopySelectedToEndToolStripMenuItem.PerformClick()
                   SelectRows(g, 0)
                   ' Copy to End appended B after the blank row, and Copy Below puts a copy of A
                   ' right under row 0. The copied B at row 4 keeps its index 0x1008.
                   form.CopySelectedBelowToolStripMenuItem.PerformClick()
                   Assert.Equal("A,A,B,,B", Texts(g, C.Description))
                   Assert.Equal("0x1008", g(C.Index, 4).Value)
                   SelectRows(g, 1)
                   ' The heading is inserted just below the selected row 1, at index 2, with
                   ' isHeading set.
                   form.InsertHeadingToolStripMenuItem.PerformClick()
                   Assert.Equal("A,A,---Heading---,B,,B", Texts(g, C.Description))
                   Assert.True(CBool(g(C.isHeading, 2).Value))
                   SelectRows(g, 0, 3)
                   ' Cancel on the first confirm box deletes nothing. The second click queues no
                   ' answer and the delete goes ahead.
                   UI.Answers.Enqueue(DialogResult.Cancel)
                   form.DeleteSelectionToolStripMenuItem.PerformClick()
                   Assert.Equal(6, g.Rows.Count)
                   form.DeleteSelectionToolStripMenuItem.PerformClick()
                   ' Rows 0 (A) and 3 (B) were selected. Removing both from A,A,---Heading---,B,,B
                   ' leaves A,---Heading---,,B.
                   Assert.Equal("A,---Heading---,,B", Texts(g, C.Description))
                   Assert.Equal({"Confirm Deletion: Delete selected rows?", "Confirm Deletion: Delete selected rows?"}, UI.Messages)
               End Sub)
    End Sub

    ' Enable/disable, set node / index, highlight for the selected rows.
    <Fact>
    Public Sub SelectedRowsEnableSetNodeIndexAndHighlight()
        UI.Run(Sub()
                   Dim form = Grid(), g = form.mainDGV
                   Add(form, "3", "0x6000", "1", "Unsigned-16", "RO")
                   Add(form, "3", "0x1008", "0", "String", "RO")
                   Dim h = Heading(form, "H")
                   SelectRows(g, 0, 1, h)
                   ' Disable and Enable apply to the selected heading row as well as to the item
                   ' rows.
                   form.DisableSelectedRowsToolStripMenuItem.PerformClick()
                   Assert.Equal("False,False,False", Texts(g, C.Enabled))
                   form.EnableSelectedRowsToolStripMenuItem.PerformClick()
                   Assert.Equal("True,True,True", Texts(g, C.Enabled))
                   ' The node prompt is answered 41. The heading's node stays empty, so Set Node
                   ' passes over headings.
                   UI.Answers.Enqueue("41")
                   form.SetNodeForSelectedRowsToolStripMenuItem.PerformClick()
                   Assert.Equal("41,41,", Texts(g, C.Node))
                   UI.Answers.Enqueue("1a")
                   ' The index answer 1a is stored as 0x001A, the same four-digit hex form the
                   ' validation test shows for index cells.
                   form.SetIndexForSelectedRowsToolStripMenuItem.PerformClick()
                   Assert.Equal("0x001A,0x001A,", Texts(g, C.Index))
                   ' Highlight sets isHighlighted and a yellow BackColor on the two item rows'
                   ' cells but leaves the heading False.
                   form.HighlightSelectedRowsToolStripMenuItem.PerformClick()
                   Assert.Equal("True,True,False", Texts(g, C.isHighlighted))
                   Assert.Equal(Color.Yellow, g(C.Description, 1).Style.BackColor)
                   Assert.Equal(Color.Yellow, g(C.Node, 1).Style.BackColor)
                   SelectRows(g, 1)
                   ' Unhighlight acts only on the selected row 1, and that row's cells lose the
                   ' yellow.
                   form.UnhighlightSelectedRowsToolStripMenuItem.PerformClick()
                   Assert.Equal("True,False,False", Texts(g, C.isHighlighted))
                   Assert.NotEqual(Color.Yellow, g(C.Description, 1).Style.BackColor)
               End Sub)
    End Sub

    ' A heading's Enabled check box cascades to the rows under it.
    <Fact>
    Public Sub HeadingEnabledCascadesToItsRows()
        UI.Run(Sub()
                   Dim form = Grid(), g = form.mainDGV
                   Dim h = Heading(form, "H1")
                   Add(form, "3", "0x6000", "1", "Unsigned-16", "RO")
                   Add(form, "3", "0x1008", "0", "String", "RO")
                   Heading(form, "H2")
                   Add(form, "3", "0x1008", "0", "String", "RO")
                   ' Setting the cell value, with no click, is enough to cascade. Unchecking H1
                   ' clears Enabled on H1 and the two rows under it and stops at H2, whose rows
                   ' keep True.
                   g(C.Enabled, h).Value = False
                   Assert.Equal("False,False,False,True,True", Texts(g, C.Enabled))
                   ' Checking the heading again sets the rows under it back to True.
                   g(C.Enabled, h).Value = True
                   Assert.Equal("True,True,True,True,True", Texts(g, C.Enabled))
               End Sub)
    End Sub

    ' Validation of node, index, subindex and byte offset cells.
    <Fact>
    Public Sub ValidationMarksBadCellsRedAndNormalisesIndexes()
        UI.Run(Sub()
                   Dim form = Grid(), g = form.mainDGV
                   ' The rows are: a valid SDO with short hex inputs, node 0, a row bad in every
                   ' field, and two PDO rows with no subindex.
                   Add(form, "3", "1a", "0x01", "Unsigned-16", "RO")
                   Add(form, "0", "0x6000", "1", "Unsigned-16", "RO")
                   Add(form, "128", "zz", "100", "Unsigned-16", "RO", byteOffset:="256")
                   Add(form, "3", "a", "", "Unsigned-16", "PDO")
                   Add(form, "3", "10", "", "Unsigned-16", "PDO")
                   ' Index 1a on an SDO row becomes 0x001A, while zz is left as typed. On the PDO
                   ' rows, a becomes 0xA and is valid, but 10 is left unchanged and its index is
                   ' marked red.
                   Assert.Equal("0x001A,0x6000,zz,0xA,10", Texts(g, C.Index))
                   ' Subindex 0x01 is shortened to 0x1, without padding.
                   Assert.Equal("0x1", g(C.SubIndex, 0).Value)
                   Assert.Equal("True,False,False,True,False", Texts(g, C.Valid))
                   ' Salmon is the colour for a bad cell; the lambda compares one cell's own
                   ' Style.BackColor, not the inherited style.
                   Dim red = Function(col As C, row As Integer) g(col, row).Style.BackColor = Color.Salmon
                   Assert.False(red(C.Node, 0) Or red(C.Index, 0) Or red(C.SubIndex, 0))
                   Assert.True(red(C.Node, 1))
                   ' Node 128 is one past the accepted 127. Index zz, subindex 100 and byte offset
                   ' 256 are marked red too.
                   Assert.True(red(C.Node, 2) And red(C.Index, 2) And red(C.SubIndex, 2) And red(C.ByteOffset, 2))
                   Assert.True(red(C.Index, 4))
                   g(C.Node, 1).Value = "127"
                   ' Raising OnCellEndEdit, as the end of a user edit would, revalidates the row
                   ' after the node is set to 127, so Valid turns True and the red goes.
                   UI.CallPrivate(g, "OnCellEndEdit", New DataGridViewCellEventArgs(C.Node, 1))
                   Assert.True(CBool(g(C.Valid, 1).Value))
                   Assert.False(red(C.Node, 1))
               End Sub)
    End Sub

    ' Automatic row addition; a row the user adds copies the row above, subindex counted up.
    <Fact>
    Public Sub AutomaticRowAdditionCopiesRowAbove()
        UI.Run(Sub()
                   Dim form = Grid(), g = form.mainDGV
                   Dim item = form.AutomaticRowAdditionToolStripMenuItem
                   Try
                       ' Subindex 0x0A is the value the new row has to count up from.
                       Add(form, "40", "0x3001", "0x0A", "Signed-16", "RO", "Hex")
                       item.PerformClick()
                       ' Turning the item on sets AllowUserToAddRows, the saved setting and the
                       ' check mark together.
                       Assert.True(g.AllowUserToAddRows And CANOpener.My.MySettings.Default.AutomaticRowAddition And item.Checked)
                       g.CurrentCell = g(C.Description, g.NewRowIndex)
                       g.BeginEdit(False)
                       ' Mono never raises DefaultValuesNeeded; .NET does when the new row is entered.
                       UI.CallPrivate(g, "OnDefaultValuesNeeded", New DataGridViewRowEventArgs(g.Rows(g.NewRowIndex)))
                       g.EditingControl.Text = "typed"
                       ' Typing in the new row and then moving the current cell away commits it.
                       ' The committed row copies the row above, with subindex 0x0A + 1 = 0xB and
                       ' the typed description.
                       g.NotifyCurrentCellDirty(True)
                       g.CurrentCell = g(C.ReadData, 0)
                       Assert.Equal({"True", "40", "typed", "0x3001", "0xB", "Signed-16", "0", "RO", "Hex"},
                                    (From col In Enumerable.Range(0, 9) Select CStr(g(col, 1).Value)).ToArray())
                       ' Right-click Insert Copy Below on the blank new row copies nothing.
                       g.ClearSelection()
                       Dim onNewRow = g.GetCellDisplayRectangle(C.Description, g.NewRowIndex, False)
                       ' clickPoint is placed on the blank new row, so Insert Copy Below has a
                       ' right-click target there and has to add nothing.
                       UI.SetField(form, "clickPoint", New Point(onNewRow.X + 5, onNewRow.Y + 5))
                       form.CopySelectedBelowToolStripMenuItem.PerformClick()
                       item.PerformClick()
                       Assert.False(g.AllowUserToAddRows Or CANOpener.My.MySettings.Default.AutomaticRowAddition Or item.Checked)
                       ' Turning the item off dropped the blank new row, which leaves the first
                       ' row and the committed copy.
                       Assert.Equal(2, g.Rows.Count)
                   Finally
                       ' Turns the item off again if an assertion stopped the test midway, so the
                       ' saved setting does not carry into later tests.
                       If item.Checked Then item.PerformClick()
                   End Try
               End Sub)
    End Sub

    ' Drag a row to another place.
    <Fact>
    Public Sub DragMovesRow()
        UI.Run(Sub()
                   Dim form = Grid(), g = form.mainDGV
                   For Each d In {"r0", "r1", "r2", "r3"}
                       Add(form, "3", "0x6000", "1", "Unsigned-16", "RO", description:=d)
                   Next
                   UI.Pump()
                   ' Replays a drag by calling the protected handlers in order: mouse down on the
                   ' source row's ReadData cell, drop at the target in screen coordinates, then
                   ' mouse up. The DataObject carries the source row.
                   Dim drag = Sub(fromRow As Integer, target As Point)
                                  Dim from = g.GetCellDisplayRectangle(C.ReadData, fromRow, False)
                                  Dim down = New MouseEventArgs(MouseButtons.Left, 1, from.X + 5, from.Y + 5, 0)
                                  UI.CallPrivate(g, "OnMouseDown", down)
                                  Dim screen = g.PointToScreen(target)
                                  UI.CallPrivate(g, "OnDragDrop", New DragEventArgs(New DataObject(g.Rows(fromRow)), 0, screen.X, screen.Y, DragDropEffects.Move, DragDropEffects.Move))
                                  UI.CallPrivate(g, "OnMouseUp", down)
                              End Sub
                   Dim onRow2 = g.GetCellDisplayRectangle(C.Description, 2, False)
                   ' r0 dropped on row 2 lands at index 2, giving r1,r2,r0,r3.
                   drag(0, New Point(onRow2.X + 5, onRow2.Y + 5))
                   Assert.Equal("r1,r2,r0,r3", Texts(g, C.Description))
                   ' A drop at half the column-header height is above every row, so r3 moves to
                   ' the top.
                   drag(3, New Point(onRow2.X + 5, g.ColumnHeadersHeight \ 2))
                   Assert.Equal("r3,r1,r2,r0", Texts(g, C.Description))
                   ' executingRowMove is back to False once the drop has finished.
                   Assert.False(g.executingRowMove)
                   ' With Automatic Row Addition: a drop on the new row moves the row above it; the
                   ' new row itself is not moved.
                   form.AutomaticRowAdditionToolStripMenuItem.PerformClick()
                   Try
                       Dim onNewRow = g.GetCellDisplayRectangle(C.Description, g.NewRowIndex, False)
                       ' With the blank new row present, r3 at row 0 dropped on the new row lands
                       ' last among the data rows, just above the new row.
                       drag(0, New Point(onNewRow.X + 5, onNewRow.Y + 5))
                       Assert.Equal("r1,r2,r0,r3,", Texts(g, C.Description))
                       ' Dragging the new row itself leaves the order unchanged.
                       drag(g.NewRowIndex, New Point(onRow2.X + 5, onRow2.Y + 5))
                       Assert.Equal("r1,r2,r0,r3,", Texts(g, C.Description))
                       Assert.False(g.executingRowMove)
                   Finally
                       ' Turns Automatic Row Addition off again whatever the assertions did.
                       form.AutomaticRowAdditionToolStripMenuItem.PerformClick()
                   End Try
               End Sub)
    End Sub

    ' Sanitize Descriptions after its confirm box, past the empty new row of Automatic Row Addition.
    <Fact>
    Public Sub SanitizeDescriptionsRemovesQuotesWhenConfirmed()
        UI.Run(Sub()
                   Dim form = Grid(), g = form.mainDGV
                   Dim item = form.AutomaticRowAdditionToolStripMenuItem
                   Add(form, "3", "0x6000", "1", "Unsigned-16", "RO", description:="a ""b""")
                   Heading(form, """H""")
                   ' Cancel on the first confirm box leaves every quote in place.
                   UI.Answers.Enqueue(DialogResult.Cancel)
                   form.SanitizeDescriptionsToolStripMenuItem.PerformClick()
                   Assert.Equal("a ""b"",""H""", Texts(g, C.Description))
                   ' The second run happens with Automatic Row Addition on, so its blank new row
                   ' sits at the end. No answer is queued, and the sanitizing goes ahead.
                   item.PerformClick()
                   Try
                       form.SanitizeDescriptionsToolStripMenuItem.PerformClick()
                   Finally
                       item.PerformClick()
                   End Try
                   ' Each quote mark became a space, in the heading as in the item row.
                   Assert.Equal("a  b , H ", Texts(g, C.Description))
                   ' One confirm box was shown for each of the two runs.
                   Assert.Equal(2, UI.Messages.Count)
               End Sub)
    End Sub

    ' Find / Find Next in all columns, past an unread row, with wrap and not found.
    <Fact>
    Public Sub FindAndFindNextGoToMatches()
        UI.Run(Sub()
                   Dim form = Grid(), g = form.mainDGV
                   ' The Find form is read from the private frmFind field so its buttons, text box
                   ' and status label can be driven directly.
                   Dim find = CType(UI.GetField(form, "frmFind"), CANOpener.FindStringForm)
                   Try
                       ' This row passes Nothing for three cells and leaves out the last argument;
                       ' it stands for a row never read, and the search has to get past it.
                       form.AddRowWithValues("True", "3", "0x1008", "0x0", "Module Name", "String", "0", "Decimal", Nothing, Nothing, "", Nothing, "RO", False, False)
                       Add(form, "3", "0x6000", "1", "Unsigned-16", "RO", description:="alpha one")
                       Add(form, "3", "0x6000", "1", "Unsigned-16", "RO", description:="beta")
                       Add(form, "3", "0x6000", "1", "Unsigned-16", "RO", description:="Alpha two")
                       g.CurrentCell = g(C.ReadData, 0)
                       form.FindToolStripMenuItem.PerformClick()
                       ' The test waits for the Find form to become visible before using its
                       ' controls.
                       Assert.True(UI.WaitFor(Function() find.Visible))
                       ' btnSetAll is pressed so the search covers all columns, as the test's
                       ' heading says.
                       find.btnSetAll.PerformClick()
                       ' ALPHA finds both alpha one and Alpha two, so matching ignores case.
                       find.tbStringToFind.Text = "ALPHA"
                       find.btnFindNext.PerformClick()
                       Assert.Equal(New Point(C.Description, 1), g.CurrentCellAddress)
                       form.FindNextToolStripMenuItem.PerformClick()
                       Assert.Equal(New Point(C.Description, 3), g.CurrentCellAddress)
                       Assert.Equal("", find.lblStatus.Text)
                       ' From row 3, the last match, Find Next wraps to row 1 and reports it in
                       ' lblStatus, which was empty after the plain move before.
                       form.FindNextToolStripMenuItem.PerformClick()
                       Assert.Equal(New Point(C.Description, 1), g.CurrentCellAddress)
                       Assert.Equal("Reached bottom and wrapped around to top.", find.lblStatus.Text)
                       find.tbStringToFind.Text = "gamma"
                       ' A text with no match leaves the failure message in lblStatus.
                       form.FindNextToolStripMenuItem.PerformClick()
                       Assert.Equal("Failed to locate search text", find.lblStatus.Text)
                   Finally
                       find.Hide()
                       ' Mono's finalizers fail at exit on hidden forms still owned by the main form.
                       find.Owner = Nothing
                   End Try
               End Sub)
    End Sub

    ' The Options menu changes the grid and My.Settings.
    <Fact>
    Public Sub OptionsMenuChangesGridAndSettings()
        UI.Run(Sub()
                   Dim form = Grid(), g = form.mainDGV
                   Dim settings = CANOpener.My.MySettings.Default
                   Dim items = {form.DisplayFormatColumnToolStripMenuItem, form.DisplayByteOffsetColumnToolStripMenuItem,
                                form.BoldStatusOnReadAndWriteToolStripMenuItem, form.BeginnerModeToolStripMenuItem}
                   ' The starting check states are saved so Finally can put each item back.
                   Dim was = (From i In items Select i.Checked).ToArray()
                   Try
                       Dim row = Add(form, "3", "0x6000", "1", "Unsigned-16", "RO")
                       Dim boldAfterRead = Function()
                                               Click(g, C.ReadButton, row)
                                               Return g(C.ReadStatus, row).InheritedStyle.Font.Bold
                                           End Function
                       ' Defaults: both column options off, bold status and beginner mode on.
                       Assert.Equal({False, False, True, True}, was)
                       Assert.True(boldAfterRead())
                       For Each i In items
                           ' Each click flips the item's check mark and its saved setting.
                           i.PerformClick()
                       Next
                       Assert.Equal({True, True, False, False}, (From i In items Select i.Checked).ToArray())
                       Assert.Equal({True, True, False, False}, {settings.DisplayFormatColumn, settings.DisplayByteOffsetColumn,
                                                               settings.BoldStatusOnReadAndWrite, settings.BeginnerMode})
                       Assert.True(g.Columns(C.ReadFormat).Visible And g.Columns(C.ByteOffset).Visible)
                       ' Turning bold off also unbolds a status that is already shown, not only
                       ' later ones.
                       Assert.False(g(C.ReadStatus, row).InheritedStyle.Font.Bold)
                       Assert.False(boldAfterRead())
                       ' Turning the two column items off again hides both columns and clears
                       ' DisplayFormatColumn.
                       items(0).PerformClick()
                       items(1).PerformClick()
                       Assert.False(g.Columns(C.ReadFormat).Visible Or g.Columns(C.ByteOffset).Visible Or settings.DisplayFormatColumn)
                   Finally
                       For n = 0 To items.Length - 1
                           ' An item is clicked back only when it differs from its saved state, so
                           ' a test that already restored it is not flipped twice.
                           If items(n).Checked <> was(n) Then items(n).PerformClick()
                       Next
                   End Try
               End Sub)
    End Sub

End Class
