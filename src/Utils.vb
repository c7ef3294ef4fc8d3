Imports System.Drawing.Printing
Imports System.Reflection
Imports Microsoft.Win32
Imports System.IO
Friend Class Utils

#Region "VB6 Helper routines"

    ''' <summary>
    ''' Returns a late-bound MultiVu COM object, or Nothing. The first pass attaches to a running
    ''' server; the second creates one and may start it in simulation mode.
    ''' </summary>
    Public Shared Function MultiVu(Optional ByVal startInSimulationMode As Boolean = True)

        'Try to get an instance of MultiVu. If a MultiVu server is already running then get an instance, otherwise run a temporary instance

        'Get a list of installed MultiVu applications
        Dim multiVuInstalledApps As List(Of String) = (New String() {"QD.MULTIVU.MPMS3.1", "QD.MULTIVU.DYNACOOL.1", "QD.MULTIVU.PPMS.1", "QD.MULTIVU.VERSALAB.1", "QD.MULTIVU.OPTICOOL.1"}).Where(Function(installedApplication) Not IsNothing(System.Type.GetTypeFromProgID(installedApplication))).ToList

        Dim multiVuPaths As Collection = New Collection

        'Quit the function if there are no MultiVu installed applications
        If multiVuInstalledApps.Count = 0 Then Return Nothing

        'Try to return a running instance of a MultiVu application
        For Each multiVuApp In multiVuInstalledApps

            Dim key As RegistryKey
            Dim registryType As Type = GetType(Microsoft.Win32.Registry).Assembly.GetType("Microsoft.Win32.RegistryKey")
            ' OpenBaseKey is looked up by reflection; when it is absent, the Wow6432Node path is
            ' searched as a fallback.
            Dim openBaseKeyMethod As Reflection.MethodInfo = registryType.GetMethod("OpenBaseKey")
            If Not IsNothing(openBaseKeyMethod) Then
                key = openBaseKeyMethod.Invoke(registryType, New Object() {Microsoft.Win32.RegistryHive.ClassesRoot, Microsoft.Win32.RegistryView.Registry64}).OpenSubKey(String.Format("CLSID\{{{0}}}\LocalServer32\", System.Type.GetTypeFromProgID(multiVuApp).GUID))
            Else
                key = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(String.Format("CLSID\{{{0}}}\LocalServer32\", System.Type.GetTypeFromProgID(multiVuApp).GUID))
                If IsNothing(key) Then key = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(String.Format("Wow6432Node\CLSID\{{{0}}}\LocalServer32\", System.Type.GetTypeFromProgID(multiVuApp).GUID))
            End If
            If Not IsNothing(key) Then
                'The current MultiVu application is installed, try to get the path of its app
                Dim multiVuAppPath As String = key.GetValue("")

                'Skip to the next application if the key value is not valid
                If IsNothing(multiVuAppPath) Then Continue For

                'Store the current MultiVu app path and try to run it
                multiVuPaths.Add(multiVuAppPath, multiVuApp)

                'Test if a MultiVu server is already running for the current MultiVu application
                Dim processes As System.Diagnostics.Process() = System.Diagnostics.Process.GetProcessesByName(System.IO.Path.GetFileNameWithoutExtension(multiVuAppPath))
                If processes.Count > 0 Then
                    'The current MultiVu application is running, get the process user name and check whether is the same used by the currend process
                    Dim syncProcess As System.Diagnostics.Process = processes.First
                    If syncProcess.StartInfo.UserName = System.Diagnostics.Process.GetCurrentProcess.StartInfo.UserName Then
                        'MultiVu is running in the same user context, so we can try to get an instance of it
                        Try
                            Return CreateObject(multiVuApp)
                        Catch ex As Exception
                            'nothing else we can do about it
                        End Try
                    End If
                End If

            End If
        Next

        '(second try) Run MultiVu and return an instance of it
        For Each multiVuApp In multiVuInstalledApps
            'If not running in simulation then try to particular instance of a multivu app
            If startInSimulationMode = False Then
                Try
                    Return CreateObject(multiVuApp)
                Catch ex As Exception
                    Continue For
                End Try

            End If

            'Now the app WILL run if a MultiVu sever is not already running
            If multiVuPaths.Contains(multiVuApp) AndAlso Not IsNothing(multiVuPaths.Item(multiVuApp)) Then
                Try
                    Shell(String.Format("{0} -gpibsim -cansim", multiVuPaths.Item(multiVuApp)), AppWinStyle.MinimizedFocus)
                    ' Fixed 500 ms grace period before connecting; any failure moves on to the
                    ' next installed app.
                    Threading.Thread.Sleep(500)
                    Return CreateObject(multiVuApp)
                Catch ex As Exception
                    'can't run MultiVu, not a lot else we can do
                End Try
            Else
                'the installed app is not listed in registry
            End If
        Next

        Return Nothing
    End Function

    Private Enum TTimeStampType
        Unknown
        CanComm
        MultiVu
        Internal
    End Enum

    'Keeps track of how the time stamp is taken. Default is unknown so circumstances are checked every time.
    Private Shared timeStampType As TTimeStampType = TTimeStampType.Unknown
    Private Shared timeStampObject As Object
    Private Shared timeStampMethod As MethodInfo
    Private Shared timeOrigin As DateTime = Nothing

    Public Shared Function GetTimestamp() As Double

        Dim timeStamp As Double

        ' A successful detection sets a type other than Unknown, so later calls skip it and keep
        ' the same source for the rest of the process.
        If timeStampType = TTimeStampType.Unknown Then

            'First try to get the timestamp from CANCOMM
            Try
                Dim asm As Assembly = System.Reflection.Assembly.GetExecutingAssembly
                ' The root namespace comes from the first type, or the second if the first has
                ' none, cut at the first dot; "App.CANOpener" gives "App.CANCOMM". Any failure
                ' here drops to the MultiVu fallback.
                Dim rootNameSpace As String = asm.GetTypes()(0).Namespace
                If IsNothing(rootNameSpace) Then rootNameSpace = asm.GetTypes()(1).Namespace
                rootNameSpace = rootNameSpace.Split(".")(0)
                timeStampObject = asm.CreateInstance(rootNameSpace & ".CANCOMM")
                If IsNothing(timeStampObject) Then Throw New Exception("CANCOMM class not found in executable")
                timeStampMethod = timeStampObject.GetType.GetMethod("QD_TimeStamp")
                timeStampType = TTimeStampType.CanComm
            Catch ex As Exception
                'CANCOMM time stamp is not supported, try to get MultiVu as secondary resource, otherwise use internal software timer
                timeStampObject = MultiVu()
                If Not IsNothing(timeStampObject) Then
                    Try
                        ' Trial call only to prove GetTimeStamp works; its value is discarded.
                        Microsoft.VisualBasic.CallByName(timeStampObject, "GetTimeStamp", CallType.Method)
                        timeStampType = TTimeStampType.MultiVu
                    Catch ex2 As Exception
                        timeStampType = TTimeStampType.Internal
                    End Try
                End If
            End Try

            'Use internal timer if CANCOMM and MultiVu failed to be initialised
            If timeStampType = TTimeStampType.Internal Or timeStampType = TTimeStampType.Unknown Then
                timeStampType = TTimeStampType.Internal
                ' Internal stamps are seconds since this first call; a call 2.5 s later returns
                ' 2.5.
                timeOrigin = Date.Now()
            End If

        End If

        Select Case timeStampType
            Case TTimeStampType.CanComm
                timeStamp = timeStampMethod.Invoke(timeStampObject, Nothing)
            Case TTimeStampType.MultiVu
                timeStamp = CallByName(timeStampObject, "GetTimeStamp", CallType.Method)
            Case Else
                timeStamp = (Date.Now - timeOrigin).TotalSeconds
        End Select

        Return timeStamp

    End Function
    Public Shared Function MAX(ParamArray values() As Object)
        ' Arguments must share one comparable type, or the comparison throws (as with MAX(1,
        ' 2.5)); Nothing values are ignored, and no arguments return Nothing.
        Return values.Max
    End Function

    Public Shared Function MIN(ParamArray values() As Object)
        Return values.Min
    End Function

    Public Shared Function GetDesktopFolder() As String
        Return Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)
    End Function

    ''' <summary>
    ''' Creates every missing folder along FullPath, including the last segment even without a
    ''' trailing backslash.
    ''' </summary>
    Public Shared Sub CreateFolderHierarchy(ByVal FullPath As String)
        Dim sFullPath As String = ""
        Dim i As Integer = 0
        Dim arrPath() As String = Split(FullPath, "\")
        Dim iStart As Integer
        Dim iStop As Integer

        'Handle UNC paths
        If Left(FullPath, 2) = "\\" And (UBound(arrPath) >= 3) Then
            ' "\\srv\share\dir" splits to "", "", "srv", "share", "dir"; element 3 becomes
            ' "\\srv\share", so the loop starts at the share root.
            arrPath(3) = String.Format("\\{0}\{1}", arrPath(2), arrPath(3))
            iStart = 3
        Else
            iStart = 0
        End If

        If Right(FullPath, 1) = "\" Then
            iStop = UBound(arrPath)
        Else
            iStop = UBound(arrPath) - 1
        End If

        ' The loop runs to the last element; a trailing backslash makes that element empty, which
        ' only re-checks the full path.
        For i = iStart To UBound(arrPath)
            sFullPath = sFullPath + arrPath(i)
            If My.Computer.FileSystem.DirectoryExists(sFullPath) = False Then
                My.Computer.FileSystem.CreateDirectory(sFullPath)
            End If
            sFullPath = sFullPath + "\"
        Next i

    End Sub

#End Region

#Region "Math Utilities"

    'Storage space to return two results from linear fit.
    Public Structure LinearFitCoefficients
        Dim Slope As Double
        Dim Intersect As Double
    End Structure

    ' LinearFit accepts data arrays of x and y and returns the slope and intercept to the best
    ' fit line.  This function is effectively identical to SLOPE and INTERCEPT in the Excel WorkSheet.
    Public Shared Function LinearFit(ByVal xData() As Double, ByVal yData() As Double) As LinearFitCoefficients
        Dim coeffs As LinearFitCoefficients
        coeffs.Slope = Double.NaN
        coeffs.Intersect = Double.NaN
        Dim sumX As Double = 0
        Dim sumY As Double = 0
        Dim sumXY As Double = 0
        Dim sumXSquared As Double = 0

        ' Determine array length (both have to be the same);
        ' If they are the same, then calculate
        If xData.Count <> yData.Count Then
            Throw (New Exception("LinearFit Error: xData and yData arrays need to have the same length."))
        ElseIf xData.Count < 2 Then
            Throw (New Exception("LinearFit Error: At least two data points are required for a linear fit."))
        Else

            ' Sum the appropriate terms
            For i As Integer = 0 To UBound(xData)
                sumX += xData(i)
                sumY += yData(i)
                sumXY += xData(i) * yData(i)
                sumXSquared += xData(i) * xData(i)
            Next

            ' Perform the regression
            coeffs.Intersect = (sumXSquared * sumY - sumX * sumXY) / (xData.Count * sumXSquared - sumX * sumX)
            ' When all x are equal the denominator is zero, giving NaN or infinity rather than an
            ' exception.
            coeffs.Slope = (xData.Count * sumXY - sumX * sumY) / (xData.Count * sumXSquared - sumX * sumX)
            Return coeffs
        End If

    End Function

#End Region

#Region "Helper Methods"
    Friend Shared Function TryGetNodeFromString(ByVal nodeString As String, ByRef node As Byte) As Boolean
        If Byte.TryParse(nodeString, node) Then
            ' Only nodes 1 to 63 pass. node is still written on False: 0 for unparseable text, or
            ' the parsed value for 0 or 64-255.
            If node >= 1 And node <= 63 Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function
#End Region

#Region "PrintOut form"


    ''' <summary>
    ''' Shared state allows one print job at a time; PrintPage reads the bitmap and the date flag
    ''' set by the last call.
    ''' </summary>
    Private Shared WithEvents _printDocument As System.Drawing.Printing.PrintDocument
    Private Shared _printBitMap As Bitmap
    Private Shared WithEvents _printDialog As PrintDialog
    Private Shared _printDateAndTime As Boolean


    Friend Shared Sub PrintForm(ByRef frm As System.Windows.Forms.Control, ByVal PrintColor As Boolean, ByVal PrintLandscape As Boolean, ByVal PrintDateAndTime As Boolean)

        _printDateAndTime = PrintDateAndTime

        ' Assigning a new document to the WithEvents field rewires the PrintPage handler to it.
        _printDocument = New PrintDocument
        _printDialog = New PrintDialog

        _printDocument.DefaultPageSettings.Color = PrintColor
        _printDocument.DefaultPageSettings.Landscape = PrintLandscape

        'Set the PrintDialog to print the document
        _printDialog.Document = _printDocument


        If _printDialog.ShowDialog = DialogResult.OK Then
            ' The bitmap must exist before Print, because PrintPage draws it.
            MakeBitmap(frm)
            _printDocument.PrinterSettings = _printDialog.PrinterSettings
            _printDocument.Print()
        End If


    End Sub

    Friend Shared Sub SaveFormToPdf(ByRef frm As System.Windows.Forms.Control, ByVal PrintColor As Boolean, ByVal PrintLandscape As Boolean, ByVal PrintDateAndTime As Boolean, ByVal SavePath As String)

        _printDateAndTime = PrintDateAndTime

        _printDocument = New PrintDocument

        With _printDocument

            .DefaultPageSettings.Color = PrintColor
            .DefaultPageSettings.Landscape = PrintLandscape

            ' The printer name is fixed, and Print throws if that printer is not installed.
            ' PrintToFile with PrintFileName writes to SavePath without prompting.
            .PrinterSettings = New PrinterSettings

            With .PrinterSettings
                .PrinterName = "Microsoft Print to PDF"
                .PrintToFile = True
                .PrintFileName = SavePath
            End With


        End With

        MakeBitmap(frm)
        _printDocument.Print()


    End Sub

    Private Shared Sub MakeBitmap(ByVal frm As Control)
        _printBitMap = New Bitmap(frm.Width, frm.Height)
        Dim rect As Rectangle
        With rect
            .Width = frm.Width
            .Height = frm.Height
        End With
        frm.DrawToBitmap(_printBitMap, rect)
    End Sub

    Private Shared Sub MyPrintDocument_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles _printDocument.PrintPage
        e.Graphics.DrawImage(_printBitMap, 50, 50)
        If _printDateAndTime Then
            ' The stamp sits 100 units under the image; '/' and ':' become the culture's
            ' separators, and hh is a 12-hour clock.
            e.Graphics.DrawString(Date.Now.ToString("M/d/yyyy hh:mm:ss tt"), New Font("Arial", 14), Brushes.Black, 50, 50 + _printBitMap.Height + 100)
        End If
        ' Always one page; content beyond the page edge is cut off.
        e.HasMorePages = False
    End Sub

#End Region


End Class
