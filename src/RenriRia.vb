Imports System.Text

''' <summary>
''' The CAN bus, reached through cancomm (see CANCOMM.vb). One object for the whole program, taken
''' with Instance. Where cancomm cannot be loaded, the board does not open, or simulation is forced,
''' IsSimulating is True and every bus call raises CANException.
''' </summary>
Friend Class RenriRia

    Private Shared _instance As RenriRia
    Private Shared ReadOnly _instanceLock As New Object

    Private Const SDO_NUMBER As Byte = 1
    Private Const RX_CAPACITY As Integer = 1024
    Private Const SIMULATION_MESSAGE As String = "No CAN board found; running in simulation mode."

    ''' <summary>
    ''' Board handle filled by QD_InitBoard.
    ''' </summary>
    Private _handle As UShort
    Private _isSimulating As Boolean

    ''' <summary>
    ''' Kept referenced here because the marshaller does not keep delegates handed to native code
    ''' alive.
    ''' </summary>
    Private _rxPDOCallback As COP_t_EventCallback
    Private _emergencyCallback As COP_t_EventCallback
    Private _netEventCallback As COP_t_EventCallback
    Private _syncCallback As COP_t_EventCallback

    ''' <summary>
    ''' How many times ReadSDO and WriteSDO try before raising the last failure (at least once).
    ''' </summary>
    Public numberOfAttempts As Integer = 1

    ''' <summary>
    ''' QD_TimeStamp counts seconds from this moment, in local time.
    ''' </summary>
    Public ReadOnly QD_TIME_ORIGIN As DateTime = New DateTime(2000, 1, 1, 0, 0, 0, DateTimeKind.Local)

#Region " Construction "

    ''' <summary>
    ''' The one RenriRia object. The first call opens the board; forceSimulationMode only matters
    ''' on that first call.
    ''' </summary>
    Public Shared Function Instance(Optional ByVal forceSimulationMode As Boolean = False) As RenriRia
        SyncLock _instanceLock
            If _instance Is Nothing Then _instance = New RenriRia(forceSimulationMode)
            Return _instance
        End SyncLock
    End Function

    Private Sub New(ByVal forceSimulationMode As Boolean)
        If forceSimulationMode Then
            _isSimulating = True
            Exit Sub
        End If
        Try
            Dim code As CANCOMMReturnCode = CType(CANCOMM.QD_InitBoard(_handle, 0, 0, 0, 0), CANCOMMReturnCode)
            If code = CANCOMMReturnCode.R_OK Then
                code = CType(CANCOMM.QD_InitInterface(_handle, CANCOMM.COP_k_BAUD_CIA, CANCOMM.COP_k_1000_KB), CANCOMMReturnCode)
            End If
            _isSimulating = (code <> CANCOMMReturnCode.R_OK)
        Catch ex As Exception
            ' DllNotFoundException, EntryPointNotFoundException, BadImageFormatException, ...
            _isSimulating = True
        End Try
    End Sub

    Public ReadOnly Property IsSimulating() As Boolean
        Get
            Return _isSimulating
        End Get
    End Property

#End Region

#Region " Time stamps "

    ''' <summary>
    ''' Seconds since QD_TIME_ORIGIN, from the driver, or from the clock when simulating.
    ''' </summary>
    Public Function ReadTimeStamp() As Double
        If _isSimulating Then Return (DateTime.Now - QD_TIME_ORIGIN).TotalSeconds
        Return CANCOMM.QD_TimeStamp()
    End Function

    Public Function DateTimeFromQDTimeStamp(ByVal seconds As Double) As DateTime
        Return QD_TIME_ORIGIN.AddSeconds(seconds)
    End Function

#End Region

#Region " SDO "

    ''' <summary>
    ''' Reads one object and returns its value as the type, taken at byteOffset of the received
    ''' bytes. Raises CANException on failure.
    ''' </summary>
    Public Function ReadSDO(ByVal node As Byte, ByVal index As UShort, ByVal subIndex As Byte, ByVal type As TCanType, ByVal byteOffset As Byte) As Object
        If _isSimulating Then Throw New CANException(SIMULATION_MESSAGE, CANCOMMReturnCode.R_NOT_INIT)

        Dim rx(RX_CAPACITY - 1) As Byte
        Dim cnf(7) As Byte
        Dim code As CANCOMMReturnCode = CANCOMMReturnCode.R_ERR
        For attempt As Integer = 1 To Math.Max(1, numberOfAttempts)
            Dim rxlen As UShort = RX_CAPACITY
            Array.Clear(cnf, 0, cnf.Length)
            code = CType(CANCOMM.QD_ReadSDO(_handle, node, SDO_NUMBER, index, subIndex, rxlen, rx, cnf), CANCOMMReturnCode)
            If code = CANCOMMReturnCode.R_OK Then
                Dim received(Math.Min(CInt(rxlen), RX_CAPACITY) - 1) As Byte
                Array.Copy(rx, received, received.Length)
                Return GetValueFromDomain(received, byteOffset, type, received.Length, False)
            End If
        Next
        RaiseSDOError(code, cnf)
        Return Nothing
    End Function

    ''' <summary>
    ''' Writes value to one object as the type's little-endian bytes (STR: its UTF-8 bytes; Bin: the
    ''' Byte() itself). Raises CANException on failure.
    ''' </summary>
    Public Sub WriteSDO(ByVal node As Byte, ByVal index As UShort, ByVal subIndex As Byte, ByVal value As Object, ByVal type As TCanType)
        If _isSimulating Then Throw New CANException(SIMULATION_MESSAGE, CANCOMMReturnCode.R_NOT_INIT)

        Dim tx As Byte()
        Select Case type
            Case TCanType.U8 : tx = New Byte() {CByte(value)}
            Case TCanType.S8 : tx = New Byte() {CByte(CInt(value) And &HFF)}
            ' U16 and U32 keep the low bits of a negative value (PDOToolsForm passes an Int16 COB-ID).
            Case TCanType.U16 : tx = BitConverter.GetBytes(CUShort(CInt(value) And &HFFFF))
            Case TCanType.U32 : tx = BitConverter.GetBytes(CUInt(CLng(value) And &HFFFFFFFFL))
            Case TCanType.U64 : tx = BitConverter.GetBytes(CULng(value))
            Case TCanType.S16 : tx = BitConverter.GetBytes(CShort(value))
            Case TCanType.S32 : tx = BitConverter.GetBytes(CInt(value))
            Case TCanType.S64 : tx = BitConverter.GetBytes(CLng(value))
            Case TCanType.F32 : tx = BitConverter.GetBytes(CSng(value))
            Case TCanType.F64 : tx = BitConverter.GetBytes(CDbl(value))
            Case TCanType.STR : tx = Encoding.UTF8.GetBytes(CStr(value))
            Case Else : tx = CType(value, Byte())
        End Select
        If tx Is Nothing Then tx = New Byte() {}

        Dim cnf(7) As Byte
        Dim code As CANCOMMReturnCode = CANCOMMReturnCode.R_ERR
        For attempt As Integer = 1 To Math.Max(1, numberOfAttempts)
            Array.Clear(cnf, 0, cnf.Length)
            code = CType(CANCOMM.QD_WriteSDO(_handle, node, SDO_NUMBER, index, subIndex, CUShort(tx.Length), tx, cnf), CANCOMMReturnCode)
            If code = CANCOMMReturnCode.R_OK Then Exit Sub
        Next
        RaiseSDOError(code, cnf)
    End Sub

    ''' <summary>
    ''' Raises the CANException for a failed SDO transfer: for R_ABORT with the abort code from the
    ''' first four bytes of cnf as Data("SDOError").
    ''' </summary>
    Private Sub RaiseSDOError(ByVal code As CANCOMMReturnCode, ByVal cnf As Byte())
        If code = CANCOMMReturnCode.R_ABORT Then
            Dim abortCode As UInt32 = BitConverter.ToUInt32(cnf, 0)
            Throw New CANException("SDO abort: " & ErrorString(abortCode, False), CInt(CANCOMMReturnCode.R_ABORT), abortCode)
        End If
        Throw New CANException(CANCommErrorString(code), CInt(code))
    End Sub

    ''' <summary>
    ''' The value of the type at byteOffset of data, looking only at the first length bytes when
    ''' length &gt; 0. STR and Bin (and unknown) take the rest of those bytes; STR drops trailing
    ''' zeros. Raises CANException when there is too little data.
    ''' </summary>
    Public Function GetValueFromDomain(ByVal data As Byte(), ByVal byteOffset As Integer, ByVal type As TCanType, ByVal length As Integer, ByVal bigEndian As Boolean) As Object
        Dim usable As Integer = 0
        If data IsNot Nothing Then usable = If(length > 0, Math.Min(length, data.Length), data.Length)
        Dim size As Integer = TypeSize(type)
        If data Is Nothing OrElse byteOffset < 0 OrElse byteOffset + size > usable Then
            Throw New CANException("Not enough data for type " & type.ToString & " at byte offset " & byteOffset & ".")
        End If

        If size = 0 Then
            Dim rest(usable - byteOffset - 1) As Byte
            Array.Copy(data, byteOffset, rest, 0, rest.Length)
            If type = TCanType.STR Then Return Encoding.UTF8.GetString(rest).TrimEnd(ControlChars.NullChar)
            Return rest
        End If

        Dim buf(size - 1) As Byte
        Array.Copy(data, byteOffset, buf, 0, size)
        If bigEndian Then Array.Reverse(buf)
        Select Case type
            Case TCanType.U8 : Return buf(0)
            Case TCanType.S8 : Return CSByte(CInt(buf(0)) - If(buf(0) > 127, 256, 0))
            Case TCanType.U16 : Return BitConverter.ToUInt16(buf, 0)
            Case TCanType.U32 : Return BitConverter.ToUInt32(buf, 0)
            Case TCanType.U64 : Return BitConverter.ToUInt64(buf, 0)
            Case TCanType.S16 : Return BitConverter.ToInt16(buf, 0)
            Case TCanType.S32 : Return BitConverter.ToInt32(buf, 0)
            Case TCanType.S64 : Return BitConverter.ToInt64(buf, 0)
            Case TCanType.F32 : Return BitConverter.ToSingle(buf, 0)
            Case Else : Return BitConverter.ToDouble(buf, 0)
        End Select
    End Function

    ''' <summary>
    ''' Bytes taken by a fixed-size type; 0 for STR, Bin and unknown.
    ''' </summary>
    Private Shared Function TypeSize(ByVal type As TCanType) As Integer
        Select Case type
            Case TCanType.U8, TCanType.S8 : Return 1
            Case TCanType.U16, TCanType.S16 : Return 2
            Case TCanType.U32, TCanType.S32, TCanType.F32 : Return 4
            Case TCanType.U64, TCanType.S64, TCanType.F64 : Return 8
            Case Else : Return 0
        End Select
    End Function

#End Region

#Region " Error texts "

    ''' <summary>
    ''' The CiA 301 text of an SDO abort code, prefixed with "0x" and the code in 8 hex digits when
    ''' includeCode is True.
    ''' </summary>
    Public Function ErrorString(ByVal abortCode As Long, ByVal includeCode As Boolean) As String
        Dim text As String
        Select Case abortCode
            Case &H5030000 : text = "Toggle bit not alternated."
            Case &H5040000 : text = "SDO protocol timed out."
            Case &H5040001 : text = "Client/server command specifier not valid or unknown."
            Case &H5040002 : text = "Invalid block size."
            Case &H5040003 : text = "Invalid sequence number."
            Case &H5040004 : text = "CRC error."
            Case &H5040005 : text = "Out of memory."
            Case &H6010000 : text = "Unsupported access to an object."
            Case &H6010001 : text = "Attempt to read a write only object."
            Case &H6010002 : text = "Attempt to write a read only object."
            Case &H6020000 : text = "Object does not exist in the object dictionary."
            Case &H6040041 : text = "Object cannot be mapped to the PDO."
            Case &H6040042 : text = "The number and length of the objects to be mapped would exceed PDO length."
            Case &H6040043 : text = "General parameter incompatibility."
            Case &H6040047 : text = "General internal incompatibility in the device."
            Case &H6060000 : text = "Access failed due to a hardware error."
            Case &H6070010 : text = "Data type does not match, length of service parameter does not match."
            Case &H6070012 : text = "Data type does not match, length of service parameter too high."
            Case &H6070013 : text = "Data type does not match, length of service parameter too low."
            Case &H6090011 : text = "Sub-index does not exist."
            Case &H6090030 : text = "Invalid value for parameter."
            Case &H6090031 : text = "Value of parameter written too high."
            Case &H6090032 : text = "Value of parameter written too low."
            Case &H6090036 : text = "Maximum value is less than minimum value."
            Case &H60A0023 : text = "Resource not available: SDO connection."
            Case &H8000000 : text = "General error."
            Case &H8000020 : text = "Data cannot be transferred or stored to the application."
            Case &H8000021 : text = "Data cannot be transferred or stored to the application because of local control."
            Case &H8000022 : text = "Data cannot be transferred or stored to the application because of the present device state."
            Case &H8000023 : text = "Object dictionary dynamic generation fails or no object dictionary is present."
            Case &H8000024 : text = "No data available."
            Case Else : text = "Unknown SDO abort code"
        End Select
        If includeCode Then text = "0x" & (abortCode And &HFFFFFFFFL).ToString("X8") & ": " & text
        Return text
    End Function

    ''' <summary>
    ''' A short text for a CANCOMM return code.
    ''' </summary>
    Public Function CANCommErrorString(ByVal code As CANCOMMReturnCode) As String
        Select Case code
            Case CANCOMMReturnCode.R_WRONGDIR : Return "Wrong direction"
            Case CANCOMMReturnCode.R_NOTSENT : Return "Message not sent"
            Case CANCOMMReturnCode.R_NONEWDATA : Return "No new data"
            Case CANCOMMReturnCode.R_TIMEOUT : Return "Timeout"
            Case CANCOMMReturnCode.R_INUSE : Return "Resource in use"
            Case CANCOMMReturnCode.R_NOREQUEST : Return "No request pending"
            Case CANCOMMReturnCode.R_INPROCESS : Return "Request in process"
            Case CANCOMMReturnCode.R_NOTFOUND : Return "Node not found"
            Case CANCOMMReturnCode.R_VERERR : Return "Version error"
            Case CANCOMMReturnCode.R_COMMERR : Return "Communication error"
            Case CANCOMMReturnCode.R_NORESP : Return "No response"
            Case CANCOMMReturnCode.R_INVPARAM : Return "Invalid parameter"
            Case CANCOMMReturnCode.R_DISABLED : Return "Disabled"
            Case CANCOMMReturnCode.R_INVHNDL : Return "Invalid board handle"
            Case CANCOMMReturnCode.R_BUSY : Return "Busy"
            Case CANCOMMReturnCode.R_INVALID : Return "Invalid"
            Case CANCOMMReturnCode.R_IFERROR : Return "Interface error"
            Case CANCOMMReturnCode.R_ERR : Return "General error"
            Case CANCOMMReturnCode.R_OK : Return "No error"
            Case CANCOMMReturnCode.R_NO : Return "No"
            Case CANCOMMReturnCode.R_CAL : Return "CAL error"
            Case CANCOMMReturnCode.R_IV : Return "Invalid value"
            Case CANCOMMReturnCode.R_ABORT : Return "SDO transfer aborted"
            Case CANCOMMReturnCode.R_NO_NODE : Return "No such node"
            Case CANCOMMReturnCode.R_NOT_INIT : Return "CAN board not initialized"
            Case CANCOMMReturnCode.R_INIT : Return "Already initialized"
            Case CANCOMMReturnCode.R_NOT_READY : Return "Not ready"
            Case CANCOMMReturnCode.R_EMPTY : Return "Queue empty"
            Case CANCOMMReturnCode.R_SDO_TIMEOUT : Return "SDO timeout"
            Case Else : Return "Unknown CAN error " & CInt(code)
        End Select
    End Function

#End Region

#Region " NMT "

    Public Sub SetOperational(ByVal node As Byte)
        If _isSimulating Then Throw New CANException(SIMULATION_MESSAGE, CANCOMMReturnCode.R_NOT_INIT)
        RaiseIfFailed(CType(CANCOMM.QD_SetOperational(_handle, node), CANCOMMReturnCode))
    End Sub

    Public Sub SetPreOperational(ByVal node As Byte)
        If _isSimulating Then Throw New CANException(SIMULATION_MESSAGE, CANCOMMReturnCode.R_NOT_INIT)
        RaiseIfFailed(CType(CANCOMM.QD_SetPreOperational(_handle, node), CANCOMMReturnCode))
    End Sub

    Private Sub RaiseIfFailed(ByVal code As CANCOMMReturnCode)
        If code <> CANCOMMReturnCode.R_OK Then Throw New CANException(CANCommErrorString(code), CInt(code))
    End Sub

#End Region

#Region " PDOs and emergencies "

    ''' <summary>
    ''' Hands the callbacks (any may be Nothing) to the driver, keeping them referenced here first.
    ''' When simulating they are only stored.
    ''' </summary>
    Public Sub DefineCallbacks(ByVal rxPDO As COP_t_EventCallback, ByVal emergency As COP_t_EventCallback, ByVal netEvent As COP_t_EventCallback, ByVal sync As COP_t_EventCallback)
        _rxPDOCallback = rxPDO
        _emergencyCallback = emergency
        _netEventCallback = netEvent
        _syncCallback = sync
        If _isSimulating Then Exit Sub
        RaiseIfFailed(CType(CANCOMM.QD_DefineCallbacks(_handle, _rxPDOCallback, _emergencyCallback, _netEventCallback, _syncCallback), CANCOMMReturnCode))
    End Sub

    ''' <summary>
    ''' Takes the next received PDO into pdo, or returns ERR_READQUEEMPTY when none is left.
    ''' </summary>
    Public Function ReadPDOEx(ByRef pdo As PDOData) As CAN_ERRORS
        If _isSimulating Then Return CAN_ERRORS.ERR_READQUEEMPTY
        Dim node As Byte, pdoNum As Byte, len As Byte
        Dim data(7) As Byte
        Dim ts As Double
        If CANCOMM.QD_ReadPDOEx(_handle, node, pdoNum, len, data, ts) <> CANCOMMReturnCode.R_OK Then Return CAN_ERRORS.ERR_READQUEEMPTY
        pdo.nodeID = node
        pdo.pdoNum = pdoNum
        pdo.length = len
        pdo.byteData = data
        pdo.TimeStamp = ts
        pdo.fresh = True
        Return CAN_ERRORS.ERR_OK
    End Function

    ''' <summary>
    ''' Takes the next emergency into emcy. Returns True when no emergency is left (emcy untouched).
    ''' </summary>
    Public Function GetEmergencyObj(ByRef emcy As EmergencyReader.Emergency) As Boolean
        If _isSimulating Then Return True
        Dim node As Byte, errValue As UShort, errRegister As Byte
        Dim data(4) As Byte
        If CANCOMM.QD_GetEmergencyObj(_handle, node, errValue, errRegister, data) <> CANCOMMReturnCode.R_OK Then Return True
        emcy.NodeID = node
        emcy.Source = "E"
        emcy.TimeStamp = ReadTimeStamp()
        EmergencyReader.ParseEmergency(node, data(0), data, False, emcy)
        Return False
    End Function

#End Region

End Class
