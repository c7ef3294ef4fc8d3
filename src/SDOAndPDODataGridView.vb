Imports System.Windows.Forms

Public Class SDOAndPDODataGridView
    Inherits DataGridView

    Friend Event EnterPressed(ByVal e As Object, ByVal args As EventArgs)
    Friend Event ShiftEnterPressed(ByVal e As Object, ByVal args As EventArgs)
    Friend Event FileDropped(ByVal e As Object, ByVal args As FileDropEventArgs)
    Private fromIndex As Integer
    Private dragRect As Rectangle
    Private movingRow As Boolean = False
    Friend executingRowMove As Boolean = False
    Friend dragDropAllowed As Boolean = True
    Protected Overrides Function ProcessDialogKey(ByVal keyData As Keys) As Boolean
        If keyData = Keys.Enter Then
            'Handle the enter key.
            RaiseEvent EnterPressed(Me, Nothing)
            ' Return true to indicate the key press was handled
            ' so Windows will not process it.
            Return True
        ElseIf keyData = (Keys.Enter Or Keys.Shift) Then
            'Handle the enter key.
            RaiseEvent ShiftEnterPressed(Me, Nothing)
            ' Return true to indicate the key press was handled
            ' so Windows will not process it.
            Return True
        Else
            'Handles all other key presses.
            Return MyBase.ProcessDialogKey(keyData)
        End If
    End Function

    Protected Overrides Sub OnDragDrop(ByVal e As System.Windows.Forms.DragEventArgs)
        If Not dragDropAllowed Then
            MsgBox("Moving and copying rows is not allowed while logging to file.", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "CANOpener Error")
            Return
        End If
        If e.Effect = DragDropEffects.Move Then
            ' Stays True while rows are removed and inserted, so row-change handlers can tell a
            ' move from an edit.
            executingRowMove = True
            Dim clientPoint As Point = Me.PointToClient(New Point(e.X, e.Y))  ' A Point is a value type
            Dim potentialNewPosition As DataGridView.HitTestInfo = Me.HitTest(clientPoint.X, clientPoint.Y)
            Dim fromRow As DataGridViewRow = CType(e.Data.GetData(GetType(DataGridViewRow)), DataGridViewRow)
            ' The uncommitted new row can't be removed, so a drag that began on it moves nothing.
            If Not IsNothing(fromRow) AndAlso Not fromRow.IsNewRow Then
                If potentialNewPosition.Type = DataGridViewHitTestType.None Then
                    ' The row is removed before being added again, since the grid cannot hold the
                    ' same row object twice.
                    Me.Rows.RemoveAt(fromIndex)
                    Me.Rows.Add(fromRow)
                ElseIf potentialNewPosition.Type = DataGridViewHitTestType.ColumnHeader Then
                    Me.Rows.RemoveAt(fromIndex)
                    Me.Rows.Insert(0, fromRow)
                ElseIf potentialNewPosition.Type = DataGridViewHitTestType.Cell Or potentialNewPosition.Type = DataGridViewHitTestType.RowHeader Then
                    Me.Rows.RemoveAt(fromIndex)
                    ' RowIndex was taken before the removal. Example: moving row 1 onto row 3
                    ' leaves 0,2,3,R,4, so the row lands below the target. Moving row 3 onto row 1
                    ' gives 0,R,1,2,4, above it. A drop on the new row puts the row just above it.
                    Me.Rows.Insert(If(Me.NewRowIndex < 0, potentialNewPosition.RowIndex, Math.Min(potentialNewPosition.RowIndex, Me.NewRowIndex)), fromRow)
                End If
            End If
            executingRowMove = False
        ElseIf e.Effect = DragDropEffects.Copy Then
            ' The names are passed on unchecked; handlers must confirm they are files.
            Dim fileNames() As Object = CType(e.Data.GetData(DataFormats.FileDrop), Object())
            If Not IsNothing(fileNames) Then
                RaiseEvent FileDropped(Me, New FileDropEventArgs(fileNames))
            End If
        Else
            MyBase.OnDragDrop(e)
        End If
        movingRow = False
    End Sub
    Protected Overrides Sub OnDragOver(ByVal e As System.Windows.Forms.DragEventArgs)
        If movingRow Then
            ' DragEnter gives a row drag no effect, so Move has to be set here while a row move is
            ' under way.
            e.Effect = DragDropEffects.Move
        Else
            MyBase.OnDragOver(e)
        End If
    End Sub
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Get the index of the item the mouse is below.
        If Me.HitTest(e.X, e.Y).ColumnIndex = -1 Then
            movingRow = False
        Else
            movingRow = True
            fromIndex = Me.HitTest(e.X, e.Y).RowIndex
            If fromIndex > -1 Then
                Dim dragSize As Size = SystemInformation.DragSize
                ' Create a rectangle using the DragSize, with the mouse position being
                ' at the center of the rectangle.
                dragRect = New Rectangle(New Point(CInt(e.X - (dragSize.Width / 2)), CInt(e.Y - (dragSize.Height / 2))), dragSize)
            Else
                ' Reset the rectangle if the mouse is not over a row.
                dragRect = Rectangle.Empty
            End If
        End If
        MyBase.OnMouseDown(e)

    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        movingRow = False
        MyBase.OnMouseUp(e)
    End Sub
    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        If movingRow And ((e.Button And MouseButtons.Left) = MouseButtons.Left) And Not dragRect = Rectangle.Empty Then
            If Not dragRect.Contains(e.X, e.Y) Then
                ' The row itself is the drag data that OnDragDrop reads back by type.
                DoDragDrop(Rows(fromIndex), DragDropEffects.Move)
                ' The drag has ended, also when it was cancelled or dropped elsewhere.
                movingRow = False
            End If
        End If
        MyBase.OnMouseMove(e)
    End Sub


    Protected Overrides Sub OnDragEnter(ByVal drgevent As System.Windows.Forms.DragEventArgs)

        If drgevent.Data.GetDataPresent(DataFormats.FileDrop) Then
            drgevent.Effect = DragDropEffects.Copy 'Accept file drop
        Else
            drgevent.Effect = DragDropEffects.None 'Only accept file drops
        End If
        MyBase.OnDragEnter(drgevent)

    End Sub
    Friend Class FileDropEventArgs
        Inherits EventArgs
        Public possibleFiles() As Object
        Sub New(ByVal inPossibleFiles() As Object)
            possibleFiles = inPossibleFiles
        End Sub
    End Class
End Class
