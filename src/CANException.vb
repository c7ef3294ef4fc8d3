''' <summary>
''' Serializable application exception whose constructors store an integer CAN error code and,
''' optionally, a UInt32 SDO error code in Data under fixed keys.
''' </summary>
<System.Serializable()> _
Public Class CANException
    Inherits System.ApplicationException

    Sub New(ByVal messageValue As String)
        MyBase.New(messageValue)
    End Sub

    Sub New(ByVal messageValue As String, ByVal CANErr As Integer)
        MyBase.New(messageValue)
        ' Read back as Data("CANError") and cast to Integer; the SDO code is stored as UInt32.
        MyBase.Data.Add("CANError", CANErr)
    End Sub

    Sub New(ByVal messageValue As String, ByVal CANErr As Integer, ByVal SDOErr As UInt32)
        MyBase.New(messageValue)
        MyBase.Data.Add("CANError", CANErr)
        MyBase.Data.Add("SDOError", SDOErr)
    End Sub

End Class
