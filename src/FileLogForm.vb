''' <summary>
''' Lets the user choose a log file and ask for logging to start, stop or be viewed, but performs
''' none of these itself. Each button click becomes a LoggingEvent carrying a LoggingActions value
''' for the subscriber to act on. A file picked in the browse dialog or typed into the name box goes
''' through SetLogFile to MainForm, and the box and tooltip are then refreshed from MainForm's
''' stored name and path. A close by the user hides the form rather than disposing it.
''' </summary>
Public Class FileLogForm
    Friend Enum LoggingActions
        StartLogging
        StopLogging
        ViewFile
    End Enum

    Friend Class LoggingEventArgs
        Inherits EventArgs
        Public action As LoggingActions

        Public Sub New(ByVal iAction As LoggingActions)
            action = iAction
        End Sub
    End Class

    ''' <summary>
    ''' Raised with the form as sender, and a subscriber decides what each action does.
    ''' </summary>
    Friend Event LoggingEvent(ByVal e As Object, ByVal args As LoggingEventArgs)

    Private Sub FileLogForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Only a user close is cancelled, so the form hides and can be shown again; other close
        ' reasons go ahead.
        If e.CloseReason = CloseReason.UserClosing Then
            Me.Hide()
            e.Cancel = True
            Owner.Activate()
        End If
    End Sub

    Private Sub FileLogForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetLogFileGuiItems()
    End Sub

    Private Sub btnLogToFileBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLogToFileBrowse.Click
        Using dialog = New SaveFileDialog
            dialog.Title = "Choose Data File"
            dialog.Filter = "Data files (*.dat)|*.dat"
            ' Falls back to "C:" when the stored log folder does not exist.
            dialog.InitialDirectory = IIf(System.IO.Directory.Exists(MainForm.logFilePath), MainForm.logFilePath, "C:")
            If dialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
                SetLogFile(dialog.FileName)
            End If
        End Using
    End Sub

    Private Sub tbLogFileName_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbLogFileName.Leave
        ' A backslash marks the text as a full path, while a bare name such as run1.dat becomes
        ' MainForm.logFilePath + "\run1.dat".
        If tbLogFileName.Text.Contains("\") Then
            SetLogFile(tbLogFileName.Text)
        Else
            SetLogFile(MainForm.logFilePath + "\" + tbLogFileName.Text)
        End If
    End Sub

    Private Sub btnLogToFileStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLogToFileStart.Click
        RaiseEvent LoggingEvent(Me, New LoggingEventArgs(LoggingActions.StartLogging))
    End Sub

    Private Sub btnLogToFileStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLogToFileStop.Click
        RaiseEvent LoggingEvent(Me, New LoggingEventArgs(LoggingActions.StopLogging))
    End Sub

    Private Sub btnViewLogFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnViewLogFile.Click
        RaiseEvent LoggingEvent(Me, New LoggingEventArgs(LoggingActions.ViewFile))
    End Sub

    Private Sub SetLogFile(ByVal logFileNameAndPath As String)
        MainForm.SetLogFile(logFileNameAndPath)
        ' Reads the name back from MainForm instead of echoing the input, so the box shows
        ' whatever name MainForm kept.
        SetLogFileGuiItems()
    End Sub

    Private Sub SetLogFileGuiItems()
        tbLogFileName.Text = MainForm.logFileName
        toolTipMain.SetToolTip(tbLogFileName, MainForm.LogFilePathAndName())
    End Sub

    Friend Sub EnableLogFileEditing(ByVal enabled As Boolean)
        btnLogToFileBrowse.Enabled = enabled
        tbLogFileName.Enabled = enabled
        tbLogFileTitle.Enabled = enabled
        tbLogReadIntervalSec.Enabled = enabled
        btnLogToFileStart.Enabled = enabled
        ' Stop takes the opposite state, so Start and Stop are never enabled together.
        btnLogToFileStop.Enabled = Not enabled
    End Sub
End Class
