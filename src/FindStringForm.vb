''' <summary>
''' Finds text in chosen columns of the main form's grid and selects the first matching cell after
''' the current position. Load tags each column checkbox with its column value, and SetColumns
''' collects the checked ones into the search list. Find Next and the Return key both run a
''' case-insensitive search from the current row to the bottom, then from the top back to the
''' current row. A static column index carries the position between searches. Closing the window
''' with its X hides it, so the search text and column choices are kept for the next time it is
''' shown.
''' </summary>
Public Class FindStringForm
    ''' <summary>
    ''' Column values taken from the checked boxes, rebuilt by SetColumns before each search.
    ''' </summary>
    Private columnsToSearch As New List(Of MainForm.DGVColumns)

    Private Sub FindStringForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        CenterToParent()
        lblStatus.Text = ""
        ' SetColumns reads each checkbox's Tag, so every box must be tagged before the first
        ' SetColumns call.
        cbDescription.Tag = MainForm.DGVColumns.Description
        cbReadData.Tag = MainForm.DGVColumns.ReadData
        cbReadStatus.Tag = MainForm.DGVColumns.ReadStatus
        cbWriteData.Tag = MainForm.DGVColumns.WriteData
        cbWriteStatus.Tag = MainForm.DGVColumns.WriteStatus
        cbNode.Tag = MainForm.DGVColumns.Node
        cbSDOIdx.Tag = MainForm.DGVColumns.Index
        cbSDOSubIdx.Tag = MainForm.DGVColumns.SubIndex
        SetColumns()

        ' Until Load has run, FindNextValueInGridWithWrap does nothing, so an early call does no
        ' search.
        initialized = True
    End Sub

    Private Sub FindStringForm_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Hide instead of closing when user presses the X close button
        If e.CloseReason = CloseReason.UserClosing Then
            Me.Hide()
            e.Cancel = True
            Owner.Activate()
        End If
    End Sub

    Private Sub FindStringForm_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        tbStringToFind.Focus()
    End Sub

    ''' <summary>
    ''' Set only at the end of Load.
    ''' </summary>
    Private initialized As Boolean = False
    Friend Sub FindNextValueInGridWithWrap()
        If initialized Then
            lblStatus.Text = ""
            If Not MainForm.mainDGV.Rows.Count > 0 Then
                lblStatus.Text = "Failed to locate search text"
                Exit Sub
            End If
            ' Reread the checkboxes so changes made since the last search take effect.
            SetColumns()
            Dim searchText As String = tbStringToFind.Text.ToLower
            Dim startRowIdx As Short = MainForm.mainDGV.CurrentRow.Index
            Dim locatedValue As Boolean = False
            locatedValue = FindAndGotoValueInGrid(startRowIdx, MainForm.mainDGV.Rows.Count - 1, searchText)
            If Not locatedValue Then
                ' The second pass covers rows 0 through the start row. The status text is set only
                ' on this path, so a hit in the first pass leaves it empty.
                locatedValue = FindAndGotoValueInGrid(0, startRowIdx, searchText)
                lblStatus.Text = IIf(locatedValue, "Reached bottom and wrapped around to top.", "Failed to locate search text")
            End If
        End If
    End Sub

    Private Sub btnFindNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFindNext.Click
        FindNextValueInGridWithWrap()
    End Sub

    Private Sub tbStringToFind_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbStringToFind.KeyPress
        If e.KeyChar = Chr(Keys.Return) Then
            FindNextValueInGridWithWrap()
        End If
    End Sub

    Private Sub btnSetAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetAll.Click
        SetAllColumns(True)
    End Sub

    Private Sub btnClearAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearAll.Click
        SetAllColumns(False)
    End Sub

    Private Function FindAndGotoValueInGrid(ByVal startRowIdx As Short, ByVal stopRowIdx As Short, ByVal stringToFind As String) As Boolean
        ' Static keeps its value between calls: after a hit, the next search starts one column
        ' past the matched cell.
        Static startColIdx As Short = 0
        For rowIdx As Short = startRowIdx To stopRowIdx
            For colIdx As Short = startColIdx To MainForm.mainDGV.Columns.Count - 1
                ' The grid column index is compared with the tagged column values, so those values
                ' must equal the grid column positions. Empty cells become an empty string before
                ' the lower-case match.
                If columnsToSearch.Contains(colIdx) AndAlso Convert.ToString(MainForm.mainDGV.Item(colIdx, rowIdx).Value).ToLower.Contains(stringToFind) Then
                    MainForm.mainDGV.FirstDisplayedScrollingRowIndex = rowIdx
                    MainForm.mainDGV.ClearSelection()
                    MainForm.mainDGV.Item(colIdx, rowIdx).Selected = True
                    MainForm.mainDGV.CurrentCell = MainForm.mainDGV.Item(colIdx, rowIdx)
                    startColIdx = colIdx + 1 ' Start for next search
                    Return True
                Else
                    ' A miss resets the start column, so every row after the current one is
                    ' scanned from column 0.
                    startColIdx = 0
                End If
            Next
        Next
        Return False
    End Function

    Private Sub SetColumns()
        columnsToSearch.Clear()
        ' Only CheckBox controls inside the group are read. Other controls there are skipped.
        For Each elem In grpColumns.Controls
            If TypeOf elem Is CheckBox Then
                With CType(elem, CheckBox)
                    If .Checked Then
                        columnsToSearch.Add(.Tag)
                    End If
                End With
            End If
        Next
    End Sub

    Private Sub SetAllColumns(ByVal checked As Boolean)
        For Each elem In grpColumns.Controls
            If TypeOf elem Is CheckBox Then
                CType(elem, CheckBox).Checked = checked
            End If
        Next
    End Sub

End Class
