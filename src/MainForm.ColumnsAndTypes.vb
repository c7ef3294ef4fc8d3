' Defines the form's grid column positions and the types that carry CAN read results. The enum
' fixes each column's position, the integer constants mirror those positions, and CANReadEventArgs
' pairs a grid row with a ReadResult holding a value and a status string.
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Because the parameter is EventArgs, a CANReadEventArgs instance can be passed through this
    ''' delegate.
    ''' </summary>
    Private Delegate Sub EventArgsDelegate(ByVal args As EventArgs)

    Private Class CANReadEventArgs
        Inherits EventArgs

        Public row As Integer
        Public result As ReadResult

        Public Sub New(ByVal inRow As Integer, ByVal inResult As ReadResult)
            row = inRow
            result = inResult
        End Sub

    End Class

    ''' <summary>
    ''' The value is typed Object, so it can hold any result type, with the status text kept
    ''' separately.
    ''' </summary>
    Friend Structure ReadResult
        Public value As Object
        Public status As String

    End Structure

    ''' <summary>
    ''' Members number from zero in declaration order, so Enabled is 0 and ReadData is 9. Inserting
    ''' a member shifts every later position.
    ''' </summary>
    Friend Enum DGVColumns
        Enabled
        Node
        Description
        Index
        SubIndex
        Type
        ByteOffset
        Access
        ReadFormat
        ReadData
        ReadStatus
        ReadButton
        WriteData
        WriteButton
        WriteStatus
        Valid
        ReadAge
        WriteAge
        isHeading
        isHighlighted
    End Enum

    ''' <summary>
    ''' These copy the enum values as Integer column positions. For example, ColReadData equals 9.
    ''' </summary>
    Private Const ColEnable As Integer = DGVColumns.Enabled
    Private Const ColNode As Integer = DGVColumns.Node
    Private Const ColDescription As Integer = DGVColumns.Description
    Private Const ColIndex As Integer = DGVColumns.Index
    Private Const ColSubindex As Integer = DGVColumns.SubIndex
    Private Const ColType As Integer = DGVColumns.Type
    Private Const ColByteOffset As Integer = DGVColumns.ByteOffset
    Private Const ColAccess As Integer = DGVColumns.Access
    Private Const ColFormat As Integer = DGVColumns.ReadFormat
    Private Const ColReadData As Integer = DGVColumns.ReadData
    Private Const ColReadStatus As Integer = DGVColumns.ReadStatus
    Private Const ColReadSubmit As Integer = DGVColumns.ReadButton
    Private Const ColWriteData As Integer = DGVColumns.WriteData
    Private Const ColWriteSubmit As Integer = DGVColumns.WriteButton
    Private Const ColWriteStatus As Integer = DGVColumns.WriteStatus
    Private Const ColReadAge As Integer = DGVColumns.ReadAge
    Private Const ColWriteAge As Integer = DGVColumns.WriteAge
    Private Const ColHeader As Integer = DGVColumns.isHeading
    Private Const ColHighlight As Integer = DGVColumns.isHighlighted


End Class
