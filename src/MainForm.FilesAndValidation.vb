Imports System.IO

Partial Public Class MainForm
    Inherits Form

#Region "File/Menu Handlers - Open/Save Template"

#Region "Open CANOpener File Action"

    ''' <summary>
    ''' Returns False for a path not ending in ".cop" (in any case), a missing file, or any
    ''' exception, which is swallowed. The grid is cleared before these checks whenever it has no
    ''' edits.
    ''' </summary>
    Private Function TryOpenCANOpenerFileFromFullPath(ByRef fileNameAndPath As String) As Boolean
        Try
            If gridHasBeenEdited = False Then
                mainDGV.Rows.Clear()
            End If
            If (fileNameAndPath.ToUpper.EndsWith(".COP") AndAlso System.IO.File.Exists(fileNameAndPath)) Then
                OpenCANOpenerFile(fileNameAndPath)
                SetSaveFile(fileNameAndPath)
                Return True
            End If
        Catch ex As Exception
        End Try
        Return False
    End Function

#End Region

#Region "Import from and Export to Other File Formats Actions"

    'Opens a CDL file
    Private Sub OpenCDLFile(ByVal fileAndPath As String)
        Dim inFile As StreamReader = Nothing
        Dim i As Integer
        Dim sLine As String = ""
        Dim sIndex As String = ""
        Dim sDesc As String = ""
        Dim sSubIndex As String = ""
        Dim sBitNumber As String = ""
        Dim sDataType As String = ""
        Dim FlagSpecifiedString As String = ""
        Dim indexString As String = ""
        Dim ByteWriteString As String = ""
        Dim writeIndexString As String = ""
        Dim isReadSDO As Boolean = True
        Dim formatSpecifier As String = ""
        Try
            inFile = System.IO.File.OpenText(fileAndPath)

            'Read version and interval and logfile name lines
            For i = 1 To 4
                ' Only the fourth header line is kept. It is parsed below as the number of read
                ' records.
                sLine = inFile.ReadLine
            Next

            'Get the number of lines for read SDOs
            Dim numberReadLines As Short = CShort(sLine)
            For i = 1 To numberReadLines
                sIndex = TryConvertIntegerString_HandlesHexAndDecimal(inFile.ReadLine, False) 'Read index in hex format
                sDesc = inFile.ReadLine 'Read description
                sSubIndex = TryConvertIntegerString_HandlesHexAndDecimal(inFile.ReadLine, True) 'Read sub-index
                sBitNumber = TryConvertIntegerString_HandlesHexAndDecimal(inFile.ReadLine, True) 'Read bit-number - not used in CANOpener files
                sDataType = CANDataLoggerAndCOPBrowserTypeToDisplayString(inFile.ReadLine) 'Read datatype string and convert it
                FlagSpecifiedString = inFile.ReadLine 'Read the flag-specified string
                indexString = inFile.ReadLine 'Read the index string
                sLine = inFile.ReadLine 'Read the flag-supported value
                ' A flag-supported value of "1" marks a read SDO. Any other value, including a
                ' missing line, does not.
                If sLine = "1" Then
                    isReadSDO = True
                Else
                    isReadSDO = False
                End If
                sLine = inFile.ReadLine 'Read the hex/decimal string
                If sLine = "Hex" Then
                    formatSpecifier = "Hex"
                Else
                    formatSpecifier = "Decimal"
                End If
                AddRowWithValues(isReadSDO, sIndex, sSubIndex, sBitNumber, sDesc, sDataType, 0, formatSpecifier, FlagSpecifiedString, indexString, "", "", "RO", False, False, -1)
            Next

            'Get the number of lines for write SDOs
            sLine = inFile.ReadLine
            Dim numberWriteLines As Short = CShort(sLine)
            For i = 1 To numberWriteLines
                sIndex = TryConvertIntegerString_HandlesHexAndDecimal(inFile.ReadLine, False) 'Read index in hex format
                sDesc = inFile.ReadLine 'Read description
                ByteWriteString = inFile.ReadLine 'Read the byte-write string
                sSubIndex = TryConvertIntegerString_HandlesHexAndDecimal(inFile.ReadLine, True) 'Read sub index
                sBitNumber = TryConvertIntegerString_HandlesHexAndDecimal(inFile.ReadLine, True) 'Read bit number - not used in CANOpener
                sDataType = CANDataLoggerAndCOPBrowserTypeToDisplayString(inFile.ReadLine) 'Read datatype string and convert it
                writeIndexString = inFile.ReadLine 'Read the index string
                'For write SDOs the index needs to be converted to a decimal string
                AddRowWithValues(True, sIndex, sSubIndex, sBitNumber, sDesc, sDataType, 0, "Decimal", "", "", ByteWriteString, writeIndexString, "WO", False, False, -1)
            Next

            'Only process PPMS commands if the PPMS is enabled
            If ppms.Enabled Then

                'Search lines till the line "PPMS" is encountered
                Dim foundPPMS As Boolean = False
                ' Peek > 0 stops at end of file and also at a character with code 0.
                While inFile.Peek > 0
                    sLine = inFile.ReadLine
                    If sLine = "PPMS" Then
                        foundPPMS = True
                        Exit While
                    End If
                End While

                'If there are PPMS commands, process them
                If foundPPMS Then
                    inFile.ReadLine() 'Read out the first PPMS line (PPMS title) - this line cannot be used
                    While inFile.Peek > 0
                        sLine = inFile.ReadLine()
                        ' A line shorter than 4 characters ends the PPMS section.
                        If sLine.Length < 4 Then 'If the length of the line is not more than 4 then the line cannot contain PPMS commands
                            Exit While
                        End If
                        ' A command line has "x" as its fourth character. The first character is
                        ' the channel digit, the next two are the number, and the description
                        ' starts at the fifth character.
                        If sLine.Substring(3, 1) = "x" Then
                            'Get the PPMS index and convert it, then get the PPMS description, and then add the PPMS command to the datagrid
                            Dim PPMSChannel As Byte = CByte(sLine.Substring(0, 1))
                            ' Each channel spans 32 sub-indices: line "207x..." gives channel 2,
                            ' number 07, so 7 + 32 * (2 - 1) = 39.
                            sSubIndex = CStr(CInt(sLine.Substring(1, 2)) + 32 * (PPMSChannel - 1))
                            sDesc = sLine.Substring(4)
                            AddRowWithValues(True, "", sSubIndex, "", sDesc, "String", 0, "Decimal", "", "", "", "", "PPMS", False, False, -1)
                        End If
                    End While
                End If

            End If
        Catch ex As Exception
            ' Rows added before the error stay in the grid.
            MsgBox("Error reading file " & fileAndPath, MsgBoxStyle.Exclamation, "CANOpener Error")
        Finally
            If inFile IsNot Nothing Then
                inFile.Close()
            End If
        End Try
    End Sub

    Private Sub OpenBROFile(ByVal fileAndPath As String)
        Dim inFile As StreamReader = Nothing
        Dim i As Integer
        Dim sLine As String = ""
        Dim sIndex As String = ""
        Dim sDesc As String = ""
        Dim sSubIndex As String = ""
        Dim sBitNumber As String = ""
        Dim sDataType As String = ""
        Dim FlagSpecifiedString As String = ""
        Dim indexString As String = ""
        Dim ByteWriteString As String = ""
        Dim writeIndexString As String = ""
        Dim isReadSDO As Boolean = True
        Dim accessSpecifier As String
        Try
            inFile = System.IO.File.OpenText(fileAndPath)
            ' The first line holds one more than the number of read records to import.
            Dim numberOfReadLines As Short = CShort(inFile.ReadLine) - 1

            'Read BRO file until all the read lines are read to find out how many read lines are there and also to find out
            'the number of extra lines on read lines, if any
            Dim nExtraLinesForReadLines As Short = 0
            ' The record length is measured only when there is more than one read line. Otherwise
            ' the count stays 0 and no lines are skipped between records.
            If numberOfReadLines > 1 Then

                'The extra lines for read SDOs are very likely to contain one of the values below, so read lines until one of these 
                'values is read or the file ends
                Dim valueList As New List(Of String)({"Signed-8", "Signed-16", "Signed-32", "Signed-64", "Unsigned-8", "Unsigned-16", "Unsigned-32", "Unsigned-64", _
                                                      "Float-32", "Double", "Byte Array"})
                Do
                    sLine = inFile.ReadLine
                Loop Until sLine Is Nothing OrElse valueList.Contains(sLine)

                'Count the number of lines from this datatype line until the next datatype line is found, this is the number of lines for
                'read SDOs followed by the write SDOs and then the extra lines
                Do
                    ' The count ends on the next datatype line, so nExtraLinesForReadLines is the
                    ' record length in lines, measured from one type line to the next (or to the end
                    ' of the file).
                    sLine = inFile.ReadLine
                    nExtraLinesForReadLines += 1
                Loop Until sLine Is Nothing OrElse valueList.Contains(sLine)
            End If

            'Close the file and reopen it to start from the beginning
            inFile.Close()
            ' Reopening the file restarts reading at the first line after the scan above.
            inFile = System.IO.File.OpenText(fileAndPath)

            'Read past the total number of lines to get to the lines for the read SDOs
            inFile.ReadLine()

            For i = 1 To numberOfReadLines
                sDesc = inFile.ReadLine 'Read description
                sIndex = TryConvertIntegerString_HandlesHexAndDecimal(inFile.ReadLine, False) 'Read index in hex format
                sSubIndex = TryConvertIntegerString_HandlesHexAndDecimal(inFile.ReadLine, True) 'Read sub-index
                sBitNumber = TryConvertIntegerString_HandlesHexAndDecimal(inFile.ReadLine, True) 'Read bit-number - not used in CANOpener files
                sLine = inFile.ReadLine 'Read the read/write specifier
                ' isReadSDO is False only when the file has ended at this line.
                If sLine Is Nothing Then
                    isReadSDO = False
                Else
                    isReadSDO = True
                End If
                ' Only "WR" makes a write-only row. Any other value is read-only, and this choice
                ' decides which pair of lines is read after the type.
                If sLine = "WR" Then
                    accessSpecifier = "WO"
                Else
                    accessSpecifier = "RO"
                End If
                sDataType = CANDataLoggerAndCOPBrowserTypeToDisplayString(inFile.ReadLine) 'Read datatype string and convert it
                If accessSpecifier = "RO" Then
                    FlagSpecifiedString = inFile.ReadLine 'Read the flag-specified string
                    indexString = inFile.ReadLine 'Read the index string
                    ByteWriteString = ""
                    writeIndexString = ""
                Else
                    ByteWriteString = inFile.ReadLine 'Read the byte-write string
                    writeIndexString = inFile.ReadLine 'Read the index string
                    FlagSpecifiedString = ""
                    indexString = ""
                End If
                AddRowWithValues(isReadSDO, sIndex, sSubIndex, sBitNumber, sDesc, sDataType, 0, "Decimal", FlagSpecifiedString, indexString, ByteWriteString, writeIndexString, accessSpecifier, False, False, -1)

                'Read past the extra lines
                For j As Short = 8 To nExtraLinesForReadLines - 1
                    inFile.ReadLine()
                Next

            Next

        Catch ex As Exception
            MsgBox("Error reading file " & fileAndPath, MsgBoxStyle.Exclamation, "CANOpener Error")

        Finally
            mainDGV.RefreshEdit()
            If inFile IsNot Nothing Then
                inFile.Close()
            End If
        End Try
    End Sub

    Private Sub OpenQMAPFile(ByVal fileAndPath As String)
        Dim inFile As StreamReader = Nothing
        Dim sChannel As String = ""
        Dim sIndex As String = ""
        Dim sDesc As String = ""
        Dim sSubIndex As String = ""
        Dim sBitNumber As String = ""
        Dim sDataType As String = ""

        Try
            inFile = System.IO.File.OpenText(fileAndPath)
            'Read QMAP file until end of file
            While inFile.Peek >= 0
                ' A line that fails to parse is skipped without a message, and reading continues
                ' with the next line.
                Try
                    sChannel = inFile.ReadLine 'Read each line
                    'Get the channel definition
                    sChannel = Split(sChannel, "=")(1)
                    'Get CAN index
                    sIndex = Split(sChannel, ",")(0)
                    'Get Sub-Index
                    sSubIndex = Split(sChannel, ",")(1)
                    'Get Bit Number
                    sBitNumber = Split(sChannel, ",")(2)
                    'Get Data type
                    sDataType = QMAPTypeToDisplayString(Split(sChannel, ",")(3))
                    'Get description: the rest of the line, unquoted (the exporter quotes one with a comma)
                    sDesc = Split(sChannel, ",", 5)(4).Trim(ControlChars.Quote)
                    AddRowWithValues(True, sIndex, sSubIndex, sBitNumber, sDesc, sDataType, 0, "Decimal", "", "", "", "", "RO", False, False, -1)
                Catch ex2 As Exception
                End Try
            End While
        Catch ex As Exception
            MsgBox("Error reading file " & fileAndPath, MsgBoxStyle.Exclamation, "CANOpener Error")
        Finally
            mainDGV.RefreshEdit()
            If inFile IsNot Nothing Then
                inFile.Close()
            End If
        End Try
    End Sub

#End Region

#Region "Save CANOpener File Action"

    Private Sub ShowBrowseDialogAndSaveCANOpenerFile()
        Using saveFileDialog As New SaveFileDialog()
            With saveFileDialog
                .Title = "Save As"
                .Filter = "CANOpener files (*.cop)|*.cop"
                ' Falls back to "C:" when the remembered folder no longer exists.
                .InitialDirectory = IIf(System.IO.Directory.Exists(lastCOPFilePath), lastCOPFilePath, "C:")
                If .ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                    Dim copFilePath As String = .FileName
                    AddExtensionIfNeeded(copFilePath, ".cop")
                    ' Keeps the text before the last backslash as the folder for the next save
                    ' dialog.
                    SetLastCOPPath(Path.GetDirectoryName(copFilePath))
                    SaveCANOpenerFile(copFilePath)
                End If
            End With
        End Using
    End Sub

    Private Sub SaveCANOpenerFile(ByVal fileAndPath As String)
        ' The window title changes before the write, so it shows the new name even if writing
        ' fails.
        SetSaveFile(fileAndPath) 'Sets the file name at top of window
        Dim F As New CANOpenerFile 'Create a new CANOpenerFile object
        CopyGUIValuesIntoFile(F) 'Copy values from the GUI objects into the file object
        CopyDataRowsIntoFile(F) 'Copy the rows in the datagrid into the file object
        ' Only CANOpenerFileException is caught here; any other exception reaches the caller.
        Try
            F.WriteFile(fileAndPath) 'Write the values in the file object to disk
        Catch ex As CANOpenerFileException
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "CANOpener Error")
        End Try
    End Sub

    Private Sub CopyGUIValuesIntoFile(ByRef F As CANOpenerFile)
        F.LogRead_Interval_sec = loggingFrm.tbLogReadIntervalSec.Text
        F.LogFile = LogFilePathAndName()
        F.LogTitle = loggingFrm.tbLogFileTitle.Text
    End Sub

    Private Sub CopyDataRowsIntoFile(ByRef F As CANOpenerFile)
        ' saveColumnIndices sets which columns are saved and in what order. Each row's Collection
        ' is keyed by column name, so a repeated name makes Add throw.
        For Each i In saveColumnIndices
            F.DataColumnList.Add(mainDGV.Columns(i).Name)
        Next
        For Each r As DataGridViewRow In mainDGV.Rows
            Dim rowValues As New Microsoft.VisualBasic.Collection
            For Each s In F.DataColumnList
                rowValues.Add(r.Cells(s).Value, s)
            Next
            F.DataRows.Add(rowValues)
        Next
    End Sub

#End Region

#Region "Export to QMAP File Action"

    Private Function RowIsQMAPCompatible(ByVal rowIndex As Short) As Boolean
        Return RowIsReadable(rowIndex) And mainDGV.Item(ColType, rowIndex).Value <> "String" And mainDGV.Item(ColType, rowIndex).Value <> "Byte Array"
    End Function

    Private Function QMAPFormattedDescription(ByVal description As String) As String
        If description.Contains(",") Then
            ' Descriptions containing a comma are quoted so the line still reads as five fields.
            Return """" & description & """"
        Else
            Return description
        End If
    End Function

    Private Sub WriteQMAPFile(ByVal pathAndFileName As String)
        ' Commits a pending edit, including one in the description column, so the exported values
        ' match what is shown.
        HandleCellEdits(True, True)
        For Each r As DataGridViewRow In mainDGV.Rows
            ' One exportable row with an invalid description cancels the export before the file is
            ' created.
            If RowIsQMAPCompatible(r.Index) And (Not TestRowHasValidDescription(r.Index)) Then Exit Sub
        Next

        Dim outfile As StreamWriter = Nothing
        Try
            outfile = System.IO.File.CreateText(pathAndFileName)
            ' Channel numbers start at 1 and count only exported rows, so they stay consecutive
            ' when rows are skipped.
            Dim cIndex As Integer = 1
            For Each r As DataGridViewRow In mainDGV.Rows
                If RowIsQMAPCompatible(r.Index) Then
                    ' Fields are written as the node, index and sub-index columns, the QMAP
                    ' type and the description.
                    outfile.WriteLine(String.Join(",", New String() {"Channel" & cIndex & "=" & r.Cells(ColNode).Value, r.Cells(ColIndex).Value, r.Cells(ColSubindex).Value, DisplayTypeToQMAPType(r.Cells(ColType).Value), QMAPFormattedDescription(r.Cells(ColDescription).Value)}))
                    cIndex += 1
                End If
            Next
            ' Every row was exported only when the number written equals the row count.
            If cIndex - 1 = mainDGV.Rows.Count Then
                MsgBox("All items exported.", , "Export Results")
            Else

                Dim Msg As String
                If cIndex = 1 Then
                    Msg = "No items exported. "
                Else
                    Msg = "Exported " & cIndex - 1 & " SDOs to " & pathAndFileName & ". "
                End If
                MsgBox(Msg & vbNewLine & vbNewLine & "Note that PDOs, write-only SDOs, and SDOs of type String or Byte Array are not exported.", , "Export Results")
            End If

        Catch ex As Exception
            MsgBox("Error writing to file.", MsgBoxStyle.Exclamation, "CANOpener Error")
        Finally
            If outfile IsNot Nothing Then
                outfile.Close()
            End If
        End Try
    End Sub


#End Region

#Region "Export to CDL File Action"

    Private Sub WriteCDLFile(ByVal pathAndFileName As String)
        Dim outfile As StreamWriter = Nothing
        Try
            outfile = System.IO.File.CreateText(pathAndFileName)
            ' The header is version, interval in milliseconds, log file name, then the read count.
            ' This is the layout whose first four lines OpenCDLFile reads past.
            outfile.WriteLine("Version 2.00.008")
            Dim secs As Single = 1
            If Not Single.TryParse(loggingFrm.tbLogReadIntervalSec.Text, secs) Then secs = 1
            ' Seconds become whole milliseconds, for example 2.5 becomes 2500.
            outfile.WriteLine(CInt(secs * 1000))
            outfile.WriteLine(logFileName)
            Dim readCount As Integer = 0
            For Each r As DataGridViewRow In mainDGV.Rows
                If RowIsReadable(r.Index) Then readCount += 1
            Next
            ' The count must come before the records, because the importer reads exactly this many
            ' 9-line records.
            outfile.WriteLine(readCount)
            For Each R As DataGridViewRow In mainDGV.Rows
                If RowIsReadable(R.Index) Then
                    outfile.WriteLine(R.Cells(ColNode).Value)
                    outfile.WriteLine(R.Cells(ColDescription).Value)
                    outfile.WriteLine(R.Cells(ColIndex).Value)
                    outfile.WriteLine(R.Cells(ColSubindex).Value)
                    outfile.WriteLine(DisplayTypeToCANDataLoggerType(R.Cells(ColType).Value))
                    outfile.WriteLine(R.Cells(ColReadData).Value)
                    outfile.WriteLine(R.Cells(ColReadStatus).Value)
                    ' The Enabled column is written as 1 or 0, which the importer reads back as its
                    ' flag-supported line.
                    If R.Cells(ColEnable).Value = True Then
                        outfile.WriteLine(1)
                    Else
                        outfile.WriteLine(0)
                    End If
                    outfile.WriteLine(R.Cells(ColFormat).Value)
                End If
            Next

            Dim writeCount As Integer = 0
            For Each r As DataGridViewRow In mainDGV.Rows
                If RowIsWriteable(r.Index) Then writeCount += 1
            Next
            ' Write records are 7 lines each: index, description, byte-write string, sub-index,
            ' bit number, type and index string, in the order OpenCDLFile reads them.
            outfile.WriteLine(writeCount)
            If writeCount > 0 Then
                For Each R As DataGridViewRow In mainDGV.Rows
                    If RowIsWriteable(R.Index) Then
                        outfile.WriteLine(R.Cells(ColNode).Value)
                        outfile.WriteLine(R.Cells(ColDescription).Value)
                        outfile.WriteLine(R.Cells(ColWriteData).Value)
                        outfile.WriteLine(R.Cells(ColIndex).Value)
                        outfile.WriteLine(R.Cells(ColSubindex).Value)
                        outfile.WriteLine(DisplayTypeToCANDataLoggerType(R.Cells(ColType).Value))
                        outfile.WriteLine(R.Cells(ColWriteStatus).Value)
                    End If
                Next
            End If
            outfile.WriteLine(0)
            MsgBox("Exported " & readCount & " read SDOs and " & writeCount & " and write SDOs. PDOs are not exported.", , "Export Results")
        Catch ex As Exception
            MsgBox("Error writing to file.", MsgBoxStyle.Exclamation, "CANOpener Error")
        Finally
            If outfile IsNot Nothing Then
                outfile.Close()
            End If
        End Try
    End Sub

#End Region

#End Region

#Region "DataGridView SetCellStyles and Validation Actions"

    Private Sub ValidateRow(ByVal rowIndex As Integer)
        ' Validation is skipped while a row is being moved.
        If mainDGV.executingRowMove Then Exit Sub
        ' Access is applied before validation because the checks below depend on the row's access
        ' value in the access column.
        SetRowForAccess(rowIndex, mainDGV.Rows(rowIndex).Cells(ColAccess).Value)
        If mainDGV.Rows(rowIndex).Cells(ColAccess).Value = "PPMS" Then 'If this is a GPIB SDo
            ValidateGPIBRow(rowIndex)
        Else
            ValidateSDOorPDORow(rowIndex)
        End If
    End Sub

    Private Sub ValidateSDOorPDORow(ByVal rowIndex As Integer)
        With mainDGV.Rows(rowIndex)
            ' These Static locals persist between calls, but each is assigned before it is read,
            ' so no value carries over from another row.
            Static sValue As String
            Static cellStyle As DataGridViewCellStyle
            ' The highlight column chooses the highlight style for cells that pass their check.
            If .Cells(ColHighlight).Value Then
                cellStyle = highlightStyle
            Else
                cellStyle = normalStyle
            End If
            ' When the heading flag is set, the type combo is left as it is and none of the checks
            ' below run.
            If Not .Cells(ColHeader).Value Then
                With CType(.Cells(ColType), DataGridViewComboBoxCell)
                    .ReadOnly = False
                    .DisplayStyle = DataGridViewComboBoxDisplayStyle.ComboBox
                End With
            End If
            ' The Valid column starts True and any failed check sets it to False.
            .Cells(DGVColumns.Valid).Value = True
            If Not CBool(.Cells(ColHeader).Value) Then
                Static node As Integer
                sValue = .Cells(ColNode).Value
                Static IsValidFormat As Boolean
                IsValidFormat = False
                If sValue IsNot Nothing Then
                    ' The node must be a decimal number from 1 to 127.
                    If Short.TryParse(sValue, node) AndAlso node >= 1 And node <= 127 Then
                        .Cells(ColNode).Style = cellStyle
                        IsValidFormat = True
                    End If
                End If
                If Not IsValidFormat Then
                    .Cells(ColNode).Style = errorStyle
                    .Cells(DGVColumns.Valid).Value = False
                End If
                sValue = .Cells(ColByteOffset).Value
                IsValidFormat = False
                Static byteOffset As Byte
                ' The byte offset accepts any decimal value from 0 to 255.
                If sValue IsNot Nothing AndAlso Byte.TryParse(sValue, byteOffset) Then 'Just check to make formatting, not validation, is okay. 
                    .Cells(ColByteOffset).Style = cellStyle
                    IsValidFormat = True
                End If
                If Not IsValidFormat Then
                    .Cells(ColByteOffset).Style = errorStyle
                    .Cells(DGVColumns.Valid).Value = False
                End If
                Static index As Short
                sValue = .Cells(ColIndex).Value
                IsValidFormat = False
                If sValue IsNot Nothing Then
                    If .Cells(ColAccess).Value = "PDO" Then
                        Static pdoNumber As Byte
                        ' For a PDO, the index column is a hex PDO number from 0 to F, rewritten as "0x"
                        ' plus one digit. For example, "0xa" becomes "0xA". All "0x" prefixes are
                        ' removed in any case before parsing.
                        If Byte.TryParse(Replace(sValue.ToLower, "0x", ""),
                                         System.Globalization.NumberStyles.HexNumber,
                                         New System.Globalization.CultureInfo("en-US"),
                                         pdoNumber) AndAlso
                                         (pdoNumber >= 0) And (pdoNumber <= 15) Then
                            .Cells(ColIndex).Value = "0x" & pdoNumber.ToString("X1")
                            .Cells(ColIndex).Style = cellStyle
                            IsValidFormat = True
                        End If
                    ElseIf Short.TryParse(Replace(sValue.ToLower, "0x", ""),
                                     System.Globalization.NumberStyles.HexNumber,
                                      New System.Globalization.CultureInfo("en-US"),
                                      index) Then
                        ' Rewrites the index as four hex digits, for example "1a" becomes
                        ' "0x001A".
                        .Cells(ColIndex).Value = "0x" & index.ToString("X4")
                        .Cells(ColIndex).Style = cellStyle
                        IsValidFormat = True
                    End If
                End If
                If Not IsValidFormat Then
                    .Cells(ColIndex).Style = errorStyle
                    .Cells(DGVColumns.Valid).Value = False
                End If
                ' A PDO does not use a sub-index, so that cell is shown disabled and not checked.
                If .Cells(ColAccess).Value = "PDO" Then
                    .Cells(ColSubindex).Style = disabledStyle
                Else
                    Static subindex As Byte
                    sValue = .Cells(ColSubindex).Value
                    IsValidFormat = False
                    If sValue IsNot Nothing AndAlso Byte.TryParse(Replace(sValue.ToLower, "0x", ""),
                                        System.Globalization.NumberStyles.HexNumber,
                                        New System.Globalization.CultureInfo("en-US"),
                                        subindex) Then
                        ' The sub-index is written without padding, for example "0x01" becomes
                        ' "0x1".
                        .Cells(ColSubindex).Value = "0x" & subindex.ToString("X")
                        .Cells(ColSubindex).Style = cellStyle
                        IsValidFormat = True
                    End If
                    If Not IsValidFormat Then
                        .Cells(ColSubindex).Style = errorStyle
                        .Cells(DGVColumns.Valid).Value = False
                    End If
                End If
            End If
        End With
    End Sub

    Private Sub ValidateGPIBRow(ByVal rowIndex As Integer)
        With mainDGV.Rows(rowIndex)
            ' PPMS rows are always of type String, and the type cell is locked.
            With CType(.Cells(ColType), DataGridViewComboBoxCell)
                .Value = "String"
                .ReadOnly = True
                .DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing
            End With
            .Cells(DGVColumns.Valid).Value = True
            If Not CBool(.Cells(ColHeader).Value) Then
                Static ppmsItem As Byte
                Static sValue As String
                sValue = .Cells(ColIndex).Value
                Static IsValidFormat As Boolean
                IsValidFormat = False
                If sValue IsNot Nothing Then
                    ' The index column must be a decimal value from 0 to 255.
                    If Byte.TryParse(sValue, ppmsItem) Then
                        .Cells(ColIndex).Style = If(mainDGV.Item(ColHighlight, rowIndex).Value, highlightStyle, normalStyle)
                        IsValidFormat = True
                    End If
                End If
                If Not IsValidFormat Then
                    .Cells(ColIndex).Style = errorStyle
                    .Cells(DGVColumns.Valid).Value = False
                End If
            End If
        End With
    End Sub

#End Region

#Region "Timed Events - CellValueCommit, rowEnter, bgdWorker"

    Private Sub HandleCellEdits(ByVal CommitEdits As Boolean, Optional ByVal CommitDescriptionEdits As Boolean = False)
        ' Acts only on a dirty cell. The description column is handled only when
        ' CommitDescriptionEdits is True, and the write data column never is.
        If mainDGV.RowCount > 0 AndAlso mainDGV.IsCurrentCellDirty AndAlso (Not mainDGV.CurrentCell.ColumnIndex = ColDescription Or CommitDescriptionEdits) AndAlso mainDGV.CurrentCell.ColumnIndex <> ColWriteData Then
            If CommitEdits Then
                mainDGV.CommitEdit(DataGridViewDataErrorContexts.Commit)
                mainDGV.CurrentCell.Selected = False
                ValidateRow(mainDGV.CurrentRow.Index)
            Else
                ' Without a commit, only the row being edited is recorded.
                EditingRowIndex = mainDGV.CurrentRow.Index
            End If
        End If

    End Sub

    Private Sub HandleEditsAndRunbgdWorkerForTimedRead()
        ' Reset first, so the worker sees -1 when no edit is pending.
        EditingRowIndex = -1
        HandleCellEdits(False)
        ' RunWorkerAsync throws if the worker is still busy.
        bgdWorkerForTimedRead.RunWorkerAsync(Me)
    End Sub

#End Region

End Class
