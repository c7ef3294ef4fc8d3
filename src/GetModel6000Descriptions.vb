Imports System.IO

''' <summary>
''' Utilities / Read Model 6000 Descriptions: the user picks files; every PPMS line in them
''' ("NNNx Description", the form OpenCDLFile reads in a .cdl file's PPMS section) becomes a PPMS
''' row in the owner's grid. The owner must be the MainForm (ShowDialog(Me)).
''' </summary>
Public Class GetModel6000Descriptions

    Private Sub btnChooseFiles_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChooseFiles.Click
        If ofdFiles.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
            ' Files chosen in several passes add up; a file already in the list is not added twice.
            For Each fileName As String In ofdFiles.FileNames
                If Not lbFiles.Items.Contains(fileName) Then
                    lbFiles.Items.Add(fileName)
                End If
            Next
        End If
    End Sub

    Private Sub btnAddToGrid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddToGrid.Click
        Dim mainFrm As MainForm = DirectCast(Owner, MainForm)

        ' Rows can't be added while the owner is logging to file.
        If Not mainFrm.TestGridEditingAllowedAndShowMessage() Then
            Exit Sub
        End If

        Dim rowsAdded As Integer = 0
        For Each fileName As String In lbFiles.Items
            Dim lines() As String
            Try
                lines = File.ReadAllLines(fileName)
            Catch ex As Exception
                MsgBox("Error reading file " & fileName, MsgBoxStyle.Exclamation, "CANOpener Error")
                Continue For
            End Try

            For Each line As String In lines
                Dim item As Integer
                Dim description As String = ""
                If TryParsePPMSLine(line, item, description) Then
                    mainFrm.AddRowWithValues(True, "", CStr(item), "", description, "String", 0, "Decimal", "", "", "", "", "PPMS", False, False, -1)
                    rowsAdded += 1
                End If
            Next
        Next

        MsgBox(rowsAdded & " row(s) added to the grid.", MsgBoxStyle.Information, "CANOpener")
    End Sub

    ''' <summary>
    ''' Parses one PPMS line as OpenCDLFile does: at least 4 characters, the 4th is "x", the 1st is
    ''' the channel digit, the 2nd and 3rd the number within the channel, and the description starts
    ''' at the 5th. The item is number + 32 * (channel - 1), e.g. "207xFoo" gives item 39, "Foo".
    ''' Returns False for a line that doesn't fit.
    ''' </summary>
    Private Shared Function TryParsePPMSLine(ByVal line As String, ByRef item As Integer, ByRef description As String) As Boolean
        If line.Length < 4 OrElse line.Substring(3, 1) <> "x" Then Return False
        Try
            Dim PPMSChannel As Byte = CByte(line.Substring(0, 1))
            item = CInt(line.Substring(1, 2)) + 32 * (PPMSChannel - 1)
        Catch ex As InvalidCastException
            Return False
        End Try
        description = line.Substring(4)
        Return True
    End Function

End Class
