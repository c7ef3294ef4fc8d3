Imports System.Windows.Forms

''' <summary>
''' Holds one form whose node and state survive between showings, since user closes only hide it.
''' </summary>
Public Class OperationalForm

    ''' <summary>
    ''' Taken once when the form is created; every command below goes through this one RenriRia object.
    ''' </summary>
    Private can As RenriRia = RenriRia.Instance(False)

    Private Sub OperationalForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        'if the form is closed by a user action, only hide it and cancel the actual close.
        If e.CloseReason = CloseReason.UserClosing Then
            ' Hiding keeps the form and its node and state text for the next time it is shown.
            ' Owner must be set, or the Activate call throws.
            Me.Hide()
            e.Cancel = True
            Me.Owner.Activate()
        End If
    End Sub

    Private Sub tbNodeForOperational_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbNodeForOperational.TextChanged
        ' Clears a state that was read for a different node.
        tbState.Text = "Press Read for State"
    End Sub

    Private Sub btnSetOp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetOp.Click
        SetOperational(True)
    End Sub

    Private Sub btnSetPreop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetPreop.Click
        SetOperational(False)
    End Sub


    Private Sub btnReadOperationalStatus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReadOperationalStatus.Click
        ReadOperationalStatus()
    End Sub

    Private Sub SetOperational(ByVal operational As Boolean)
        Dim ID As Byte
        Try
            If GetOperationalNodeID(ID) Then
                If operational Then
                    can.SetOperational(ID)
                Else
                    can.SetPreOperational(ID)
                End If
                ' Reads back so the box shows what the node reports, not what was requested.
                ReadOperationalStatus()
            End If
        Catch e As CANException
            MsgBox(e.Message, MsgBoxStyle.Exclamation, "CANOpener Error")
        End Try
    End Sub

    Private Function GetOperationalNodeID(ByRef node As Byte) As Boolean
        'set a return value
        Dim ret As Boolean = False

        'read ID from text box, ensure it is non-zero
        'can only address 63 nodes
        If Byte.TryParse(Me.tbNodeForOperational.Text, node) AndAlso node >= 1 And node <= 63 Then
            ret = True
        End If

        'Provide user with error if required
        If Not ret Then
            MsgBox("Enter a valid node ID (1-63).", MsgBoxStyle.Exclamation, "CANOpener Error")
        End If

        Return ret
    End Function

    Private Sub ReadOperationalStatus()
        Dim node As Byte
        'assume unknown unless there is a successful read from subindex 6 or a specific error in polling.
        Dim state As String = "Unknown"
        Try
            If GetOperationalNodeID(node) Then
                ' Object 0x2001 subindex 6 is read as U8. A value of 1 means operational; any
                ' other value is shown as preoperational.
                If can.ReadSDO(node, &H2001, 6, TCanType.U8, 0) = 1 Then
                    state = "Operational"
                Else
                    state = "Preoperational"
                End If
            End If
        Catch e As CANException
            ' Only not-found and abort get their own text. Other CAN errors, and an invalid node
            ' ID, leave Unknown.
            If e.Data.Contains("CANError") Then
                Dim CANErr As CANCOMMReturnCode = CType(e.Data.Item("CANError"), CANCOMMReturnCode)

                If CANErr = CANCOMMReturnCode.R_NOTFOUND Then
                    state = "Node not found"
                ElseIf CANErr = CANCOMMReturnCode.R_ABORT Then
                    state = "Node does not support reading operational state."
                End If
            End If
        Finally
            tbState.Text = state
        End Try
    End Sub
End Class
