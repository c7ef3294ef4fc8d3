''' <summary>
''' Shows CANopen emergency and alarm-FIFO entries in a filterable grid, and lets the user force an
''' alarm on a node. Initialize must run once before any row is added: it creates the DataTable
''' columns, binds the table through the BindingSource to the grid, and fixes the column widths.
''' AddAlarmToGrid adds one row per alarm and is also reachable from outside the form. The filter
''' box rewrites the BindingSource filter on every keystroke. The forced alarm is sent as SDO writes
''' to object 0x2212. Closing the form only hides it, so the table and any filter persist between
''' showings.
''' </summary>
Friend Class AlarmForm
    'Mostly created from an online DataGridView filtering tutorial
    'However that tutorial is in C#, and didn't link its data source
    Dim alarmRd As RENRIRIAEventPublisher = RENRIRIAEventPublisher.Instance(False)
    Dim dt As New DataTable
    Dim bs As New BindingSource

    Private Sub AlarmForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Index 0 makes the filter search the Error String column, and any other index searches
        ' Node.
        cbFilter.SelectedIndex = 0
    End Sub


    Private Sub AlarmForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Only a user close is turned into a hide. Other close reasons, such as application
        ' shutdown, are left to close and dispose the form.
        If e.CloseReason = CloseReason.UserClosing Then
            Me.Hide()
            e.Cancel = True
            Owner.Activate()
        End If
    End Sub


    Private Sub btnGetAlarmsFromFIFO_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGetAlarmsFromFIFO.Click
        Dim node As Byte

        ' GetNodeID has already shown its own message when this is False, so nothing else is
        ' reported here.
        If GetNodeID(node, tbNode) Then
            Try
                Dim alarms As List(Of EmergencyReader.Emergency)
                alarms = EmergencyReader.ReadAllAlarmsFromFIFO(node)

                For Each emcy As EmergencyReader.Emergency In alarms
                    ' Nothing entries in the returned list are skipped rather than added as empty
                    ' rows.
                    If emcy IsNot Nothing Then
                        AddAlarmToGrid(emcy)
                    End If
                Next
            Catch ex As CANException
                MsgBox("Error reading alarm FIFO on node " & node & ":" & vbNewLine & ex.Message, MsgBoxStyle.OkOnly, "CANOpener Error")
            End Try
        End If

        ' This sort runs even when the node ID was rejected or the read failed, so the existing
        ' rows are still put in time order.
        dgvEmcy.Sort(dgvEmcy.Columns("Time Stamp"), System.ComponentModel.ListSortDirection.Ascending)
    End Sub


    Friend Sub Initialize()
        'Create the columns in the datatable (any data in them will be shown in the datagridview automatically)
        dt.Columns.Add("Time Stamp", GetType(DateTime))
        ' Each column name is the key that AddAlarmToGrid, the filter expressions and the width
        ' settings below all use, so a rename must be made everywhere at once.
        dt.Columns.Add("Node", GetType(Byte))
        dt.Columns.Add("Error String", GetType(String))
        dt.Columns.Add("Severity", GetType(SByte))
        dt.Columns.Add("Subsystem", GetType(Byte))
        dt.Columns.Add("Error Number", GetType(Int16))
        dt.Columns.Add("Source", GetType(String))

        'Hook up the datatable to the bindingsource and then to the datagridview
        bs.DataSource = dt
        ' Rows added to dt appear in the grid through this binding, and filtering is applied at
        ' the BindingSource rather than the table.
        dgvEmcy.DataSource = bs

        'Make the DataGridView fixed width. Default autosize made it too wide and allowed resizing.
        For Each c As DataGridViewColumn In dgvEmcy.Columns
            ' These settings cover every column generated by the binding above and must run after
            ' it. Error String then overrides its own mode to Fill.
            c.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
            c.Resizable = DataGridViewTriState.False
        Next

        'The easiest way to make the error string column take all whitespace is to set autosizemode to Fill
        dgvEmcy.Columns("Error String").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        dgvEmcy.Columns("Time Stamp").Width = 130
        dgvEmcy.Columns("Node").Width = 45
        dgvEmcy.Columns("Severity").Width = 50
        dgvEmcy.Columns("Subsystem").Width = 65
        dgvEmcy.Columns("Error Number").Width = 65
        dgvEmcy.Columns("Source").Width = 45

        dgvEmcy.Columns("Time Stamp").ToolTipText = "Time stamps for emergency messages and FIFO alarms may not agree exactly."
        dgvEmcy.Columns("Source").ToolTipText = "E = emergency message, F = FIFO"

        'Format the date and time stamps properly
        dgvEmcy.Columns("Time Stamp").DefaultCellStyle.Format = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern & " " & System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.LongTimePattern
    End Sub

    Private Function GetNodeID(ByRef node As Byte, ByRef tb As TextBox) As Boolean
        Dim ret As Boolean = False

        ' Byte.TryParse already rejects values outside 0 to 255, and the range test then rejects 0
        ' and anything above 63. For example, "64" parses but fails.
        If Byte.TryParse(tb.Text, node) AndAlso (node >= 1 And node <= 63) Then
            ret = True
        End If
        If ret = False Then
            MsgBox("Enter a valid node ID (1-63).", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "CANOpener Error")
        End If

        Return ret
    End Function


    Private Function GetAlarmNumber(ByRef alarmNo As SByte, ByRef tb As TextBox) As Boolean
        Dim ret As Boolean = False

        ' SByte.TryParse rejects "200" as overflow, and "-5" parses but fails the lower bound.
        ' Together they allow only 0 to 127.
        If SByte.TryParse(tb.Text, alarmNo) AndAlso (alarmNo >= 0 And alarmNo <= 127) Then
            ret = True
        End If
        If ret = False Then
            MsgBox("Enter a valid alarm number (0 to 127).", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "CANOpener Error")
        End If

        Return ret
    End Function

    Friend Sub AddAlarmToGrid(ByVal alarm As EmergencyReader.Emergency)
        ' Each value is copied from the Emergency object into the matching column. Initialize must
        ' have run first, or the column lookups fail.
        Dim cn As RenriRia = RenriRia.Instance(False)

        Dim row As DataRow = dt.NewRow
        row("Time Stamp") = cn.DateTimeFromQDTimeStamp(alarm.TimeStamp)
        row("Node") = alarm.NodeID
        row("Error String") = alarm.ErrorString
        row("Severity") = alarm.Severity
        row("Subsystem") = alarm.Subsystem
        row("Error Number") = alarm.ErrorNum
        row("Source") = alarm.Source
        dt.Rows.Add(row)
    End Sub


    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        ' Only the rows are removed, so the columns, the grid binding and the current filter stay
        ' in place.
        dt.Rows.Clear()
    End Sub

    Private searchString As String
    Private searchArray() As String
    Private searchColumn As String
    Private Sub txtFilter_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFilter.TextChanged
        Dim s As String

        If cbFilter.SelectedIndex = 0 Then
            searchColumn = "[Error String]"
        Else
            ' Node is a Byte column, so it is converted to text first to let LIKE match digits.
            searchColumn = "CONVERT(Node, 'System.String')"
        End If

        searchString = txtFilter.Text
        'Construct the search string
        Try
            If searchString.Contains("*") Then
                ' Empty pieces are dropped, so "a**b" behaves like "a*b", and a lone "*" yields no
                ' pieces and an empty filter that shows all rows.
                searchArray = searchString.Split(New String() {"*"}, StringSplitOptions.RemoveEmptyEntries)
                searchString = ""
                For Each s In searchArray
                    ' Each piece becomes its own LIKE term with single quotes doubled for the
                    ' filter literal. For example, "fan*temp" gives "[Error String] LIKE '%fan%'
                    ' AND [Error String] LIKE '%temp%'".
                    searchString = searchString & searchColumn & " LIKE '%" & s.Replace("'", "''") & "%' AND "
                Next
                ' This strips the trailing " AND ". Trimming stops at the closing quote of the
                ' last term, so no pattern text is lost.
                searchString = searchString.TrimEnd(New Char() {" "c, "A"c, "N"c, "D"c})
            Else
                searchString = searchColumn & " LIKE '%" & searchString.Replace("'", "''") & "%'"
            End If

            ' Assigning the filter applies it immediately. An EvaluateException from the
            ' expression is caught below and only written to the console.
            bs.Filter = searchString
        Catch ex As EvaluateException
            Console.WriteLine("Invalid search string.")
        End Try
    End Sub

    Private Sub btnForceAlarm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnForceAlarm.Click
        Dim node As Byte
        Dim alarmNo As SByte

        If GetNodeID(node, tbForceNode) Then
            If GetAlarmNumber(alarmNo, tbForceAlarmNumber) Then
                'Force the alarm
                Try
                    Dim cn As RenriRia = RenriRia.Instance(False)

                    If rbFloat.Checked Then
                        'Send as a float, if possible
                        Dim fParm As Single

                        If Single.TryParse(tbForceParameter.Text, fParm) Then
                            ' The parameter goes to subindex 3 as F32 or U32, depending on the
                            ' radio button. This happens before the alarm number is written.
                            cn.WriteSDO(node, &H2212, 3, fParm, TCanType.F32)
                        Else
                            MsgBox("Enter a valid Float-32 value for Alarm Parmeter.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "CANOpener Error")
                            ' Exit Sub here means a bad parameter stops the alarm number from
                            ' being written to subindex 4.
                            Exit Sub
                        End If
                    Else
                        'Send as a u32, if possible
                        Dim U32Parm As UInt32

                        If UInt32.TryParse(tbForceParameter.Text, U32Parm) Then
                            cn.WriteSDO(node, &H2212, 3, U32Parm, TCanType.U32)
                        Else
                            MsgBox("Enter a valid Unsigned-32 value for Alarm Parmeter.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "CANOpener Error")
                            Exit Sub
                        End If
                    End If

                    ' The alarm number is written to subindex 4 as a signed 8-bit value, already
                    ' limited to 0 to 127 by GetAlarmNumber.
                    cn.WriteSDO(node, &H2212, 4, alarmNo, TCanType.S8)

                Catch ex As CANException
                    MsgBox("Failed to force alarm. Not all modules support alarm forcing. CAN error was:" & vbNewLine & ex.Message, MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "CANOpener Error")
                End Try

            End If
        End If
    End Sub
End Class
