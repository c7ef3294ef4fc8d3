' Declares the native cancomm.dll timestamp function, which returns a Double, so managed code can
' call it.
Imports System.Runtime.InteropServices

Friend Class CANCOMM_TIMESTAMP
    <DllImport("cancomm.dll", CharSet:=CharSet.Auto, SetLastError:=True)> Public Shared Function QD_TimeStamp() As Double
    End Function

End Class
