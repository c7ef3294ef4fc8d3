' Shows a device's SDO documentation page in an embedded browser and turns rows the user
' right-clicks into rows on the owning MainForm's grid. The page comes from a network repository,
' optionally from a branch the user picks, or from an HTML resource embedded in the assembly when
' the network is off or fails. Module choice, the loaded page and the context-menu click point are
' kept in form fields, so the Add handlers rely on a page having been opened and the menu having
' been opened over it. The password check must pass before the module list and Open button are
' enabled.
Imports System.Text.RegularExpressions
Imports System.Net
Public Class SDOListingForm

    ''' <summary>
    ''' Set from Me.Owner on Load; every grid write and the grid-editing check go through it, so the
    ''' form must be shown with a MainForm as owner.
    ''' </summary>
    Friend owningForm As MainForm
    ''' <summary>
    ''' Screen position captured when the context menu opens; the Add handlers convert it to browser
    ''' client coordinates to find the HTML element that was right-clicked.
    ''' </summary>
    Private cmLocation As Point

    Const SELECT_MODULE_STRING As String = "Select module and press 'Open SDO Listing' to view SDOs."

    ''' <summary>
    ''' True only when the current page came from a URI; btnOpenExternal uses it to decide between
    ''' launching the URI and extracting the embedded resource.
    ''' </summary>
    Private loadedFromNetwork As Boolean = False
    ''' <summary>
    ''' Holds either the full URI of a remote page or the file name of an embedded resource,
    ''' matching loadedFromNetwork; empty means nothing is loaded and blocks the external viewer.
    ''' </summary>
    Private currentlyLoadedDictionary As String = ""
    ''' <summary>
    ''' Embedded listings are copied here before launching them externally, because a resource
    ''' stream has no file path of its own.
    ''' </summary>
    Const DICTIONARY_SAVE_DIRECTORY As String = "c:\RENRIRIA\Dictionaries\"

    ''' <summary>
    ''' Marker node value: the combo shows only the module name, and parsed rows get a blank node
    ''' cell instead of a number.
    ''' </summary>
    Const MODEL_6000_NODE As Byte = &HFF

    ''' <summary>
    ''' One selectable module: display name, embedded resource file name, trunk document URI and the
    ''' default node used when adding its SDOs.
    ''' </summary>
    Private Class RENRIRIAModule
        Friend Name As String
        Friend SDOHTMLFile As String
        Friend SDOURI As String
        Friend Node As Byte

        Friend Sub New(ByVal inName As String, ByVal inSDOHTMLFile As String, ByVal inSDOURI As String, ByVal inNode As Byte)
            Name = inName
            ' When no file name is given, the last URI segment is used, so a URI ending in
            ' "/Docs/Name.html" looks for the embedded resource "Name.html".
            SDOHTMLFile = If(String.IsNullOrEmpty(inSDOHTMLFile), inSDOURI.Split("/"c).Last, inSDOHTMLFile)
            SDOURI = inSDOURI
            Node = inNode
        End Sub
    End Class

    ''' <summary>
    ''' Filled once by LoadModuleInfo; combo items are added in the same order, so
    ''' cbModules.SelectedIndex indexes this list directly.
    ''' </summary>
    Private modules As New List(Of RENRIRIAModule)


    ''' <summary>
    ''' Builds the module list and combo, then tries to unlock the form from a password file beside
    ''' the executable before the user types anything.
    ''' </summary>
    Private Sub SDOListingForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        owningForm = DirectCast(Me.Owner, MainForm)

        LoadModuleInfo()

        ' For example, node 2 with name "X" is shown as "Node 2:  X", while the MODEL_6000_NODE
        ' entry shows just its name.
        For Each mod1 In modules
            'Model 6000 should just show its name. Other modules should include the node
            If mod1.Node = MODEL_6000_NODE Then
                cbModules.Items.Add(mod1.Name)
            Else
                cbModules.Items.Add("Node " & mod1.Node & ":  " & mod1.Name)
            End If
        Next

        'default module selection
        cbModules.SelectedIndex = 1

        ' Focus goes to the password box because the combo and Open button stay disabled until
        ' TestPassword succeeds.
        tbPassword.Select()

        'check for pasword file
        Dim filename As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "\CANOpener.pwd"
        ' Only the first line of the file is used as the password; any read error is ignored and
        ' the user must type the password instead.
        If System.IO.File.Exists(filename) Then
            Dim strmfile As System.IO.StreamReader = Nothing
            Try
                strmfile = System.IO.File.OpenText(filename)
                Dim line As String = strmfile.ReadLine.Trim
                If line IsNot Nothing Then
                    tbPassword.Text = line
                    TestPassword()
                End If
            Catch ex As Exception
                'no action needed
            Finally
                If strmfile IsNot Nothing Then
                    strmfile.Close()
                End If
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Hides instead of closing when the user closes it, so the loaded page and selection survive
    ''' for the next time it is shown; closes for other reasons are allowed through.
    ''' </summary>
    Private Sub SDOListingForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        'keep closing from closing the form
        If e.CloseReason = CloseReason.UserClosing Then
            Me.Hide()
            e.Cancel = True

            'show the owning form
            Owner.Activate()
        End If
    End Sub

    ''' <summary>
    ''' Loads the page for the selected module: a Custom entry asks for a URL, otherwise the network
    ''' is tried when cbLoadFromNetwork is checked, and the embedded resource is the fallback
    ''' whenever loadedFromNetwork is still False.
    ''' </summary>
    Private Sub btnOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpen.Click
        loadedFromNetwork = False

        ' Entries whose name contains "Custom" bypass branch lookup and the resource fallback
        ' entirely; a failed or cancelled custom load leaves the previous page in place.
        If modules(cbModules.SelectedIndex).Name.Contains("Custom") Then
            Dim customURLForm As New CustomURLForm
            If customURLForm.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                If TryLoadRemoteFile(customURLForm.tbURL.Text) Then
                    loadedFromNetwork = True
                Else
                    'Failed to load remote file
                    MsgBox("Failed to locate file at " & vbCrLf & customURLForm.tbURL.Text)
                End If
            Else
                'canceled, so just reset the label
                lblStatus.Text = SELECT_MODULE_STRING
            End If
            'already done loading for custom URL, no more processing is needed
            Return
        End If

        ' Branch names and their document URIs are collected side by side: the list keeps display
        ' order for the dialog, and the Collection maps a branch name to its URI.
        If cbLoadFromNetwork.Checked Then
            'let's test the network and see if we can get anything
            Dim baseURIAvailable As New Collection
            Dim availableBranches As New List(Of String)

            'grab the base URL ..../trunk/Docs/....
            Dim trunkURI As String = modules(cbModules.SelectedIndex).SDOURI

            'default to the trunk version if it is available
            availableBranches.Add("trunk")
            ' Trunk is always added first, so it is the dialog's default choice and the only
            ' choice when the branch scan finds nothing.
            baseURIAvailable.Add(trunkURI, "trunk")

            'look for branches
            Try
                lblStatus.Text = "Looking for documentation in branches. Please wait."
                'perform doevents so we can update the label
                Application.DoEvents()

                ' For a trunk URI ".../Proj/trunk/Docs/A.html" this gives ".../Proj/branches/".
                ' The listing is scanned for "<li><a href=...>" entries; an entry "v2/" becomes
                ' branch "v2" with URI ".../Proj/branches/v2/Docs/A.html". Any exception,
                ' including a trunk URI without "trunk", ends the scan and keeps the branches
                ' found so far.
                Dim branchBaseURI As String = trunkURI.Substring(0, trunkURI.IndexOf("trunk")) & "branches/"
                'Let's not use WebRequest, because since it scans as HTML, it has to be a lot more precise
                'and throws NotSupportExceptions when attempting to read :(
                Dim branchesContent As String = (New WebClient).DownloadString(branchBaseURI)
                'find all lines that specify a branch
                For Each row As Match In Regex.Matches(branchesContent, "<li><a href="".*"">")
                    'make sure it's not the line with the parent directory ('..')
                    If (Not row.Value.Contains("..")) Then
                        'get just the branch name (no trailing /)
                        Dim branchName As String = row.Value.Replace("<li><a href=""", "").Replace(""">", "").TrimEnd(New Char() {"/"c})

                        'and the URI to use for the docs
                        'this format works
                        Dim branchURI As String = branchBaseURI & branchName & "/Docs/" & trunkURI.Substring(trunkURI.LastIndexOf("/") + 1)

                        ' A branch appears in the dialog only if a HEAD request for its document
                        ' succeeds, so branches without the document are left out.
                        If RemoteFileExists(branchURI) Then
                            availableBranches.Add(branchName)
                            baseURIAvailable.Add(branchURI, branchName)
                        End If
                    End If
                Next
            Catch ex As Exception
                'not vital to know the error, so silently ignore it
            End Try
            ' Holds a full document URI, not a branch name, despite the variable name.
            Dim selectedBranch As String = ""
            ' With only trunk found, no dialog is shown and the trunk URI is used directly.
            If baseURIAvailable.Count = 1 Then
                selectedBranch = trunkURI
            Else
                'ask the user to choose
                Dim branchDialog As New ChooseBranchForm()
                For Each availableBranch As String In availableBranches
                    branchDialog.cbBranches.Items.Add(availableBranch)
                Next
                ' Preselects trunk, the first entry added.
                branchDialog.cbBranches.SelectedIndex = 0
                If branchDialog.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                    ' The Collection is keyed by branch name, so the selected item returns that
                    ' branch's document URI.
                    selectedBranch = baseURIAvailable(branchDialog.cbBranches.SelectedItem)
                Else
                    Me.lblStatus.Text = SELECT_MODULE_STRING
                    Return
                End If
            End If
            'Load from network
            'since we want to avoid cached content, we're not going to allow the control to open it directly. Instead load it, then
            'set it as the value
            loadedFromNetwork = (TryLoadRemoteFile(String.Format("{0}?{1}", selectedBranch, Now.ToFileTimeUtc)))
        End If

        ' Reached when the network box is unchecked or the network load failed; the embedded
        ' resource is then looked up by the module's file name.
        If Not loadedFromNetwork Then
            currentlyLoadedDictionary = modules(cbModules.SelectedIndex).SDOHTMLFile
            ' Embedded resources are named with the "CANOpener." prefix followed by the file name,
            ' for example "CANOpener.Name.html".
            Dim listingStream As System.IO.Stream = Me.GetType().Assembly.GetManifestResourceStream("CANOpener." & currentlyLoadedDictionary)
            If listingStream IsNot Nothing Then
                'load from embedded resource
                wbSDOListing.DocumentStream = listingStream
                lblStatus.Text = "Loaded from internal cache. May not be up-to-date."
                cmForWebBrowser.Enabled = True
            Else
                '404
                wbSDOListing.Url = New Uri("about:blank")
                ' Clearing the name here stops btnOpenExternal from trying to extract a resource
                ' that does not exist.
                currentlyLoadedDictionary = ""
                lblStatus.Text = "Failed to load SDO listing."
            End If

        End If

    End Sub

    ''' <summary>
    ''' Opens the current listing in the system's default viewer: remote pages by URI, embedded
    ''' pages by first writing them to DICTIONARY_SAVE_DIRECTORY.
    ''' </summary>
    Private Sub btnOpenExternal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpenExternal.Click
        If currentlyLoadedDictionary = "" Then
            MsgBox("No SDO listing loaded. Select a module and press 'Open SDO Listing' first.", MsgBoxStyle.Exclamation, "CANOpener")
            Exit Sub
        End If

        ' A remote page's currentlyLoadedDictionary is its full URI, including the time query
        ' added in btnOpen_Click.
        If loadedFromNetwork Then
            'just open the remote file
            OpenURIInExternalBrowser(currentlyLoadedDictionary)
        Else
            'check for save folder and create it if necessary
            Dim fullFilename As String

            ' Any failure in creating the folder, copying or launching shows one generic error.
            Try
                If Not System.IO.Directory.Exists(DICTIONARY_SAVE_DIRECTORY) Then
                    System.IO.Directory.CreateDirectory(DICTIONARY_SAVE_DIRECTORY)
                End If

                ' The resource exists at this point because currentlyLoadedDictionary is only set
                ' to a file name after its resource stream was found.
                fullFilename = DICTIONARY_SAVE_DIRECTORY & currentlyLoadedDictionary

                Using resource As System.IO.Stream = Me.GetType().Assembly.GetManifestResourceStream("CANOpener." & currentlyLoadedDictionary)
                    Using file As System.IO.Stream = System.IO.File.Create(fullFilename)
                        Dim buf(8192) As Byte
                        While (True)
                            ' Copies in chunks until Read returns 0 at end of stream; each Write
                            ' uses the count actually read, so a short final chunk is written
                            ' correctly.
                            Dim length As Integer = resource.Read(buf, 0, buf.Length)
                            If (length = 0) Then
                                Exit While
                            End If
                            file.Write(buf, 0, length)
                        End While
                    End Using
                End Using
                System.Diagnostics.Process.Start(fullFilename)

                'go ahead and also open in the external browser
                OpenURIInExternalBrowser(fullFilename)
            Catch ex As Exception
                MsgBox("Failed to open file in external viewer.", MsgBoxStyle.Exclamation, "CANOpener Error")
            End Try
        End If
    End Sub

    Private Sub btnEnable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEnable.Click
        TestPassword()
    End Sub

    ''' <summary>
    ''' Launches the URI or file with its default handler, showing the busy cursor meanwhile; launch
    ''' errors are swallowed.
    ''' </summary>
    Private Sub OpenURIInExternalBrowser(ByVal uriString As String)
        Try
            Cursor = Cursors.AppStarting
            System.Diagnostics.Process.Start(uriString)
        Catch ex As Exception
            'not vital to know what happened, so just ignore it
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' On success it enables module selection and Open and disables the Enable button; on failure
    ''' nothing is unlocked and only a message is shown.
    ''' </summary>
    Private Sub TestPassword()
        If tbPassword.Text = "YOUR_PASSWORD_HERE" Then
            cbModules.Enabled = True
            btnOpen.Enabled = True
            btnEnable.Enabled = False
            ' Makes Enter trigger Open once unlocked.
            AcceptButton = btnOpen
            lblStatus.Text = SELECT_MODULE_STRING
        Else
            MsgBox("Sorry, wrong password.", , "CANOpener")
        End If
    End Sub

    ''' <summary>
    ''' Runs each time the menu appears, so cmLocation always refers to the latest right-click.
    ''' </summary>
    Private Sub cmForWebBrowser_Opened(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmForWebBrowser.Opened
        'get the current mouse location for the context menu. we don't get clicks on
        'the context menu
        cmLocation = Control.MousePosition
    End Sub


    ''' <summary>
    ''' The six menu handlers differ only in scope (row, section, whole page) and whether the user
    ''' is asked for a node; all default to the selected module's node.
    ''' </summary>
    Private Sub AddSDOToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddSDOToolStripMenuItem.Click
        AddSDOSelectedInHTMLWithNode(modules(cbModules.SelectedIndex).Node, False)
    End Sub

    Private Sub AddSDOForNodeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddSDOForNodeToolStripMenuItem.Click
        AddSDOSelectedInHTMLWithNode(modules(cbModules.SelectedIndex).Node, True)
    End Sub

    Private Sub AddSDOsInSectionToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddSDOsInSectionToolStripMenuItem.Click
        AddSDOsInSelectedHTMLSectionForNode(modules(cbModules.SelectedIndex).Node, False)
    End Sub

    Private Sub AddSDOsInSectionForNodeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddSDOsInSectionForNodeToolStripMenuItem.Click
        AddSDOsInSelectedHTMLSectionForNode(modules(cbModules.SelectedIndex).Node, True)
    End Sub

    Private Sub AddAllSDOsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddAllSDOsToolStripMenuItem.Click
        AddAllSDOsInHTMLForNode(modules(cbModules.SelectedIndex).Node, False)
    End Sub

    Private Sub AddAllSDOsForNodeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddAllSDOsForNodeToolStripMenuItem.Click
        AddAllSDOsInHTMLForNode(modules(cbModules.SelectedIndex).Node, True)
    End Sub

    'This function handles adding an individual SDO 
    'It's our 'worker' method.
    Private Sub AddSDOSelectedInHTMLWithNode(ByVal node As Byte, ByVal promptUserForNode As Boolean)

        If owningForm.TestGridEditingAllowedAndShowMessage() Then
            ' The element under the click is typically a table cell, so its Parent is taken as the
            ' row that TryParseSDOFromHTML expects.
            Dim elem As HtmlElement = wbSDOListing.Document.GetElementFromPoint(wbSDOListing.PointToClient(cmLocation)).Parent

            'the element returned for a webbrowser control appears to be the div or similar which contains everything.
            'iterate through the children
            If Not TryParseSDOFromHTML(elem, node, promptUserForNode) Then
                MsgBox("Select a valid SDO row in order to add an SDO.", MsgBoxStyle.Exclamation, "CANOpener")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Like AddSDOSelectedInHTMLWithNode but climbs two levels from the clicked element, from cell
    ''' to row to the enclosing section.
    ''' </summary>
    Private Sub AddSDOsInSelectedHTMLSectionForNode(ByVal node As Byte, ByVal promptUserForNode As Boolean)

        If owningForm.TestGridEditingAllowedAndShowMessage() Then
            Dim elem As HtmlElement = wbSDOListing.Document.GetElementFromPoint(wbSDOListing.PointToClient(cmLocation)).Parent.Parent

            'the element returned for a webbrowser control appears to be the div or similar which contains everything.
            'iterate through the children
            If Not TryParseSectionFromHTML(elem, node, promptUserForNode) Then
                MsgBox("Select a valid SDO section in order to add a section.", MsgBoxStyle.Exclamation, "CANOpener")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Asks for the node once up front, then scans every element of the page and passes each to
    ''' TryParseSectionFromHTML without further prompts.
    ''' </summary>
    Private Sub AddAllSDOsInHTMLForNode(ByVal defaultNode As Byte, ByVal promptUserForNode As Boolean)

        If owningForm.TestGridEditingAllowedAndShowMessage() Then
            Dim parseNode As Byte = defaultNode

            If promptUserForNode Then
                If Not TryGetNode(defaultNode, parseNode) Then
                    Exit Sub
                End If
            End If

            Dim doc As HtmlDocument = wbSDOListing.Document

            Dim i As Integer = 0

            ' doc.All is the page's flat element list. After a match the index skips by the
            ' matched element's child count, which moves past that section's rows so they are not
            ' parsed again as a section.
            While i < doc.All.Count
                Dim curElement As HtmlElement = doc.All(i)
                If TryParseSectionFromHTML(curElement, parseNode, False) Then
                    'move to the last element of this section (to prevent nested sections if any)
                    i += curElement.Children.Count
                Else
                    i += 1
                End If
            End While

        End If

    End Sub

    ''' <summary>
    ''' Treats the element as a section: its child 0 is skipped, a header row is expected at child
    ''' 1, or child 2 if 1 fails, and every later sibling is tried as an SDO row. Rows that fail to
    ''' parse are skipped quietly.
    ''' </summary>
    Private Function TryParseSectionFromHTML(ByRef element As HtmlElement, ByVal defaultNode As Byte, ByVal promptUserForNode As Boolean) As Boolean

        If element Is Nothing Then
            Return False
        End If

        Dim parseNode As Byte = defaultNode

        Try
            ' Fewer than three children cannot hold a skipped first child, a header and at least
            ' one more row.
            If element.Children.Count < 3 Then
                Return False
            End If

            ' The header parse adds a grid row as a side effect, so a header is already on the
            ' grid before any node prompt.
            Dim curChild As HtmlElement = element.Children(1)

            'try to parse this child. If it fails, try the next
            If Not TryParseHeaderFromHTML(curChild) Then
                'this failing can be okay
                curChild = curChild.NextSibling
                If Not TryParseHeaderFromHTML(curChild) Then
                    Return False
                End If
            End If

            ' The prompt comes after the header is found, so the user is asked only for real
            ' sections.
            If promptUserForNode Then

                If Not TryGetNode(defaultNode, parseNode) Then
                    'easier than making the header function a function setter

                    'this entry was already added, so trim it off the grid
                    owningForm.mainDGV.Rows.RemoveAt(owningForm.mainDGV.Rows.Count - 1)
                    ' The user cancelled or gave a bad node, so the header row just added is
                    ' removed. True is returned so the caller shows no "select a valid section"
                    ' message.
                    Return True

                End If
            End If

            'successfully parsed the header, so we now have a node to work with
            While True
                ' Walks siblings of the header until none remain; each success adds one grid row.
                curChild = curChild.NextSibling
                If curChild Is Nothing Then
                    Exit While
                End If
                'allow the SDO parse to fail
                TryParseSDOFromHTML(curChild, parseNode, False)
            End While

            Return True
        Catch e As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Parses one five-cell row (index.subindex, access, type, an unused cell, description) and
    ''' adds it to the grid. False means the element is not such a row, so callers can try
    ''' elsewhere.
    ''' </summary>
    Private Function TryParseSDOFromHTML(ByRef element As HtmlElement, ByVal defaultNode As Byte, ByVal promptUserForNode As Boolean) As Boolean

        If element Is Nothing Then
            Return False
        End If

        Dim parseNode As Byte = defaultNode

        Try
            ' Exactly five children is the row shape; headers use the same count, but their first
            ' cell fails the hex parse below.
            If element.Children.Count <> 5 Then
                Return False
            End If

            ' Unknown access text is mapped to "RO", so access never blocks a row.
            Dim parseAccess As String = HTMLDocumentationAccessToCANOpenerAccess(element.Children(1).OuterText)
            Dim indexAndSubindex As String = element.Children(0).OuterText
            Dim parseIndex As String
            Dim parseSubIndex As String

            'PPMS RID/SID is different. Don't split it. The PPMS RID goes into
            'SubIndex and SID is in Index
            If parseAccess = "PPMS" Then
                ' PPMS rows keep the whole first cell as the index and leave the subindex empty.
                parseIndex = indexAndSubindex
                parseSubIndex = ""
            Else
                ' For "0x2000.01" this gives "0x2000" and "01". A cell with no "." throws on
                ' element 1, and the catch turns that into False.
                parseIndex = indexAndSubindex.Split("."c)(0)
                parseSubIndex = indexAndSubindex.Split("."c)(1)
            End If

            Dim parseOD As Short
            ' Used only as a hex check: "0x2000" becomes "2000", which parses. The grid still
            ' receives parseIndex with its "0x" prefix.
            If Not Short.TryParse(parseIndex.Replace("0x", ""), Globalization.NumberStyles.HexNumber, New Globalization.CultureInfo("en-US"), parseOD) Then
                Return False
            End If

            'have an Access and short
            'Now for the easiest parse of the Type
            Dim parseType As String = HTMLDocumentationSDOTypeToDisplayType(element.Children(2).OuterText)

            ' Child 3 is not read.
            Dim parseDesc As String = GetCleanDescription(element.Children(4).OuterText)

            If promptUserForNode Then
                If Not TryGetNode(defaultNode, parseNode) Then
                    ' A cancelled or invalid node prompt returns True, so the caller shows no
                    ' invalid-row message and no row is added.
                    Return True
                End If
            End If

            'at this point we have the first four values. Let's go ahead and add it
            'replacing the Model 6000 node with blank string
            owningForm.AddRowWithValues(True, If(parseNode = MODEL_6000_NODE, "", parseNode), parseIndex, parseSubIndex, parseDesc, parseType, 0, "Decimal", "", "", "", "", parseAccess, False, False, -1)
            ' The row is on the grid; a Model 6000 node appears as a blank cell, other nodes as
            ' their number.
            Return True

        Catch e As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Accepts any five-child element as a section header and adds a grid row with only its
    ''' description and node 0; the header flag argument differs from SDO rows.
    ''' </summary>
    Private Function TryParseHeaderFromHTML(ByRef element As HtmlElement) As Boolean

        If element Is Nothing Then
            Return False
        End If

        Try
            If element.Children.Count <> 5 Then
                Return False
            End If

            Dim parseDesc As String = GetCleanDescription(element.Children(4).OuterText)

            'it's not entirely clear where the index might come from
            'just leave it 0 for now
            owningForm.AddRowWithValues(True, 0, "", "", parseDesc, "", "", "", "", "", "", "", "", True, False, -1)
            ' Returns True once the row is added, which tells TryParseSectionFromHTML a header was
            ' found.
            Return True
        Catch e As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Trims spaces only, not tabs, and joins lines with commas: " Speed" + CRLF + "rpm " becomes
    ''' "Speed, rpm".
    ''' </summary>
    Private Function GetCleanDescription(ByVal descriptionToClean As String) As String
        Return descriptionToClean.Trim(New Char() {" "c}).Replace(vbCrLf, ", ")
    End Function

    ''' <summary>
    ''' "unsigned" must be tested before "signed" because it contains it. For example "unsigned
    ''' 16-bit" becomes "Unsigned- 16-bit", then "Unsigned- 16", then "Unsigned-16"; "signed 32-bit"
    ''' becomes "Signed-32".
    ''' </summary>
    Private Function HTMLDocumentationSDOTypeToDisplayType(ByVal htmlSDOType As String) As String

        If htmlSDOType.Contains("unsigned") Then
            Return htmlSDOType.Replace("unsigned", "Unsigned-").Replace("-bit", "").Replace(" ", "")
        ElseIf htmlSDOType.Contains("signed") Then
            Return htmlSDOType.Replace("signed", "Signed-").Replace("-bit", "").Replace(" ", "")
        ElseIf htmlSDOType.Contains("float") Then
            Return "Float-32"
        ElseIf htmlSDOType.Contains("double") Then
            Return "Float-64"
        ElseIf htmlSDOType.Contains("string") Then
            Return "String"
        ElseIf htmlSDOType.Contains("domain") Then
            Return "Byte Array"
        Else
            Return "Unknown"
        End If

    End Function

    ''' <summary>
    ''' Passes through the four recognised values exactly as written, case included; anything else
    ''' becomes "RO".
    ''' </summary>
    Private Function HTMLDocumentationAccessToCANOpenerAccess(ByVal htmlAccess As String) As String

        If htmlAccess = "RW" Or _
            htmlAccess = "RO" Or _
            htmlAccess = "WO" Or _
            htmlAccess = "PPMS" Then
            Return htmlAccess
        Else
            Return "RO"
        End If

    End Function

    ''' <summary>
    ''' Defines every selectable module in combo order; network-loaded modules give only a URI, so
    ''' their embedded file name comes from its last segment.
    ''' </summary>
    Private Sub LoadModuleInfo()
        modules.Add(
            New RENRIRIAModule(
            "VersaLab Controller",
            "",
            "http://svn.example/repos/167XC/SkipperFw/trunk/Docs/VersaLab_Dictionary.html",
            2))
        modules.Add(
            New RENRIRIAModule(
            "Temperature Control Module",
            "",
            "http://svn.example/repos/167CR/TCM/trunk/Docs/SVSM_TCM_Dictionary.html",
            3))
        modules.Add(
            New RENRIRIAModule(
            "HAC900 VersaLab Compressor",
            "",
            "http://svn.example/repos/167XC/Compressor%20Controller%20Fw/trunk/Docs/CompressorControllerFw_Dictionary.html",
            4))
        modules.Add(
            New RENRIRIAModule(
            "HAC4500 Split Compressor",
            "",
            "http://svn.example/repos/167XC/Split%20Compressor%20Controller%20Fw/trunk/Docs/Split_Compressor_Controller_Fw_Dictionary.html",
            4))
        modules.Add(
            New RENRIRIAModule(
            "HLC4500 Water Cooled Compressor",
            "",
            "http://svn.example/repos/167XC/WC_Compressor_Controller_FW/trunk/Docs/Water_Cooled_Fw_Dictionary.html",
            4))
        modules.Add(
            New RENRIRIAModule(
            "MPMS 3 EverCool Controller",
            "",
            "http://svn.example/repos/167XC/SVSM_Evercool/branches/030278-restructure/Docs/ECM_Dictionary.html",
            5))
        modules.Add(
            New RENRIRIAModule(
            "EverCool II EverCool Controller",
            "",
            "http://svn.example/repos/167XC/SVSM_Evercool/trunk/Docs/SVSM_Evercool_Dictionary.html",
            5))
        modules.Add(
            New RENRIRIAModule(
            "DynaCool Cryostat Controller",
            "",
            "http://svn.example/repos/167XC/Dynacool/CryostatController/trunk/Docs/Dynacool_Dictionary.html",
            5))
        modules.Add(
            New RENRIRIAModule(
            "OptiCool Cryostat Controller",
            "",
            "http://svn.example/repos/167XC/OptiCool/CryostatController/trunk/Docs/OptiCool_Dictionary.html",
            5))
        modules.Add(
            New RENRIRIAModule(
            "Hybrid Magnet Controller",
            "",
            "http://svn.example/repos/167CR/Hybrid_MPSU/trunk/Docs/Hybrid_MPSU_Dictionary.html",
            6))
        modules.Add(
            New RENRIRIAModule(
            "VSM Module",
            "",
            "http://svn.example/repos/167CR/VSM/VSM_Module/trunk/Docs/VSM_Module_Dictionary.html",
            8))
        modules.Add(
            New RENRIRIAModule(
            "Motor Module",
            "",
            "http://svn.example/repos/167CR/ServoModule/trunk/Docs/ServoModule_Dictionary.html",
            10))
        modules.Add(
            New RENRIRIAModule(
            "Oven Module",
            "",
            "http://svn.example/repos/167CR/OvenModule/trunk/Docs/Oven_Dictionary.html",
            12))
        modules.Add(
            New RENRIRIAModule(
            "SQUID Control Module",
            "",
            "http://svn.example/repos/167CR/SquidControl/trunk/Docs/SquidControl_Dictionary.html",
            14))
        modules.Add(
            New RENRIRIAModule(
            "DynaCool Utility Module",
            "",
            "http://svn.example/repos/167XC/Dynacool/Helium%20Level%20Meter/trunk/Docs/Helium_Level_Meter_Dictionary.html",
            14))
        modules.Add(
            New RENRIRIAModule(
            "MPMS 3 Gas Handling Controller",
            "",
            "http://svn.example/repos/167CR/S-VSM/GHM/trunk/Docs/GHM_Dictionary.html",
            15))
        modules.Add(
            New RENRIRIAModule(
            "Helium-3 Module",
            "",
            "http://svn.example/repos/167XC/PPMS/Helium3/trunk/Docs/Helium3_Dictionary.html",
            15))
        modules.Add(
            New RENRIRIAModule(
            "DR Gas Handling Module",
            "",
            "http://svn.example/repos/167CR/DilutionRefrigerator/GasHandling/trunk/Docs/GasHandling_Dictionary.html",
            17))
        modules.Add(
            New RENRIRIAModule(
            "DR Temperature Control Module",
            "",
            "http://svn.example/repos/167CR/DilutionRefrigerator/TCM/trunk/Docs/DR_TCM_Dictionary.html",
            18))
        modules.Add(
            New RENRIRIAModule(
            "Electrical Transport Module",
            "",
            "http://svn.example/repos/167XC/ETO/trunk/Docs/ETO_Dictionary.html",
            19))
        modules.Add(
            New RENRIRIAModule(
            "Heat Capacity Module",
            "",
            "http://svn.example/repos/167CR/HeatCapacity/trunk/Heat%20Capacity/Docs/HeatCapacity_Dictionary.html",
            20))
        modules.Add(
            New RENRIRIAModule(
            "Bridge Rotator Torque Module",
            "",
            "http://svn.example/repos/167XC/TorqueMagnetometer/trunk/Docs/TorqueMagnetometer_Dictionary.html",
            21))
        modules.Add(
            New RENRIRIAModule(
            "ACMS Module",
            "",
            "http://svn.example/repos/167XC/ACMS_II/trunk/Docs/ACMS_II_Dictionary.html",
            22))
        modules.Add(
            New RENRIRIAModule(
            "TTO Module",
            "",
            "http://svn.example/repos/167XC/TTO/Trunk/Docs/TTO_Dictionary.html",
            23))
        modules.Add(
            New RENRIRIAModule(
            "Dilatometer Module",
            "",
            "http://svn.example/repos/167XC/Dilatometer/trunk/Documents/DCM_Dictionary.html",
            28))
        modules.Add(
            New RENRIRIAModule(
            "SQUID AC Module",
            "",
            "http://svn.example/repos/167XC/SQUID_AC/trunk/Docs/SquidAC_Dictionary.html",
            29))
        modules.Add(
            New RENRIRIAModule(
            "ACDR Module",
            "",
            "http://svn.example/repos/167XC/ACMS_II/trunk/Docs/ACMS_II_Dictionary.html",
            29))
        modules.Add(
            New RENRIRIAModule(
            "ULF Module",
            "",
            "http://svn.example/repos/167XC/UltraLowFieldModule/trunk/Docs/ULF_Dictionary.html",
            30))
        ' Embedded-only entry with no URI: a network attempt finds no branches and fails, so it
        ' always falls back to the named resource.
        modules.Add(
            New RENRIRIAModule(
            "BRIRIREX CAN Common",
            "RENRIRIA_Dictionary.html",
            "",
            62))
        ' Matched by name in btnOpen_Click; its empty URI is never used because the user supplies
        ' one.
        modules.Add(
            New RENRIRIAModule(
            "Custom URL",
            "",
            "",
            63))
        ' Added last and only when enabled. MODEL_6000_NODE makes the combo show the name alone
        ' and leaves the grid's node cell blank.
        If Model6000.Instance.Enabled Then
            modules.Add(
            New RENRIRIAModule(
            "Model 6000",
            "Model6000_Dictionary.html",
            "",
            MODEL_6000_NODE))
        End If
    End Sub

    ''' <summary>
    ''' Uses a HEAD request with a 5-second timeout so only headers are fetched. Any exception
    ''' yields False, including error statuses that GetResponse raises and non-HTTP URIs where
    ''' TryCast gives Nothing.
    ''' </summary>
    Private Function RemoteFileExists(ByVal uri As String) As Boolean
        Try
            ' Create an HttpWebRequest for the specified URL.
            Dim myHttpWebRequest As HttpWebRequest = TryCast(HttpWebRequest.Create(uri), HttpWebRequest)
            ' Set HEAD request - we're not returning data, just opening the stream to get the response.
            myHttpWebRequest.Method = "HEAD"

            'have a small timeout because it's faster than a default timeout
            myHttpWebRequest.Timeout = 5000

            ' Assign the response object of HttpWebRequest to a HttpWebResponse variable.
            Using myHttpWebResponse As HttpWebResponse = TryCast(myHttpWebRequest.GetResponse(), HttpWebResponse)

                ' Report whether the status is OK
                If myHttpWebResponse.StatusCode = HttpStatusCode.OK Then
                    Return True
                Else
                    Return False
                End If

            End Using


        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Checks existence first so a missing page never replaces the current one; on success it
    ''' records the URI and enables the context menu.
    ''' </summary>
    Private Function TryLoadRemoteFile(ByVal uri As String) As Boolean
        If RemoteFileExists(uri) Then
            wbSDOListing.Url = New Uri(uri)
            lblStatus.Text = "Loaded from " & uri
            ' Stores the URI exactly as given, query string included.
            currentlyLoadedDictionary = uri
            cmForWebBrowser.Enabled = True
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns False both when the user cancels (empty input) and when the text is not a valid
    ''' node; only the latter shows a message.
    ''' </summary>
    Private Function TryGetNode(ByVal defaultNode As Byte, ByRef node As Byte) As Boolean
        Dim tempAddrInput As String = InputBox("Enter Node ID:", "Node ID", defaultNode)
        ' InputBox returns an empty string on Cancel, which is taken as the user backing out.
        If (tempAddrInput = "") Then
            Return False
        End If
        ' On success node holds the parsed value; on failure callers ignore it and stop.
        If Not Utils.TryGetNodeFromString(tempAddrInput, node) Then
            ShowAddSDONodeError()
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Shown only for input that Utils.TryGetNodeFromString rejects.
    ''' </summary>
    Private Sub ShowAddSDONodeError()
        MsgBox("Invalid Node. Enter valid Node (1 - 63).", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "Invalid Input")
    End Sub
End Class
