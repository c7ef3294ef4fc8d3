''' <summary>
''' Shows the PDOs collected on the CAN bus in a grid, converts between node/PDO number and COB-ID,
''' and reads or writes a node's PDO communication parameters over SDO. Activating the form
''' refreshes the grid and starts a timer, and each tick rebuilds the grid from the publisher's
''' collection and then empties it, so every refresh shows only PDOs gathered since the previous
''' one. The conversion and configuration buttons share text-box parsers that check ranges and
''' rewrite valid input in canonical "0x" hex form. When the user closes the form it is only hidden
''' and focus returns to the owner, so the same instance is reused.
''' </summary>
Public Class PDOToolsForm
    ''' <summary>
    ''' Label texts for an empty grid; UpdatePDOGridView picks one depending on whether PDO reading
    ''' is enabled.
    ''' </summary>
    Const PDO_READ_NOT_ENABLED As String = "Enable PDO read to populate the list."
    Const NO_PDOS_ON_BUS As String = "No PDOs found on bus."

    'event publisher for recently received PDO data
    Private pdoRd As RENRIRIAEventPublisher = RENRIRIAEventPublisher.Instance(False)

    'for accessing old RENRIRIA comms modules
    Private can As RenriRia = RenriRia.Instance(False)

    'will handle sorting of PDO grid 
    Private myPDOComparer As New PDOComparer

    ''' <summary>
    ''' Refreshes at once rather than waiting for the first tick, and restarts the timer that
    ''' FormClosing stops.
    ''' </summary>
    Private Sub PDOToolsForm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        UpdatePDOGridView()
        timerForRecentPDOs.Enabled = True
    End Sub

    Private Sub PDOToolsForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The timer is stopped for every close reason. Only a user close is cancelled and turned
        ' into a hide, so Activated can later restart the timer on the same instance.
        timerForRecentPDOs.Enabled = False
        If e.CloseReason = CloseReason.UserClosing Then
            Hide()
            e.Cancel = True
            Me.Owner.Activate()
        End If
    End Sub

    Private Sub timerForRecentPDOs_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timerForRecentPDOs.Tick
        UpdatePDOGridView()
    End Sub

    Private Sub PDOToolsForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'this approach prevents illegal letters, postive/negative signs, and decmial points from being entered
        recentPDOGridView.Columns("Node").ValueType = GetType(Integer)
        recentPDOGridView.Columns("PDONumber").ValueType = GetType(Integer)
    End Sub

    Friend Sub UpdatePDOGridView()
        'this was one approach for sorting the results
        './/http://msdn.microsoft.com/en-us/library/65x9wcde%28v=vs.71%29.aspx

        Dim i As Int16

        ' Rows are cleared before each rebuild, so the grid holds only the publisher's current
        ' collection and never accumulates.
        recentPDOGridView.Rows.Clear()

        If pdoRd.PDOReadEnabled Then
            ' Enabled reading with an empty collection means nothing arrived since the last
            ' refresh cleared it, so the label explains the empty grid.
            If pdoRd.GetAllPDOs().pdoColl.Count = 0 Then
                'elaborate on why there's nothing in the table
                lblPDOReadNotEnabled.Text = NO_PDOS_ON_BUS
                lblPDOReadNotEnabled.Visible = True
            Else
                'don't show this message if PDO read is enabled
                lblPDOReadNotEnabled.Visible = False

                'add PDOs that have been found since the last check
                For Each pdoTemp As PDOData In pdoRd.GetAllPDOs().pdoColl
                    ' Rows.Add returns the new row's index, which is then used to fill that row's
                    ' cells.
                    i = recentPDOGridView.Rows.Add()
                    recentPDOGridView.Rows.Item(i).Cells("Node").Value = pdoTemp.nodeID
                    ' Numbers are shown as "0x" hex; for example PDO number 10 becomes "0xA", and
                    ' COB-ID 384 becomes "0x180" (X3 pads to three digits).
                    recentPDOGridView.Rows.Item(i).Cells("PDONumber").Value = "0x" & pdoTemp.pdoNum.ToString("X1")
                    recentPDOGridView.Rows.Item(i).Cells("COBID").Value = "0x" & pdoTemp.COBID.ToString("X3")
                Next
                'sort and clear selection
                recentPDOGridView.Sort(myPDOComparer)
                recentPDOGridView.ClearSelection()

                'clear list - have been added to gridview
                pdoRd.ClearPDOsOnBus()
            End If

        Else
            'elaborate on why the table is empty
            lblPDOReadNotEnabled.Text = PDO_READ_NOT_ENABLED
            lblPDOReadNotEnabled.Visible = True
        End If
    End Sub

    Private Sub btnCOBIDFromNodeAndPDONum_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCOBIDFromNodeAndPDONum.Click
        SetCOBID(tbNode, tbPDONum, tbCOBID)
    End Sub

    Private Sub btnNodeAndPDONumberFromCOBID_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNodeAndPDONumberFromCOBID.Click
        Dim node As Byte
        Dim pdoNum As Byte
        Dim COBID As Int16
        Dim success As Boolean = False


        ' On a valid COB-ID, PDOData.NodeAndPDONumFromCOBID fills node and pdoNum through its
        ' ByRef arguments.
        If TryGetCOBIDFromTextBox(tbCOBID, COBID) Then
            PDOData.NodeAndPDONumFromCOBID(COBID, node, pdoNum)


            tbNode.Text = node
            tbPDONum.Text = "0x" & pdoNum.ToString("X1")

            success = True
        End If

        ' The node and PDO boxes are cleared on failure so earlier results aren't mistaken for a
        ' conversion of the new input.
        If Not success Then
            MsgBox("Enter valid COBID (0x180 - 0x57F). Note that not all COBIDs in this range are used in RENRIRIA.", MsgBoxStyle.Exclamation, "Invalid Input")

            tbNode.Text = ""
            tbPDONum.Text = ""
        End If
    End Sub

    Private Sub btnSuggestCOBID_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSuggestCOBID.Click
        SetCOBID(tbNodeConfigure, tbPDONumberConfigure, tbCOBIDConfigure)
    End Sub

    Private Sub btnSendConfiguration_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSendConfiguration.Click
        Dim node As Byte
        Dim pdoNum As Byte
        Dim pdoMode As Byte
        Dim COBID As Int16
        Dim configureParsSuccess As Boolean
        Dim inhibitTime As UInt16

        ' `And` rather than AndAlso runs every parser, so each valid box is reformatted even when
        ' another box fails.
        configureParsSuccess = TryGetNodeFromTextBox(tbNodeConfigure, node) And _
                               TryGetPDONumberFromTextBox(tbPDONumberConfigure, pdoNum) And _
                               TryGetCOBIDFromTextBox(tbCOBIDConfigure, COBID) And _
                               Byte.TryParse(tbMode.Text, pdoMode) And _
                               UInt16.TryParse(tbInhibitTime.Text, inhibitTime)

        If configureParsSuccess Then
            'write configuration using SDOs, 0x1800 is the base index for the PDO communication parameters

            Try
                ' The parameter index is 0x1800 + pdoNum - 1, e.g. PDO 1 → 0x1800 and PDO 0xF →
                ' 0x180E. Subindex 1 takes the COB-ID, 2 the mode and 3 the inhibit time. A
                ' CANException stops the remaining writes, so earlier subindexes may already be
                ' written.
                can.WriteSDO(node, &H1800 + pdoNum - 1, 1, COBID, TCanType.U32)
                can.WriteSDO(node, &H1800 + pdoNum - 1, 2, pdoMode, TCanType.U8)
                can.WriteSDO(node, &H1800 + pdoNum - 1, 3, inhibitTime, TCanType.U16)
            Catch ex As CANOpener.CANException
                MsgBox("Error while configuring PDO:" & vbCrLf & ex.Message, MsgBoxStyle.Critical, "CANOpener Error")
            End Try
        Else
            MsgBox("Enter valid values for the following:" & vbCrLf & _
                    "Node (1 - 63)" & vbCrLf & _
                    "PDO Number (0x1 - 0xF)" & vbCrLf & _
                    "COBID (0x180 - 0x57F)" & vbCrLf & _
                    "Mode (1 - 255)" & vbCrLf & _
                    "Inhibit time (0 - 65536)", MsgBoxStyle.Exclamation, "Invalid Input")
        End If
    End Sub

    Private Sub btnReadConfiguration_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReadConfiguration.Click
        Dim node As Byte
        Dim pdoNum As Byte
        Dim configureParsSuccess As Boolean
        Dim sdoRes As UInt32

        configureParsSuccess = TryGetNodeFromTextBox(tbNodeConfigure, node) And _
                               TryGetPDONumberFromTextBox(tbPDONumberConfigure, pdoNum)
        If configureParsSuccess Then
            Try
                ' Reads the same index and subindexes as btnSendConfiguration_Click. The COB-ID is
                ' shown in hex, while mode and inhibit time go into their boxes as decimal.
                sdoRes = can.ReadSDO(node, &H1800 + pdoNum - 1, 1, TCanType.U32, 0)
                tbCOBIDConfigure.Text = "0x" + sdoRes.ToString("X3")
                tbMode.Text = can.ReadSDO(node, &H1800 + pdoNum - 1, 2, TCanType.U8, 0)
                tbInhibitTime.Text = can.ReadSDO(node, &H1800 + pdoNum - 1, 3, TCanType.U16, 0)
            Catch ex As CANOpener.CANException
                MsgBox("Error while reading PDO configuration:" & vbCrLf & ex.Message, MsgBoxStyle.Critical, "CANOpener Error")
            End Try
        Else
            MsgBox("Enter valid Node (1 - 63) and PDO Number (0x1 - 0xF).", MsgBoxStyle.Exclamation, "Invalid Input")
        End If
    End Sub

    'Try parse a text box for hex COBID 0x180 - 0x57F
    'If successful, update textbox to show result of parsing
    'Return true if successful, false otherwise
    Private Function TryGetCOBIDFromTextBox(ByRef tb As TextBox, ByRef COBID As Int16) As Boolean
        ' Only a lower-case "0x" prefix is removed, because HexNumber parsing rejects any prefix.
        ' The range 384-1407 is 0x180-0x57F; for example, "180" parses to 384 and the box becomes
        ' "0x180".
        If Int16.TryParse(Replace(tb.Text, "0x", ""), Globalization.NumberStyles.HexNumber, New System.Globalization.CultureInfo("en-US"), COBID) Then
            If COBID >= 384 And COBID <= 1407 Then
                tb.Text = "0x" + COBID.ToString("X3")
                Return True
            End If
        End If

        Return False
    End Function

    'Try parse a text box for decimal Node 1-63
    'Return true if successful, false otherwise
    Private Function TryGetNodeFromTextBox(ByRef tb As TextBox, ByRef node As Byte) As Boolean
        ' Unlike the hex parsers, this leaves the text box's contents unchanged.
        Return Utils.TryGetNodeFromString(tb.Text, node)

    End Function

    'Try parse a text box for hex PDONumber 0x1 - 0xF
    'If successful, update textbox to show result of parsing
    'Return true if successful, false otherwise
    Private Function TryGetPDONumberFromTextBox(ByRef tb As TextBox, ByRef pdoNum As Byte) As Boolean
        ' For example, "a" parses to 10 and the box becomes "0xA". Zero and values above 15 are
        ' rejected.
        If Byte.TryParse(Replace(tb.Text, "0x", ""), Globalization.NumberStyles.HexNumber, New System.Globalization.CultureInfo("en-US"), pdoNum) Then
            If pdoNum >= 1 And pdoNum <= 15 Then
                tb.Text = "0x" + pdoNum.ToString("X1")
                Return True
            End If
        End If

        Return False
    End Function

    Private Sub SetCOBID(ByRef tbForNode As TextBox, ByRef tbForPDONum As TextBox, ByRef tbForCOBID As TextBox)
        Dim node As Byte
        Dim pdoNum As Byte

        Dim success As Boolean = False

        ' Both parsers always run because of `And`, so each valid box is normalised even if the
        ' other fails.
        If (TryGetPDONumberFromTextBox(tbForPDONum, pdoNum) And _
        TryGetNodeFromTextBox(tbForNode, node)) Then

            ' The COB-ID box is written only when both inputs parse. Otherwise it is cleared
            ' below.
            tbForCOBID.Text = "0x" & PDOData.COBIDFromNodeAndPDONum(node, pdoNum).ToString("X3")
            success = True
        End If

        If Not success Then
            MsgBox("Enter valid Node (1 - 63) and PDO Number (0x1 - 0xF). Note that not all Node and PDO Number combinations result in valid COBIDs.", MsgBoxStyle.Exclamation, "Invalid Input")

            tbForCOBID.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Compares grid rows for DataGridView.Sort. Each argument is cast to DataGridViewRow, so it
    ''' only works on rows that have "Node" and "PDONumber" cells.
    ''' </summary>
    Private Class PDOComparer
        Implements IComparer
        Public Sub New()
        End Sub

        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
            Dim rowX As DataGridViewRow = DirectCast(x, DataGridViewRow)
            Dim rowY As DataGridViewRow = DirectCast(y, DataGridViewRow)

            'sort first by node, if nodes are different. Otherwise sort by PDO number

            Dim compRes As Integer
            ' The Node column is typed Integer at load, so CInt gives a numeric comparison of node
            ' IDs.
            compRes = CInt(rowX.Cells("Node").Value).CompareTo(CInt(rowY.Cells("Node").Value))

            If compRes = 0 Then
                'if nodes are the same
                'sort by PDO number 
                Dim pdoNumX As Byte
                ' PDO numbers are stored as "0x" hex strings, so they are parsed back to bytes. A
                ' failed parse leaves 0, which sorts that row first among rows with the same node.
                Byte.TryParse(Replace(CStr(rowX.Cells("PDONumber").Value), "0x", ""), Globalization.NumberStyles.HexNumber, New System.Globalization.CultureInfo("en-US"), pdoNumX)
                Dim pdoNumY As Byte
                Byte.TryParse(Replace(CStr(rowY.Cells("PDONumber").Value), "0x", ""), Globalization.NumberStyles.HexNumber, New System.Globalization.CultureInfo("en-US"), pdoNumY)

                ' Numeric comparison orders "0x2" (2) before "0xA" (10) within the same node.
                compRes = pdoNumX.CompareTo(pdoNumY)
            End If

            Return compRes
        End Function
    End Class

End Class
