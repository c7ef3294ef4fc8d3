''' <summary>
''' Modal About box filled from My.Application.Info. AppDetailsButton shows a button that lists the
''' executing assembly's full name, location and runtime version.
''' </summary>
Public NotInheritable Class AboutBox

    ''' <summary>
    ''' Shows or hides the "Details..." button; hidden by default.
    ''' </summary>
    Public Property AppDetailsButton() As Boolean
        Get
            ' Kept in a field: a control's Visible reads False until the form itself is shown.
            Return showDetailsButton
        End Get
        Set(ByVal value As Boolean)
            showDetailsButton = value
            btnDetails.Visible = value
        End Set
    End Property

    Private showDetailsButton As Boolean = False

    Private Sub AboutBox_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The assembly title is used when it is set; otherwise the assembly name stands in for it.
        Dim applicationTitle As String
        If My.Application.Info.Title <> "" Then
            applicationTitle = My.Application.Info.Title
        Else
            applicationTitle = System.IO.Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName)
        End If
        Me.Text = String.Format("About {0}", applicationTitle)
        lblTitle.Text = applicationTitle
        lblVersion.Text = String.Format("Version {0}", My.Application.Info.Version.ToString)
        lblCopyright.Text = My.Application.Info.Copyright
        tbDescription.Text = My.Application.Info.Description
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnDetails_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDetails.Click
        Dim asm As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim details As New System.Text.StringBuilder
        details.AppendLine("Full name: " & asm.FullName)
        details.AppendLine("Location: " & asm.Location)
        details.AppendLine("Runtime version: " & asm.ImageRuntimeVersion)
        MsgBox(details.ToString, MsgBoxStyle.Information, "Application Details")
    End Sub

End Class
