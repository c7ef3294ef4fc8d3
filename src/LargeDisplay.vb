''' <summary>
''' Shows one SDO's value in a large font and reads it again every second. A new form is made for
''' every use (MainForm's Large Display command), so closing it closes it for good.
''' </summary>
Friend Class LargeDisplay

    Private can As RenriRia = RenriRia.Instance(False)

    Private sdoNode As Byte
    Private sdoIndex As UShort
    Private sdoSubIndex As Byte
    Private sdoType As TCanType
    Private sdoByteOffset As Byte

    Public Sub New(ByVal title As String, ByVal node As Byte, ByVal index As UShort, ByVal subIndex As Byte, ByVal type As TCanType, ByVal byteOffset As Byte)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        sdoNode = node
        sdoIndex = index
        sdoSubIndex = subIndex
        sdoType = type
        sdoByteOffset = byteOffset

        lblTitle.Text = title
        Me.Text = title
    End Sub

    Private Sub LargeDisplay_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ReadAndShowValue()
        timerForRead.Start()
    End Sub

    Private Sub LargeDisplay_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        timerForRead.Stop()
    End Sub

    Private Sub timerForRead_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timerForRead.Tick
        ReadAndShowValue()
    End Sub

    ''' <summary>
    ''' One read of the SDO; a byte array is shown as hex ("0x0A1B"), any other value with CStr. A
    ''' failed read shows the error text in place of the value.
    ''' </summary>
    Private Sub ReadAndShowValue()
        Try
            Dim value As Object = can.ReadSDO(sdoNode, sdoIndex, sdoSubIndex, sdoType, sdoByteOffset)
            If TypeOf value Is Byte() Then
                lblValue.Text = "0x" & BitConverter.ToString(DirectCast(value, Byte())).Replace("-", "")
            Else
                lblValue.Text = CStr(value)
            End If
        Catch ex As CANException
            lblValue.Text = ex.Message
        End Try
    End Sub

End Class
