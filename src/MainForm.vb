Imports System.IO
Imports System.Threading
Imports System.ComponentModel

'===============================================================================
'   Main Form for CANOpener program.
'===============================================================================

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region " Data and Constants "
    'PROGRAM-WIDE OBJECTS==========================================
    ' just one instance for this application
    Dim can As RenriRia = RenriRia.Instance(False)

    'instance of the Model6000, using the Singleton class
    Private ppms As Model6000 = Model6000.Instance()
    'end of program-wide objects

    'GUI-SPECIFIC VARIABLES=========================================
    'Indicates whether a display read was requested while one was in progress
    Private displayReadRequestReceivedWhileWorkerBusy As Boolean = False

    'Indicates whether a Log File read was requested while one was in progress
    Private logFileReadRequestReceivedWhileWorkerBusy As Boolean = False

    'Indicates whether a single acquisition is in progress
    Private acquiringOnce As Boolean = False

    'Keeps track of the most recent file path from which a .cop file was opened
    Private lastCOPFilePath As String = "C:"

    Private saveFileName As String = ""
    Friend logFileName As String
    ''' <summary>
    ''' Defaults to the drive root, the same as lastCOPFilePath. Friend lets other forms in the
    ''' program read and set it.
    ''' </summary>
    Friend logFilePath As String = "C:"
    'end of instance data


    'MultiVu data file, based on the "root" of its companion .cop file name
    Dim logFile As New MultiVuDataFile()

    'Styles for datagrid
    Private boldStyle, headingStyle, boldHeadingStyle As DataGridViewCellStyle
    ''' <summary>
    ''' Only declared here; each style stays Nothing until it is assigned, so no cell can be styled
    ''' from it before then.
    ''' </summary>
    Private disabledStyle, normalStyle, errorStyle As DataGridViewCellStyle
    Private highlightStyle, boldHighlightStyle As DataGridViewCellStyle

    ''' <summary>
    ''' A VB Collection is 1-based, so the first stored row is pdoRows(1), not pdoRows(0).
    ''' </summary>
    Dim pdoRows As Collection = New Collection

    'Just need one object to subscribe to and control all CAN events
    Private canEvents As RENRIRIAEventPublisher = RENRIRIAEventPublisher.Instance(False)
    ''' <summary>
    ''' Short holds column indices up to 32767.
    ''' </summary>
    Private saveColumnIndices As New List(Of Short)


    ' Instantiate various form objects
    Private pdoToolsFrm As New PDOToolsForm
    Private helpFrm As New frmHelp
    ''' <summary>
    ''' WithEvents makes any handler declared with Handles loggingFrm follow this field, so
    ''' assigning a new form here moves those handlers to it.
    ''' </summary>
    Private WithEvents loggingFrm As New FileLogForm()
    Private operationalFrm As New OperationalForm
    Private alarmFrm As New AlarmForm
    Private sdoListingFrm As New SDOListingForm

    'using the small search input box
    Private frmFind As New FindStringForm

    'use the small time stamp box
    Private timeStampFrm As New TimeStampForm

    Private openingCANOpenerFile As Boolean = False

    ''' <summary>
    ''' -1 marks no row being edited, because DataGridView row indices start at 0.
    ''' </summary>
    Private EditingRowIndex As Integer = -1
    Private gridHasBeenEdited As Boolean = False
    Private byteOffsetTipHasBeenDisplayed As Boolean = False
    Private clickPoint As Point

    ''' <summary>
    ''' 3600 s is one hour. Converted to milliseconds it is 3,600,000, well within Integer range.
    ''' </summary>
    Private Const MaxInterval_sec As Integer = 3600
    ''' <summary>
    ''' Friend so other forms in the program can show the same placeholder when a value is
    ''' unavailable.
    ''' </summary>
    Friend Const NO_DATA_STRING As String = "---"
    Private Const HEADING_FILL_STRING As String = ""
#End Region

#Region " Controls "
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ToolsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PDOToolsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolTipMenu As System.Windows.Forms.ToolTip
    Friend WithEvents DocumentationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SanitizeDescriptionsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DisplayLoggingToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OffToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OneSecondToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ThreeSecondsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TenSecondsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CustomToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbAutoReadStatus As System.Windows.Forms.TextBox
    Friend WithEvents LogToFileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OperationalControlToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbLogToFileStatus As System.Windows.Forms.TextBox
    Friend WithEvents AlarmsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SDOListingsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InsertHeadingToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BeginnerModeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EditToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FindToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FindNextToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ReadModel6000DescriptionsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TimeStampToolsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnAcquireOne As System.Windows.Forms.Button
    Friend WithEvents HighlightSelectedRowsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UnhighlightSelectedRowsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SetIndexForSelectedRowsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents LargeDisplayToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbNumAlarms As System.Windows.Forms.TextBox
    Friend WithEvents tbLastEmergency As System.Windows.Forms.TextBox
    Friend WithEvents btnAlarms As System.Windows.Forms.Button
    Friend WithEvents timerForAlarmCount As System.Windows.Forms.Timer
#End Region

#Region "Open or close"
    ''' <summary>
    ''' Field initializers run before this body, so the CAN singletons and every child form already
    ''' exist when InitializeComponent creates the controls. No control may be used before
    ''' InitializeComponent returns.
    ''' </summary>
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
    End Sub
#End Region

End Class
