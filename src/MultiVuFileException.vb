''' <summary>
''' Carries a caller-supplied message as an ApplicationException-derived error usable only inside
''' its assembly.
''' </summary>
Friend Class MultiVuFileException
    Inherits ApplicationException
    Public Sub New(ByVal messageValue As String)
        MyBase.New(messageValue)
    End Sub
End Class
