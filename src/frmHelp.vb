''' <summary>
''' Shows the help text kept in My.Resources.Help. MainForm keeps one instance and shows it again,
''' so a user close only hides it.
''' </summary>
Public Class frmHelp

    Private Sub frmHelp_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        tbHelp.Text = My.Resources.Help
        ' Keep the text unselected and scrolled to the top.
        tbHelp.SelectionStart = 0
        tbHelp.SelectionLength = 0
    End Sub

    Private Sub frmHelp_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        'if the form is closed by a user action, only hide it and cancel the actual close.
        If e.CloseReason = CloseReason.UserClosing Then
            ' Owner must be set (Show(Me)), or the Activate call throws.
            Me.Hide()
            e.Cancel = True
            Me.Owner.Activate()
        End If
    End Sub

End Class
