' Reads and writes the device entries shown as rows of the main grid, and loads rows from
' configuration files. A read goes from ReadRow to DisplayReadSDOResults. ReadRow picks either a
' CAN SDO read or a PPMS lookup based on the row's access column and formats the value with
' DisplayStringFromValue. Asynchronous reads reach DisplayReadSDOResults through
' OnSDOReadCompleted. A write goes through WriteRow, which turns the write-data text into the
' row's CAN type before calling WriteSDO. Expected failures come back as status strings rather
' than exceptions, and small accessors turn grid cell text into the numbers and types these calls
' need.
Imports System.IO
Imports System.Text

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ' ReadRow reads an SDO and returns its value and status in a ReadResult
    Private Function ReadRow(ByVal rowIndex As Integer) As ReadResult

        Dim row As DataGridViewRow = mainDGV.Rows(rowIndex)
        Dim result As New ReadResult

        ' Valid is compared as the text "True". An invalid row never reaches the bus or PPMS; it
        ' gets NO_DATA_STRING and a status telling the user to fix the red item.
        If row.Cells(DGVColumns.Valid).Value = "True" Then
            If row.Cells(ColAccess).Value <> "PPMS" Then
                Try
                    ' Non-PPMS rows are read as SDOs using the row's byte offset. Only
                    ' CANException is turned into a status here; any other exception reaches the
                    ' caller.
                    Dim Value As Object = can.ReadSDO(NodeFromRow(rowIndex), IndexFromRow(rowIndex), SubIndexFromRow(rowIndex), CANTypeFromRow(rowIndex), ByteOffsetFromRow(rowIndex))
                    result.value = DisplayStringFromValue(Value, rowIndex)
                    result.status = "Success"
                Catch ce As CANException
                    result.value = NO_DATA_STRING
                    result.status = GetErrorStringFromCANException(ce)
                End Try
            Else
                Try
                    ' PPMS rows use the index column as the item number, and CByte limits it to 0
                    ' through 255.
                    result.value = ppms.GetOne(CByte(IndexFromRow(rowIndex)))
                    result.status = "Success"
                Catch e As Model6000Exception
                    result.value = NO_DATA_STRING
                    result.status = e.Message
                End Try
            End If
        Else
            result.value = NO_DATA_STRING
            result.status = "Invalid entry. Fix item highlighted in red."
        End If

        Return result

    End Function

    ''' <summary>
    ''' Synchronous path: the read blocks, and its result is shown at once in the same row.
    ''' </summary>
    Private Sub ReadRowAndDisplayResult(ByVal index As Integer)

        Dim result As ReadResult = ReadRow(index)
        DisplayReadSDOResults(index, result)

    End Sub

    ''' <summary>
    ''' Used by both the synchronous path and OnSDOReadCompleted, so value, status, age and bold
    ''' styling are set the same way for both.
    ''' </summary>
    Private Sub DisplayReadSDOResults(ByVal index As Integer, ByVal result As ReadResult)

        ' Update the DataGridView if necessary
        Try
            mainDGV.Rows(index).Cells(ColReadData).Value = result.value
            mainDGV.Rows(index).Cells(ColReadStatus).Value = result.status
            ' When bold status is on, ReadAge is reset to 0, and the bold style is chosen by the
            ' row's highlight flag so that highlighting is not lost.
            If BoldStatusOnReadAndWriteToolStripMenuItem.Checked = True Then
                mainDGV.Rows(index).Cells(ColReadAge).Value = 0
                If mainDGV(ColHighlight, index).Value = True Then
                    mainDGV.Rows(index).Cells(ColReadStatus).Style = boldHighlightStyle
                Else
                    mainDGV.Rows(index).Cells(ColReadStatus).Style = boldStyle
                End If
            End If
        Catch e As ArgumentOutOfRangeException ' occurs if mainDGV.rows(index) doesn't exist, which occurs if dgv is cleared (e.g. by opening a file or resetting display) between an async read call and ReadCompleted
            ' do nothing
        End Try

    End Sub

    ''' <summary>
    ''' args.row is a row index, so the row may no longer exist when the read finishes;
    ''' DisplayReadSDOResults absorbs that case.
    ''' </summary>
    Private Sub OnSDOReadCompleted(ByVal args As CANReadEventArgs)

        DisplayReadSDOResults(args.row, args.result)

    End Sub

    ' returns a hex string for value of the given type
    Friend Function HexStringFromValue(ByRef value As Object, ByVal type As TCanType) As String
        ' Bytes are rendered most significant first. For example, a U16 value of 4660 gives bytes
        ' 34 12 on a little-endian machine, which are reversed to 12 34 and returned as "0x1234".
        Dim byteArray() As Byte = Nothing

        Select Case type
            Case TCanType.STR
                ' Strings keep their UTF-8 byte order with no reversal: "AB" becomes "0x4142".
                byteArray = Encoding.UTF8.GetBytes(value)
            Case TCanType.unknown, TCanType.Bin
                ' value is assigned by reference, so Array.Reverse below reverses the caller's own
                ' array, not a copy.
                byteArray = value
                If BitConverter.IsLittleEndian Then Array.Reverse(byteArray)
            Case Else
                ' conveniently, BitConverter doesn't do strings
                byteArray = BitConverter.GetBytes(value)
                If BitConverter.IsLittleEndian Then Array.Reverse(byteArray)
        End Select

        Return "0x" & Replace(BitConverter.ToString(byteArray), "-", "")

    End Function
    ''' <summary>
    ''' Any row typed Unknown or Byte Array is shown in hex whatever its format setting; other types
    ''' use hex only when the format is "Hex".
    ''' </summary>
    Public Function DisplayStringFromValue(ByRef value As Object, ByRef rowIndex As Integer) As String
        Dim valueString As String
        Dim DGVRow As DataGridViewRow = mainDGV.Rows(rowIndex)

        If DGVRow.Cells(ColType).Value = "Unknown" _
            Or DGVRow.Cells(ColType).Value = "Byte Array" _
            Or DGVRow.Cells(ColFormat).Value = "Hex" Then
            valueString = HexStringFromValue(value, CANTypeFromRow(rowIndex))
        ElseIf DGVRow.Cells(ColType).Value = "Float-32" Then
            ' The "R" round-trip format is used so the displayed float text parses back to the
            ' same value.
            valueString = CType(value, Single).ToString("R")
        ElseIf DGVRow.Cells(ColType).Value = "Float-64" Then
            valueString = CType(value, Double).ToString("R")
        Else
            ' Every other type relies on implicit conversion of the value to String.
            valueString = value
        End If
        Return valueString
    End Function

    ''' <summary>
    ''' With no whole rows selected, only the current row is read; the RowCount check keeps
    ''' CurrentRow from being used on an empty grid.
    ''' </summary>
    Private Sub ReadSelectedRowsAndDisplayResults()
        ' read value of all selected rows, or current row if no selection
        If mainDGV.SelectedRows.Count = 0 Then
            If mainDGV.RowCount > 0 Then ' make sure there's at least one item in dgv
                If RowIsReadable(mainDGV.CurrentRow.Index) = True Then ReadRowAndDisplayResult(mainDGV.CurrentRow.Index)
            End If
        Else
            ' acquire selected rows in order of index
            For Each row As DataGridViewRow In From r As DataGridViewRow In mainDGV.SelectedRows Order By r.Index
                ' Rows are read in grid order, not in the order they were selected. Rows that are
                ' not readable, such as write-only or heading rows, are skipped.
                If RowIsReadable(row.Index) = True Then ReadRowAndDisplayResult(row.Index)
                ' DoEvents lets the grid repaint after each row. It also lets other UI events run
                ' in the middle of the loop.
                Application.DoEvents()
            Next
        End If
    End Sub
    Private Sub WriteSelectedRowsAndDisplayResults()
        ' write value of all selected rows, or current row if no selection
        If mainDGV.SelectedRows.Count = 0 Then
            If mainDGV.RowCount > 0 Then ' make sure there's at least one item in dgv
                If RowIsWriteable(mainDGV.CurrentRow.Index) = True Then WriteRowAndDisplayResults(mainDGV.CurrentRow.Index)
            End If
        Else
            ' acquire selected rows in order of index
            For Each row As DataGridViewRow In From r As DataGridViewRow In mainDGV.SelectedRows Order By r.Index
                ' No RowIsWriteable check is needed here because WriteRowAndDisplayResults
                ' performs it itself.
                WriteRowAndDisplayResults(row.Index)
                Application.DoEvents()
            Next
        End If
    End Sub

    Private Sub WriteRowAndDisplayResults(ByVal rowIndex As Integer)

        ' EndEdit commits a cell still being edited, so WriteRow sees the value the user just
        ' typed.
        mainDGV.EndEdit()

        If RowIsWriteable(rowIndex) Then
            ' The returned text, whether "Success" or an error, becomes the row's write status.
            mainDGV.Rows(rowIndex).Cells(ColWriteStatus).Value = WriteRow(rowIndex)
            If BoldStatusOnReadAndWriteToolStripMenuItem.Checked = True Then
                If mainDGV(ColHighlight, rowIndex).Value = True Then
                    mainDGV.Rows(rowIndex).Cells(ColWriteStatus).Style = boldHighlightStyle
                Else
                    mainDGV.Rows(rowIndex).Cells(ColWriteStatus).Style = boldStyle
                End If
                ' WriteAge is reset only when bold status is on, matching how ReadAge is handled.
                mainDGV.Rows(rowIndex).Cells(ColWriteAge).Value = 0
            End If
        End If

    End Sub

    Private Function WriteRow(ByVal rowIndex As Integer) As String

        ' Unlike ReadRow, the Valid cell is used directly as a Boolean here, relying on the VB
        ' conversion of the text "True".
        If mainDGV.Rows(rowIndex).Cells(DGVColumns.Valid).Value Then

            ' "0x" is replaced with "&H" so the VB conversion functions below accept hex. For
            ' example, "0x1F" becomes "&H1F", which CByte converts to 31.
            Dim valueString As String = Replace(mainDGV.Rows(rowIndex).Cells(ColWriteData).Value, "0x", "&H")
            If IsNothing(valueString) Then Return "Error: no input value"

            Dim theType As TCanType = CANTypeFromRow(rowIndex)

            ' If theType matches no Case, the Object created here is what gets passed to WriteSDO.
            Dim typedValue As Object = New Object ' just to call it an Object instead of Nothing
            Try
                Select Case theType
                    Case TCanType.U8
                        typedValue = CByte(valueString)
                    Case TCanType.U16
                        typedValue = CUShort(valueString)
                    Case TCanType.U32
                        typedValue = CUInt(valueString)
                    Case TCanType.U64
                        typedValue = CULng(valueString)
                    Case TCanType.S8
                        typedValue = CSByte(valueString)
                    Case TCanType.S16
                        typedValue = CShort(valueString)
                    Case TCanType.S32
                        typedValue = CInt(valueString)
                    Case TCanType.S64
                        typedValue = CLng(valueString)
                    Case TCanType.F32
                        typedValue = CSng(valueString)
                    Case TCanType.F64
                        typedValue = CDbl(valueString)
                    Case TCanType.STR
                        typedValue = valueString
                    Case TCanType.Bin
                        Return "Error: writing byte array data is not supported (yet)."
                    Case TCanType.unknown
                        Return "Error: writing with Unknown type is not supported. Select a valid type."
                End Select
            Catch ex As Exception When TypeOf ex Is InvalidCastException Or TypeOf ex Is OverflowException
                Return "Error: invalid input for type."
            End Try
            Try
                ' Unlike ReadSDO, no byte offset is passed, so a write always targets the whole
                ' entry.
                can.WriteSDO(NodeFromRow(rowIndex), IndexFromRow(rowIndex), SubIndexFromRow(rowIndex), typedValue, theType)
            Catch e As CANException
                Return GetErrorStringFromCANException(e)
            End Try
            Return "Success"

        Else : Return "Invalid node, index, or subindex. Fix item highlighted in red."
        End If

    End Function

    ''' <summary>
    ''' The exception's Data dictionary picks the message. When CANError is R_OK or R_ABORT, the CAN
    ''' layer itself did not fail, so the SDO error code explains the failure. Any other CANError is
    ''' translated as a communication error. With no CANError entry, the exception's own message is
    ''' used.
    ''' </summary>
    Private Function GetErrorStringFromCANException(ByRef ex As CANException) As String

        If ex.Data.Contains("CANError") Then
            If ex.Data.Item("CANError") = CANCOMMReturnCode.R_OK Or ex.Data.Item("CANError") = CANCOMMReturnCode.R_ABORT Then
                If ex.Data.Contains("SDOError") Then
                    Return "Error: " & can.ErrorString(CLng(ex.Data.Item("SDOError")), False)
                Else : Return ex.Message
                End If
            Else : Return "Error: " & can.CANCommErrorString(CType(ex.Data.Item("CANError"), CANCOMMReturnCode))
            End If
        Else : Return ex.Message
        End If

    End Function

    Private Function RowIsReadable(ByVal row As Integer) As Boolean

        Dim access As String = mainDGV(ColAccess, row).Value
        ' PPMS rows count as readable but not writeable. Heading rows are never read or
        ' written.
        If (access = "RO" Or access = "RW" Or access = "PPMS") And Not mainDGV(ColHeader, row).Value Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Only WO and RW count as writeable, so PPMS and RO rows are never written.
    ''' </summary>
    Private Function RowIsWriteable(ByVal row As Integer) As Boolean

        If (mainDGV(ColAccess, row).Value = "WO" Or mainDGV(ColAccess, row).Value = "RW") And Not mainDGV(ColHeader, row).Value Then
            Return True
        Else
            Return False
        End If

    End Function

    Private Function RowIsEnabled(ByVal row As Integer) As Boolean

        If mainDGV(ColEnable, row).Value = True Then Return True Else Return False

    End Function

    ' row value accessors
    Private Function NodeFromRow(ByVal row As Integer) As Long

        Return mainDGV.Rows(row).Cells(ColNode).Value

    End Function
    Private Function IndexFromRow(ByVal row As Integer) As Long

        ' Hex text such as "0x1008" becomes "&H1008" and converts to 4104; plain decimal text
        ' converts directly.
        Return Replace(mainDGV.Rows(row).Cells(ColIndex).Value, "0x", "&H")

    End Function
    Private Function SubIndexFromRow(ByVal row As Integer) As Long

        Return Replace(mainDGV.Rows(row).Cells(ColSubindex).Value, "0x", "&H")

    End Function
    ''' <summary>
    ''' Any display string not listed maps to unknown. WriteRow then refuses to write it, and
    ''' HexStringFromValue treats its value as a raw byte array.
    ''' </summary>
    Private Function CANTypeFromRow(ByVal row As Integer) As TCanType
        Select Case mainDGV.Rows(row).Cells(ColType).Value
            Case "Unsigned-8"
                Return TCanType.U8
            Case "Unsigned-16"
                Return TCanType.U16
            Case "Unsigned-32"
                Return TCanType.U32
            Case "Unsigned-64"
                Return TCanType.U64
            Case "Signed-8"
                Return TCanType.S8
            Case "Signed-16"
                Return TCanType.S16
            Case "Signed-32"
                Return TCanType.S32
            Case "Signed-64"
                Return TCanType.S64
            Case "String"
                Return TCanType.STR
            Case "Float-32"
                Return TCanType.F32
            Case "Float-64"
                Return TCanType.F64
            Case "Byte Array"
                Return TCanType.Bin
            Case Else
                Return TCanType.unknown
        End Select
    End Function
    Private Function ByteOffsetFromRow(ByVal rowIndex As Integer) As Byte

        Return mainDGV.Rows(rowIndex).Cells(ColByteOffset).Value

    End Function
    Private Function DataFileKeyFromRow(ByVal rowIndex As Integer) As String

        ' The row index is appended so that rows sharing the same description still get distinct
        ' keys, e.g. "Module Name_3".
        Return mainDGV.Rows(rowIndex).Cells(ColDescription).Value & "_" & rowIndex

    End Function
    ' Returns a datagridviewrow that is a copy of sourceRow (setting the values of the copy to the values of the original)
    Private Function CopyRowWithValues(ByVal sourceRow As DataGridViewRow) As DataGridViewRow

        ' The loop copies cell values by position, so the clone must have the same number of cells
        ' as the source.
        Dim newRow As DataGridViewRow = sourceRow.Clone
        For i As Integer = 0 To sourceRow.Cells.Count - 1
            newRow.Cells(i).Value = sourceRow.Cells(i).Value
        Next
        Return newRow

    End Function

    ' Sets default values in the cells of the given row
    Private Sub SetDefaultCellValues(ByRef row As DataGridViewRow)

        ' The defaults describe an enabled, valid, read-only String entry on node 3 with decimal
        ' format and empty write data.
        With row

            .Cells(ColEnable).Value = True
            .Cells(ColNode).Value = 3
            .Cells(ColDescription).Value = "Module Name"
            .Cells(ColIndex).Value = "0x1008"
            .Cells(ColSubindex).Value = "0x0"
            .Cells(ColType).Value = CanTypeToDisplayString(TCanType.STR)
            .Cells(ColByteOffset).Value = 0
            .Cells(ColAccess).Value = "RO"
            .Cells(ColFormat).Value = "Decimal"
            .Cells(ColReadSubmit).Value = "Read"
            .Cells(ColWriteSubmit).Value = NO_DATA_STRING
            .Cells(DGVColumns.Valid).Value = "True"
            .Cells(ColWriteData).Value = ""
            .Cells(ColReadAge).Value = 0
            .Cells(ColWriteAge).Value = 0
            .Cells(ColHeader).Value = False
            .Cells(ColHighlight).Value = False

        End With

        ' Validation runs after every default is set, so it checks the final values. row.Index is
        ' -1 until the row belongs to a grid.
        ValidateRow(row.Index)

    End Sub

    ''' <summary>
    ''' Both the in-memory path and the saved setting are updated, so the next dialog and the next
    ''' session start in the same folder.
    ''' </summary>
    Private Sub SetLastCOPPath(ByVal path As String)

        lastCOPFilePath = path

        My.Settings.COPFilePath = path

    End Sub

    Private Sub OpenConfigFile(ByVal append As Boolean)

        ' If not appending, confirm (when the grid has been edited) and clear the list
        If Not append Then
            ' Confirmation is asked only when the grid has been edited; otherwise it is cleared
            ' silently.
            If Me.gridHasBeenEdited Then
                If MsgBox("This will clear all items and then add items from the selected file. Use File/Append to append items from file without clearing." & vbNewLine & vbNewLine & "Clear entries and continue?", MsgBoxStyle.OkCancel, "Clear Entries?") <> MsgBoxResult.Ok Then
                    Exit Sub
                End If
            End If
            ' The grid is cleared before the file dialog appears, so cancelling the dialog still
            ' leaves it empty.
            mainDGV.Rows.Clear()
        End If

        Dim myFileDialog As New OpenFileDialog

        Try
            With myFileDialog
                .Title = "Open File"
                .Filter = "CANOpener files (*.cop)|*.cop|CANDataLogger files (*.cdl)|*.cdl|COPBrowser files (*.bro)|*.bro|QMAP files (*.qmap)|*.qmap"
                ' Falls back to "C:" when the remembered folder no longer exists.
                .InitialDirectory = IIf(Directory.Exists(lastCOPFilePath), lastCOPFilePath, "C:")

                If .ShowDialog = DialogResult.OK Then

                    Dim fileAndPath As String = .FileName

                    SetLastCOPPath(Path.GetDirectoryName(fileAndPath))

                    ' The format is chosen from the text after the last dot, ignoring case. Any
                    ' other extension loads nothing.
                    Select Case fileAndPath.Split("."c).Last.ToUpper
                        Case "COP"
                            OpenCANOpenerFile(fileAndPath)
                            ' Only a .cop file opened without appending becomes the save target;
                            ' appended files and other formats leave it unchanged.
                            If Not append Then SetSaveFile(fileAndPath)
                        Case "CDL"
                            OpenCDLFile(fileAndPath)
                        Case "BRO"
                            OpenBROFile(fileAndPath)
                        Case "QMAP"
                            OpenQMAPFile(fileAndPath)
                    End Select
                End If
            End With
        Finally
            ' The dialog is disposed even if a file loader throws.
            myFileDialog.Dispose()
        End Try

    End Sub

    Private Sub OpenCANOpenerFile(ByVal fileAndPath As String)

        openingCANOpenerFile = True ' so any status set in readfile function won't get bolded if boldStatus is on

        Dim theCOPFile As New CANOpenerFile

        ' The file object is filled from the current GUI values before ReadFile runs.
        CopyGUIValuesIntoFile(theCOPFile)

        Try
            theCOPFile.ReadFile(fileAndPath)
        Catch e As CANOpenerFileException
            ' After a read error the message is shown, and loading continues with whatever the
            ' file object holds.
            MsgBox(e.Message, MsgBoxStyle.Exclamation, "CANOpener Error")
        End Try

        SetLogFile(theCOPFile.LogFile)
        loggingFrm.tbLogFileTitle.Text = theCOPFile.LogTitle
        ' Log settings are applied to the logging form before any rows are added.
        loggingFrm.tbLogReadIntervalSec.Text = theCOPFile.LogRead_Interval_sec

        Dim skippedRows As Integer = 0
        For Each rowValues As Microsoft.VisualBasic.Collection In theCOPFile.DataRows
            ' A row that throws while being added is skipped, the remaining rows still load, and
            ' the user is told how many were skipped.
            Try
                AddRowWithValues(rowValues.Item(ColumnString(DGVColumns.Enabled)), rowValues.Item(ColumnString(DGVColumns.Node)), rowValues.Item(ColumnString(DGVColumns.Index)), rowValues.Item(ColumnString(DGVColumns.SubIndex)), rowValues.Item(ColumnString(DGVColumns.Description)), rowValues.Item(ColumnString(DGVColumns.Type)), rowValues.Item(ColumnString(DGVColumns.ByteOffset)), rowValues.Item(ColumnString(DGVColumns.ReadFormat)), rowValues.Item(ColumnString(DGVColumns.ReadData)), rowValues.Item(ColumnString(DGVColumns.ReadStatus)), rowValues.Item(ColumnString(DGVColumns.WriteData)), rowValues.Item(ColumnString(DGVColumns.WriteStatus)), rowValues.Item(ColumnString(DGVColumns.Access)), rowValues.Item(ColumnString(DGVColumns.isHeading)), rowValues.Item(ColumnString(DGVColumns.isHighlighted)), -1)
            Catch ex As Exception
                ' Any exception counts as one skipped row; the loop moves on to the next row.
                skippedRows += 1
            End Try
        Next
        If skippedRows > 0 Then MsgBox(skippedRows & " row(s) of " & fileAndPath & " could not be read and were skipped.", MsgBoxStyle.Exclamation, "CANOpener Error")

        ' Set PDO data from file
        BuildPDOList()

        ' The flag is cleared only after all rows and the PDO list are built, so none of their
        ' statuses are bolded.
        Me.openingCANOpenerFile = False
        Me.byteOffsetTipHasBeenDisplayed = True ' don't annoy the user with tip if they're opening a valid cop file

    End Sub

End Class
