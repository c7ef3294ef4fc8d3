Imports System.IO
Imports System.Text

''' <summary>
''' A .cop file: the log settings and the grid rows, as plain text. The first line names the
''' format; then one "Key=value" line for each log setting, a "Columns=" line with the saved
''' column names, and a "Row=" line for each grid row. The fields of the last two are separated by
''' tabs; in row fields a backslash, tab, CR and LF are written \\, \t, \r and \n, and an empty cell
''' (Nothing) is written \N.
''' </summary>
Friend Class CANOpenerFile

    Private Const FILE_SIGNATURE As String = "CANOpener file"

    Public LogFile As String = ""
    Public LogTitle As String = ""
    Public LogRead_Interval_sec As String = ""
    Public DataColumnList As New List(Of String)
    ''' <summary>
    ''' One Collection for each row, keyed by the names in DataColumnList.
    ''' </summary>
    Public DataRows As New List(Of Collection)

    Public Sub ReadFile(ByVal fileAndPath As String)
        Dim lines() As String
        Try
            lines = File.ReadAllLines(fileAndPath)
        Catch ex As Exception
            Throw New CANOpenerFileException("Error reading file " & fileAndPath & ": " & ex.Message)
        End Try
        If lines.Length = 0 OrElse lines(0) <> FILE_SIGNATURE Then
            Throw New CANOpenerFileException("File " & fileAndPath & " is not a CANOpener file.")
        End If

        For lineNumber As Integer = 1 To lines.Length - 1
            Dim line As String = lines(lineNumber)
            Dim separator As Integer = line.IndexOf("="c)
            If separator < 0 Then Continue For
            Dim value As String = line.Substring(separator + 1)
            Select Case line.Substring(0, separator)
                Case "LogFile"
                    LogFile = value
                Case "LogTitle"
                    LogTitle = value
                Case "LogRead_Interval_sec"
                    LogRead_Interval_sec = value
                Case "Columns"
                    DataColumnList = New List(Of String)(value.Split(ControlChars.Tab))
                Case "Row"
                    Dim fields() As String = value.Split(ControlChars.Tab)
                    If fields.Length <> DataColumnList.Count Then
                        Throw New CANOpenerFileException("Error reading file " & fileAndPath & ": line " & (lineNumber + 1) & " does not have one value for each column.")
                    End If
                    Dim row As New Collection
                    For i As Integer = 0 To fields.Length - 1
                        row.Add(UnescapeField(fields(i)), DataColumnList(i))
                    Next
                    DataRows.Add(row)
            End Select
        Next
    End Sub

    Public Sub WriteFile(ByVal fileAndPath As String)
        Dim text As New StringBuilder
        text.AppendLine(FILE_SIGNATURE)
        text.AppendLine("LogFile=" & LogFile)
        text.AppendLine("LogTitle=" & LogTitle)
        text.AppendLine("LogRead_Interval_sec=" & LogRead_Interval_sec)
        text.AppendLine("Columns=" & String.Join(ControlChars.Tab, DataColumnList))
        For Each row As Collection In DataRows
            Dim fields As New List(Of String)
            For Each columnName As String In DataColumnList
                fields.Add(EscapeField(row(columnName)))
            Next
            text.AppendLine("Row=" & String.Join(ControlChars.Tab, fields))
        Next
        Try
            File.WriteAllText(fileAndPath, text.ToString)
        Catch ex As Exception
            Throw New CANOpenerFileException("Error writing file " & fileAndPath & ": " & ex.Message)
        End Try
    End Sub

    Private Shared Function EscapeField(ByVal value As Object) As String
        If value Is Nothing Then Return "\N"
        Return CStr(value).Replace("\", "\\").Replace(ControlChars.Tab, "\t").Replace(ControlChars.Cr, "\r").Replace(ControlChars.Lf, "\n")
    End Function

    Private Shared Function UnescapeField(ByVal field As String) As String
        If field = "\N" Then Return Nothing
        Dim value As New StringBuilder
        Dim i As Integer = 0
        While i < field.Length
            If field(i) = "\"c AndAlso i + 1 < field.Length Then
                i += 1
                Select Case field(i)
                    Case "t"c : value.Append(ControlChars.Tab)
                    Case "r"c : value.Append(ControlChars.Cr)
                    Case "n"c : value.Append(ControlChars.Lf)
                    Case Else : value.Append(field(i))
                End Select
            Else
                value.Append(field(i))
            End If
            i += 1
        End While
        Return value.ToString
    End Function

End Class

''' <summary>
''' Raised when a .cop file can't be read or written; MainForm shows its message.
''' </summary>
Friend Class CANOpenerFileException
    Inherits ApplicationException

    Public Sub New(ByVal messageValue As String)
        MyBase.New(messageValue)
    End Sub

End Class
