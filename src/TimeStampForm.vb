''' <summary>
''' Turns a seconds count into a date by adding it to QD_TIME_ORIGIN on the shared RenriRia
''' instance; the count is either typed in or read from that instance. A user close only hides the
''' form.
''' </summary>
Public Class TimeStampForm

#Region " Properties & Variables "

    Private can As RenriRia = RenriRia.Instance(False)

#End Region

#Region "Form and Form control handlers"

    Private Sub TimeStampForm_FormClosing(sender As System.Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If e.CloseReason = CloseReason.UserClosing Then
            Me.Hide()
            e.Cancel = True
            Me.Owner.Activate()
        End If
    End Sub

    Private Sub btnConvert_Click(sender As Object, e As EventArgs) Handles btnConvert.Click
        Convert()
    End Sub

    Private Sub Convert()

        Try
            ' CLng rounds fractional text, so 1.6 adds 2 seconds; non-numeric input falls into the
            ' catch.
            tbOutputTime.Text = (can.QD_TIME_ORIGIN.AddSeconds(CLng(tbTimeStamp.Text))).ToString("G")
        Catch ex As Exception
            tbOutputTime.Text = "Error in input"
        End Try

    End Sub

    Private Sub btnNow_Click(sender As Object, e As EventArgs) Handles btnNow.Click

        tbTimeStamp.Text = can.ReadTimeStamp()
        Convert()

    End Sub
#End Region

End Class
