''' <summary>
''' The Model 6000 (PPMS) controller, reached through the late-bound MultiVu object that
''' Utils.MultiVu(False) returns. One instance for the whole program (Instance()). Enabled is True
''' only when a MultiVu object came back; any failure while asking for it leaves Enabled False
''' (on Mono, Utils.MultiVu throws, so the program runs without PPMS rows).
''' </summary>
Friend Class Model6000

    Private Shared singleInstance As Model6000 = Nothing
    Private Shared ReadOnly instanceLock As New Object

    ''' <summary>
    ''' The MultiVu object, or Nothing when no MultiVu could be reached.
    ''' </summary>
    Private multiVuObject As Object = Nothing

    Private Sub New()
        Try
            multiVuObject = Utils.MultiVu(False)
        Catch ex As Exception
            multiVuObject = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Creates the instance on the first call (which asks for MultiVu once) and returns the same
    ''' instance afterwards.
    ''' </summary>
    Public Shared Function Instance() As Model6000
        SyncLock instanceLock
            If singleInstance Is Nothing Then
                singleInstance = New Model6000()
            End If
            Return singleInstance
        End SyncLock
    End Function

    ''' <summary>
    ''' True when a MultiVu object was obtained when the instance was made.
    ''' </summary>
    Public ReadOnly Property Enabled() As Boolean
        Get
            Return multiVuObject IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Reads one PPMS item through MultiVu's GetPPMSItem(item, value, status). Raises
    ''' Model6000Exception when not connected, when the call fails, or when the status is not 0.
    ''' </summary>
    Public Function GetOne(ByVal item As Byte) As String
        If Not Enabled Then
            Throw New Model6000Exception("Model 6000 not connected.")
        End If

        Dim value As Object = Nothing
        Dim status As Object = Nothing
        Dim statusCode As Integer

        Try
            ' Late-bound call (Option Strict Off); value and status come back through ByRef.
            multiVuObject.GetPPMSItem(item, value, status)
            statusCode = CInt(status)
        Catch ex As Exception
            Throw New Model6000Exception(ex.Message)
        End Try

        If statusCode <> 0 Then
            Throw New Model6000Exception("Model 6000 item " & item & " read failed (status " & status & ").")
        End If

        Return CStr(value)
    End Function

End Class

''' <summary>
''' Raised by Model6000 when an item can't be read; its message is shown as the row's status.
''' </summary>
Friend Class Model6000Exception
    Inherits ApplicationException

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

End Class
