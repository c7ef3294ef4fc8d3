Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports Microsoft.VisualBasic.FileIO

<Flags()> Enum TStartupAxisType
  mvStartupAxisNone = 0
  mvStartupAxisX = 1
  mvStartupAxisY1 = 2
  mvStartupAxisY2 = 4
  mvStartupAxisY3 = 8
  mvStartupAxisY4 = 16
End Enum

Enum TScaleType
  mvLinearScale = 0
  mvLogScale = 1
End Enum

Enum TTimeUnits
  mvSeconds = 0
  mvMinutes = 1
End Enum

Enum TTimeMode
  mvRelative = 0
  mvAbsolute = 1
End Enum

''' <summary>A class to write in MultiVu's .dat file format.</summary>
Class MultiVuDataFile : Implements IDisposable

  ''' <summary>One column of the file: its label, position and the value waiting to be written.</summary>
  Private Class DataColumn
    Public Label As String
    Public index As Integer
    Public StartupAxis As TStartupAxisType
    Public ScaleType As TScaleType
    Public Persistent As Boolean
    Public FieldGroup As String
    Public IsFresh As Boolean
    Public Value As Object
  End Class

  Dim ColumnList As Collection
  Dim FNS As String
  Dim FS As FileStream
  Dim HaveWrittenHeader As Boolean
  Dim UTF8Enc As New UTF8Encoding

  Public Const CommentColHeader As String = "Comment"
  Public Const TimeColHeader As String = "Time Stamp (sec)"

  ''' <summary>
  ''' The number is the text after ": " in the revision keyword, with spaces and dollar signs
  ''' trimmed. It is written into the BYAPP header line.
  ''' </summary>
  Public ReadOnly Property Version() As Long
    Get
      Return CLng(Split("$Rev: 62010 $", ": ")(1).Trim(" ", "$"))
    End Get
  End Property

  ''' <summary>
  ''' Comment and Time are always the first two columns, with indexes 1 and 2.
  ''' </summary>
  Public Sub New()
    HaveWrittenHeader = False
    ColumnList = New Collection
    AddColumn(CommentColHeader, TStartupAxisType.mvStartupAxisNone, TScaleType.mvLinearScale, False)
    AddColumn(TimeColHeader, TStartupAxisType.mvStartupAxisX, TScaleType.mvLinearScale, False)
  End Sub

  Function GetCommentCol() As String
    Return CommentColHeader
  End Function

  Function GetTimeCol() As String
    Return TimeColHeader
  End Function

  Private Function CreateFile(ByVal FileName As String) As Boolean

    Dim directoryName As String = ""
    Try
      directoryName = Path.GetDirectoryName(Path.GetFullPath(FileName))
      ' Path.GetDirectoryName returns Nothing when the path is a root directory, which cannot be
      ' a file.
      If directoryName Is Nothing Then
        Throw New MultiVuFileException("Invalid file path: " + FileName + ". Please use a valid path.")
      End If
    Catch ex As Exception
      Dim folders = FileName.Substring(0, FileName.LastIndexOf("\"))
      If folders.IndexOfAny(Path.GetInvalidPathChars()) <> -1 Then
        Throw New MultiVuFileException(
          String.Format("File path ({0}) contains illegal characters ({1}).", folders,
                        String.Join(" ", (From invalidChar In folders.ToCharArray()
                                          Where Path.GetInvalidPathChars().Contains(invalidChar)
                                          Select CStr(invalidChar)).Distinct().ToArray())))
      End If
      Dim filenameOnly = FileName.Substring(FileName.LastIndexOf("\") + 1)
      If filenameOnly.IndexOfAny(Path.GetInvalidFileNameChars()) <> -1 Then
        Throw New MultiVuFileException(
          String.Format("File name ({0}) contains illegal characters ({1}).", filenameOnly,
                        String.Join(" ", (From invalidChar In filenameOnly.ToCharArray()
                                          Where Path.GetInvalidFileNameChars().Contains(invalidChar)
                                          Select CStr(invalidChar)).Distinct().ToArray())))
      End If
      ' Every other failure in the block above, including the root-path case, is rethrown as a
      ' MultiVuFileException carrying the original message.
      Throw New MultiVuFileException(ex.Message)
    End Try

    Try
      ' CreateDirectory does nothing if the directory already exists.
      Directory.CreateDirectory(directoryName)
    Catch ex As Exception
      Throw New MultiVuFileException("Failed to create directory " & directoryName & _
      ". Verify that you have permission to create this directory.")
    End Try

    FNS = FileName

    OpenFile()
    ' An existing but empty file also counts as new and gets a header. Any non-empty file is
    ' treated as one to append to.
    CreateFile = (FS.Length = 0) ' It's a new file if we opened an empty file
    CloseFile()

  End Function

  Private Sub OpenFile()
    Dim Tries As Integer = 10
    Do Until Tries <= 0
      Try
        ' FileShare.Read lets the viewer read the file while it is open here. A failed open is
        ' retried up to 10 times, 100 ms apart, so about one second in all.
        FS = New FileStream(FNS, FileMode.OpenOrCreate, FileAccess.Write, FileShare.Read)
        Exit Do
      Catch ex As Exception
        Tries -= 1
        If FS IsNot Nothing Then FS.Close()
        Threading.Thread.Sleep(100)
      End Try
    Loop
    ' Tries reaches 0 only when every attempt failed, because a successful open leaves the loop
    ' before decrementing.
    If Tries = 0 Then
      Throw New MultiVuFileException("Failed to open MultiVu data file after multiple tries. Verify that you have permission to write to " & FNS & ".")
    End If
  End Sub

  Private Sub CloseFile()
    FS.Close()
  End Sub

  Private Sub QuickWrite(ByVal LineS As String)
    ' OpenOrCreate leaves the position at 0, so without this seek every write would overwrite
    ' the start of an existing file instead of appending.
    FS.Seek(0, SeekOrigin.End)
    FS.Write(UTF8Enc.GetBytes(LineS), 0, UTF8Enc.GetByteCount(LineS))
    ' Each line is terminated with CR LF.
    FS.Write(UTF8Enc.GetBytes(vbCrLf), 0, UTF8Enc.GetByteCount(vbCrLf))
  End Sub

  Public Shared Sub OpenAFileInMultiVu(ByVal FileName As String)
    Dim MultiVuObj = Utils.MultiVu(True)
    If Not IsNothing(MultiVuObj) Then
      CallByName(MultiVuObj, "DisplayGraph", CallType.Method, 0, FileName)
      Runtime.InteropServices.Marshal.ReleaseComObject(MultiVuObj) : MultiVuObj = Nothing
    End If
  End Sub

  Public Sub OpenInMultiVu()
    OpenAFileInMultiVu(FNS)
  End Sub

  Public Sub ShowInExplorer()
    ' "/select," makes Explorer open the containing folder with this file highlighted.
    Process.Start("explorer.exe", String.Format("/select, {0}", FNS))
  End Sub

  Public Function FileName() As String
    Return FNS
  End Function

  Friend Enum LabelResult
    Success = 0
    Blank = 1
    OnlySpaces = 2
    ContainsQuotes = 3
  End Enum

  Public Shared Function TestLabel(ByVal Label As String) As LabelResult
    If String.IsNullOrEmpty(Label) Then Return LabelResult.Blank
    ' Rejects labels made only of spaces. Tabs and other whitespace are not matched here.
    If Regex.Match(Label, "^ +$").Success Then Return LabelResult.OnlySpaces
    ' Labels are written inside double quotes in the header row, so an embedded quote would
    ' break the CSV parsing on read-back.
    If Label.Contains("""") Then Return LabelResult.ContainsQuotes
    Return LabelResult.Success
  End Function

  ''' <summary>Adds a column with the specified label.</summary>
  Sub AddColumn(ByVal Key As String, ByVal Label As String,
                Optional ByVal StartupAxis As TStartupAxisType = TStartupAxisType.mvStartupAxisNone,
                Optional ByVal ScaleType As TScaleType = TScaleType.mvLinearScale,
                Optional ByVal Persistent As Boolean = False,
                Optional ByVal FieldGroup As String = "")
    Dim result = TestLabel(Label)
    If result <> LabelResult.Success Then
      Throw New MultiVuFileException("Error in column label: " & result.ToString)
    End If
    ' Columns cannot change once the header is written, because every row must match the
    ' header's column count and order.
    If HaveWrittenHeader Then
      Throw New MultiVuFileException(String.Format("Not adding column '{0}' because the file header has already been written to file '{1}'.", Label, FNS))
    End If
    ' Adding a key that already exists replaces that column rather than adding a duplicate.
    If ColumnList.Contains(Key) Then
      ColumnList.Remove(Key)
    End If
    ' StartupAxis is a bit set. Setting X here clears X on every other column but keeps their
    ' other bits, such as Y axes.
    If StartupAxis And TStartupAxisType.mvStartupAxisX Then
      ' only 1 column should have a startup axis X
      For Each xAxisCol In From eachCol As DataColumn In ColumnList
                           Where eachCol.StartupAxis And TStartupAxisType.mvStartupAxisX
                           Select eachCol
        xAxisCol.StartupAxis = xAxisCol.StartupAxis And (Not TStartupAxisType.mvStartupAxisX)
      Next
    End If

    Dim NewColumn As New DataColumn
    NewColumn.Label = Label
    ' Comment and Time are pinned to indexes 1 and 2 to match the DATATYPE lines in the header.
    ' Any other column gets the highest index plus one, so with 1, 2 and 3 present the next is
    ' 4. Re-adding an existing key therefore moves that column to the end.
    Select Case Label
      Case CommentColHeader : NewColumn.index = 1
      Case TimeColHeader : NewColumn.index = 2
      Case Else : NewColumn.index = (From col In ColumnList Select col.index).Max() + 1
    End Select
    NewColumn.StartupAxis = StartupAxis
    NewColumn.ScaleType = ScaleType
    NewColumn.Persistent = Persistent
    NewColumn.FieldGroup = FieldGroup
    NewColumn.IsFresh = False
    NewColumn.Value = Nothing
    ColumnList.Add(NewColumn, Key)
  End Sub

  ''' <summary>Adds a column with the specified label.</summary>
  Sub AddColumn(ByVal Label As String,
                Optional ByVal StartupAxis As TStartupAxisType = TStartupAxisType.mvStartupAxisNone,
                Optional ByVal ScaleType As TScaleType = TScaleType.mvLinearScale,
                Optional ByVal Persistent As Boolean = False,
                Optional ByVal FieldGroup As String = "")
    AddColumn(Label, Label, StartupAxis, ScaleType, Persistent, FieldGroup)
  End Sub

  ''' <summary>Add multiple columns to the file.</summary>
  Public Sub AddMultipleColumns(ByVal ParamArray ColumnNames() As Object)
    Dim ColumnName As String
    For Each ColumnName In ColumnNames
      AddColumn(ColumnName)
    Next
  End Sub

  ''' <summary>Creates a file of the given name and writes the column headers.</summary>
  ''' <param name="FileName">The file to create</param>
  ''' <param name="Title">The title that MultiVu will show in the graph window</param>
  ''' <param name="TimeUnits">Whether the time data will be shown in seconds or minutes</param>
  ''' <param name="TimeMode">What MultiVu should add to the time data, if anything</param>
  Sub CreateFileAndWriteHeader(ByVal FileName As String, ByVal Title As String,
              Optional ByVal timeUnits As TTimeUnits = TTimeUnits.mvSeconds,
              Optional ByVal timeMode As TTimeMode = TTimeMode.mvRelative)
    ' For a non-empty file, the first line after "[Data]" is taken as its header row and checked
    ' against ColumnList. Nothing is written to the file here.
    If CreateFile(FileName) = False Then
      ' The file already exists, so don't overwrite it. Instead check its headers and make sure they match.
      ' Pick up where it left off in the file.
      Dim tempLine As String = Nothing

      Dim dataStart As Boolean = True
      For Each eachLine As String In IO.File.ReadAllLines(FileName)
        If dataStart Then
          dataStart = Not eachLine.Equals("[Data]")
        Else
          tempLine = eachLine
          Exit For
        End If
      Next

      ' compare column headers in the exist file with what we have
      If Not IsNothing(tempLine) Then
        Dim existingHeaders() As String = parseCSVLine(tempLine)
        ' Appending requires exactly as many columns as the existing header row.
        If ColumnList.Count <> existingHeaders.Count Then
          Throw New MultiVuFileException(String.Format("Failed to append to existing file '{0}' - mismatch in number of columns.", FileName))
        End If

        ' compare each header
        Dim newCol As DataColumn
        ' Labels are compared by position, walking ColumnList in its own order and matching it
        ' against the file's header fields left to right.
        For i As Integer = 1 To ColumnList.Count
          newCol = DirectCast(ColumnList.Item(i), DataColumn)
          If newCol.Label <> existingHeaders(i - 1) Then
            Throw New MultiVuFileException(String.Format("Failed to append to existing file '{0}' - mismatch in column titles:{1} New title: ""{2}"" {3} Existing title: ""{4}""", FileName, vbCrLf, newCol.Label, vbCrLf, existingHeaders(i - 1)))
          End If
        Next

        HaveWrittenHeader = True
        Return
      End If

      ' This point is reached only when the file is non-empty but has no line after "[Data]".
      ' The file is left untouched and only the flag is set.
      HaveWrittenHeader = True
      Return
    End If

    HaveWrittenHeader = True

    OpenFile()

    QuickWrite("[Header]")
    QuickWrite("; Copyright 1997-2011, PelroZo, Inc. All rights reserved.")
    QuickWrite(String.Format(Globalization.CultureInfo.InvariantCulture, "FILEOPENTIME, {0}, {1}", Utils.GetTimestamp(), DateTime.Now.ToString("M/d/yyyy, h:mm:ss tt", Globalization.CultureInfo.InvariantCulture)))
    QuickWrite(String.Format("BYAPP, MultiVuDataFile VB.NET class (Rev {0})", Version))
    QuickWrite(String.Format("TITLE, {0}", Title))
    QuickWrite("DATATYPE, COMMENT,1")
    QuickWrite("DATATYPE, TIME,2")
    QuickWrite(String.Format("TIMEMODE, {0}, {1}", If(timeUnits = TTimeUnits.mvMinutes, "MINUTES", "SECONDS"), IIf(timeMode = TTimeMode.mvAbsolute, "ABSOLUTE", "RELATIVE")))

    Dim FieldGroups As New List(Of String)
    For Each col As DataColumn In ColumnList
      If col.FieldGroup <> "" And Not (FieldGroups.Contains(col.FieldGroup)) Then FieldGroups.Add(col.FieldGroup)
    Next

    For Each eachFieldGroup In FieldGroups
      Dim ColsInGroup As New List(Of String)
      ' Each group lists its own columns plus every ungrouped column, including Comment and
      ' Time. For example, group "A" holding column 3 writes "FIELDGROUP, A, 1, 2, 3".
      For Each groupCol As DataColumn In From col As DataColumn In ColumnList Where col.FieldGroup = eachFieldGroup Or col.FieldGroup = "" Select col
        ColsInGroup.Add(groupCol.index)
      Next
      QuickWrite(String.Join(", ", New String() {"FIELDGROUP", eachFieldGroup, String.Join(", ", ColsInGroup.ToArray())}))
    Next

    QuickWrite("STARTUPGROUP, All")

    ' Only the lowest-index X column is written. AddColumn already keeps the X flag on at most
    ' one column.
    For Each StartupX As DataColumn In From eachCol As DataColumn In ColumnList Where eachCol.StartupAxis And TStartupAxisType.mvStartupAxisX Order By eachCol.index Select eachCol
      ' should only be one of these anyway
      QuickWrite(String.Format("STARTUPAXIS, X, {0}, {1}, AUTO", StartupX.index, ScaleTypeString(StartupX.ScaleType)))
      Exit For
    Next

    Dim AxisCount As Integer = 0
    ' Selects columns with any bit above the X flag. Bit positions 1 to 4 map to Y1 to Y4, so a
    ' value with bit 2 set (4) writes a Y2 line. No more than four Y lines are written across
    ' all columns.
    For Each StartupY As DataColumn In From eachCol As DataColumn In ColumnList Where eachCol.StartupAxis > TStartupAxisType.mvStartupAxisX Order By eachCol.index Select eachCol
      For Bit As Integer = 1 To 4
        If StartupY.StartupAxis And 1 << Bit Then
          AxisCount += 1
          QuickWrite(String.Format("STARTUPAXIS, Y{0}, {1}, {2}, AUTO", Bit, StartupY.index, ScaleTypeString(StartupY.ScaleType)))
          If AxisCount >= 4 Then Exit For
        End If
      Next
      If AxisCount >= 4 Then Exit For
    Next

    QuickWrite("[Data]")
    Dim Headers As New List(Of String)
    ' The header labels are quoted and ordered by index, which is the same order WriteData uses
    ' for data fields.
    For Each Header As String In From eachCol As DataColumn In ColumnList Order By eachCol.index Select eachCol.Label
      Headers.Add(ControlChars.Quote & Header & ControlChars.Quote)
    Next
    QuickWrite(String.Join(",", Headers.ToArray()))

    CloseFile()
  End Sub

  Private Function ScaleTypeString(ByVal ScaleType As TScaleType) As String
    ScaleTypeString = "LINEAR"
    If ScaleType = TScaleType.mvLogScale Then ScaleTypeString = "LOG"
  End Function

  ''' <summary>Sets the value for the given column. The ColumnLabel should have been added by passing it to AddColumn() previously.</summary>
  Public Sub SetValue(ByVal columnKey As String, ByVal Value As Object)
    Dim thisCol As DataColumn
    Try
      thisCol = ColumnList.Item(columnKey)
    Catch ex As Exception
      Throw New MultiVuFileException(String.Format("Error writing value '{0}' to column '{1}'. Column not found.", Value, columnKey))
    End Try
    ' The Comment column is always stored as text. In all text values, commas become semicolons,
    ' so "a,b" is stored as "a;b".
    If columnKey = CommentColHeader Or TypeOf Value Is String Then
      ' The StreamWriter class will happily output any number of commas within each value.
      ' However, we're outputting a CSV file, so any comma would disturb the proper formatting.
      ' By removing commas from the string, we protect the format but still preserve whole text values.
      Value = CStr(Value).Replace(",", ";")
    End If
    If TypeOf Value Is Single Then
      ' "R" is a round-trip format, so parsing the written text gives back the same Single or
      ' Double. The invariant culture keeps the decimal point a point, never a comma.
      thisCol.Value = CType(Value, Single).ToString("R", Globalization.CultureInfo.InvariantCulture)
    ElseIf TypeOf Value Is Double Then
      thisCol.Value = CType(Value, Double).ToString("R", Globalization.CultureInfo.InvariantCulture)
    Else
      thisCol.Value = Value
    End If
    ' A fresh value is written on the next row only. After that it is blank unless the column is
    ' Persistent.
    thisCol.IsFresh = True
  End Sub

  ''' <summary>Gets the value for the given label.</summary>
  Public Function GetValue(ByVal columnKey As String) As Object
    Dim thisCol As DataColumn
    Try
      thisCol = ColumnList.Item(columnKey)
    Catch ex As Exception
      GetValue = Nothing
      Throw New MultiVuFileException(String.Format("Error getting value from column '{0}'. Column not found.", columnKey))
    End Try
    GetValue = thisCol.Value
  End Function

  ''' <summary>Gets the status of whether this value is fresh</summary>
  Public Function GetFreshStatus(ByVal columnlabel As String) As Object
    Dim thisCol As DataColumn
    Try
      thisCol = ColumnList.Item(columnlabel)
    Catch ex As Exception
      GetFreshStatus = False
      Throw New MultiVuFileException(String.Format("Error getting value from column '{0}'. Column not found.", columnlabel))
    End Try
    GetFreshStatus = thisCol.IsFresh
  End Function

  Public Sub SetFreshStatus(ByVal key As String, ByVal status As Boolean)
    Try
      DirectCast(ColumnList.Item(key), DataColumn).IsFresh = status
    Catch ex As Exception
      Throw New MultiVuFileException(String.Format("Error setting value for column '{0}'. Column not found.", key))
    End Try
  End Sub

  Public Sub WriteData(Optional ByVal GetTimeNow As Boolean = True)

    ' Serializes the timestamp, the row write and the freshness reset, so two WriteData calls
    ' cannot mix their rows.
    SyncLock Me

      If GetTimeNow Then
        SetValue(TimeColHeader, Utils.GetTimestamp())
      End If

      ' We deliberately do this long silly query here because .NET 4 doesn't seem
      ' to handle the null values existing in the column via LINQ
      Dim Line() As String =
        (From eachCol In ColumnList
         Select eachCol,
                Value = If(Not IsNothing(eachCol.Value) And
                           (eachCol.Persistent Or eachCol.IsFresh),
                           CStr(eachCol.Value), "")
         Order By eachCol.index
         Select Value).ToArray()

      ' The file is opened and closed for each row, so the stream is not held between writes and
      ' each row reaches the file before the next.
      OpenFile()
      QuickWrite(String.Join(",", Line))
      CloseFile()

      ' Freshness is cleared only after the row is written, so the values just written will not
      ' repeat on the next row.
      For Each freshCol In From updatedColumn As DataColumn In ColumnList
                           Where updatedColumn.IsFresh
                           Select updatedColumn
        freshCol.IsFresh = False
      Next

    End SyncLock
  End Sub

  Public Sub WriteDataUsingArray(ByVal Array() As Object, Optional ByVal GetTimeNow As Boolean = True)
    ' Entries are key/value pairs. For example, {"Temp", 300, "Field", 1} has 4 entries and
    ' results in two SetValue calls.
    Dim NumElements As Integer = UBound(Array) - LBound(Array) + 1
    If NumElements Mod 2 <> 0 Then
      Throw New MultiVuFileException(String.Format("Error in WriteDataUsingArray(). Array() contains {0} entries. It should contain an even number of entries", NumElements))
    End If
    For i As Integer = LBound(Array) To UBound(Array) - 1 Step 2
      SetValue(Array(i), Array(i + 1))
    Next i
    WriteData(GetTimeNow)
  End Sub

  ''' <summary>
  ''' Parses a selected MultiVu data file to create a Collection object 
  ''' which contains a Collection of key-value pairs where: 
  '''     Key = the column header
  '''     Value = the data value
  ''' Each "row" of data in the file is contained in its own Collection.
  ''' </summary>
  ''' <param name="filePath">The file path of a MultiVu data file</param>
  ''' <returns>A Collection object with a Collection for each line in the file, containing the column headers as the Key while the values uses the data values.</returns>
  Public Shared Function parseMVuDataFile(ByVal filePath As String) As Collection
    ' Define the MultiVu data format. The data always begins right after the "[Data]" text.
    ' The next line contains the column headers. Every line after contains a data point for each column.

    ' Get file data.
    Dim mvuFile = File.ReadAllLines(filePath)
    ' This collection object will return back a Collection object
    ' for each line of data parsed from the data file. 
    Dim parsedCol As New Collection
    ' This Collection will contain a key-value pairing for each column header.
    ' Since the column headers will not change, we need to parse the headers
    ' but once. Upon getting each line of data, we'll add it to the Collection 
    ' object instead of to this Collection object.
    Dim mvuHeaders As String = Nothing

    ' Parsing the file. 
    Dim dataStart As Boolean = True
    ' Lines before "[Data]" are ignored. A file without a "[Data]" line returns an empty
    ' collection.
    For Each eachLine As String In mvuFile

      If dataStart Then
        ' The file contains a lot of information prior to the "[Data]" line. Since we
        ' don't want any of that information for the export, we need to skip over it.
        ' If dataStart = True, then we haven't encountered "[Data]" yet.
        dataStart = Not eachLine.Equals("[Data]")
      Else
        ' We've passed on the line identifying the start of data, so we're at the 
        ' proper position in the file for the export.
        If IsNothing(mvuHeaders) Then
          ' Since this is the first line of data we've encountered, pull it in 
          ' so we can get the columns before we start parsing the rest of the file.
          mvuHeaders = eachLine
        Else
          ' Each row is added without a key.
          parsedCol.Add(parseMVuDataFileLine(eachLine, mvuHeaders), Nothing)
        End If
      End If
    Next

    Return parsedCol
  End Function

  ''' <summary>
  ''' Each line of data will be parsed into a Collection of the extracted column data where:
  '''     Key = The column header
  '''     Value = The data value
  ''' </summary>
  ''' <param name="line">A string containing one full line of data from a MultiVu data file.</param>
  ''' <param name="columnHeaders">The MultiVu data file's column headers.</param>
  ''' <returns>A Collection of the extracted column data where Key = column header and Value =  data value.</returns>
  Private Shared Function parseMVuDataFileLine(ByVal line As String, ByVal columnHeaders As String) As Collection
    ' This function parses a single line of data from a MultiVu data file and returns a Collection
    ' containing all the data, with Nothing for each empty field.
    Dim columns() As String = parseCSVLine(columnHeaders)
    Dim data() As String = parseCSVLine(line)

    ' WriteData always writes one field per column, so rows written by this class match the
    ' header count.
    If data.Count <> columns.Count Then
      Throw New MultiVuFileException("Error in parseMVuDataFileLine(). Line contains a different number of values than the header.")
    End If

    ' Keys are the header labels, so a header with duplicate labels makes Collection.Add throw.
    Dim parsedCol As New Collection
    For i As Integer = LBound(data) To UBound(data)
      If data(i) = "" Then
        ' Empty fields are kept as a Nothing object
        parsedCol.Add(Nothing, columns(i))
      ElseIf IsNumeric(data(i)) Then
        ' Since MultiVu data files only have data that can be parsed either as Doubles or Strings,
        ' we convert any numeric fields to Doubles while any other data
        ' maintains its string value.
        parsedCol.Add(CDbl(data(i)), columns(i))
      Else
        parsedCol.Add(data(i), columns(i))
      End If
    Next

    Return parsedCol
  End Function

  ''' <summary>
  ''' Gets the MultiVu data file information as a String Array of the actual data found in a file.
  ''' </summary>
  ''' <param name="line">The line in the MultiVu data file that contains the desired information.</param>
  ''' <returns>A String Array containing all the information for a single column of data.</returns>
  Private Shared Function parseCSVLine(ByVal line As String) As String()
    ' This function will utilize the built-in limits of the TextFieldParser class to 
    ' extract the information we want from a single line of the MultiVu data file.
    Dim parseString As New FileIO.TextFieldParser(New StringReader(line))
    parseString.SetDelimiters(",")
    Try
      Return parseString.ReadFields
    Catch ex As FileIO.MalformedLineException
      Throw New MultiVuFileException("Malformed line in file. Unable to process: " & vbCrLf & line)
    End Try
  End Function

  Private disposedValue As Boolean = False        ' To detect redundant calls

  ' IDisposable
  Protected Overridable Sub Dispose(ByVal disposing As Boolean)
    ' FS is normally already closed after each write. Disposing it again here only covers a
    ' stream left open.
    If Not Me.disposedValue Then
      If disposing Then
        If Not IsNothing(FS) Then
          ' dispose managed state (managed objects).
          FS.Dispose()
        End If
      End If
    End If
    Me.disposedValue = True
  End Sub

  ' This code added by Visual Basic to correctly implement the disposable pattern.
  Public Sub Dispose() Implements IDisposable.Dispose
    ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
    Dispose(True)
    GC.SuppressFinalize(Me)
  End Sub

End Class
