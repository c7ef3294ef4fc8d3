Imports System.Runtime.InteropServices

''' <summary>
''' Declarations for cancomm.dll. Every call except QD_TimeStamp takes the board handle filled in by
''' QD_InitBoard. The functions returning Short report their outcome only through that value and do
''' not throw for it.
''' </summary>
Class CANCOMM

#Region "CANCOMM Constants"
    '(from cancomm.h)

    '/****************************************************************
    'BAUDRATE TABLES
    '****************************************************************/
    Public Const COP_k_BAUD_CIA As Integer = 0              'CAN in Automation (standard baudrates)
    ''' <summary>
    ''' Selects the table for the baudtable argument of QD_InitInterface. The COP_k_*_KB values that
    ''' follow are indices into the CIA table for its baudrate argument, not rates.
    ''' </summary>
    Public Const COP_k_BAUD_STZP As Integer = 1             'baudrates used at STZP

    '/****************************************************************
    'CIA BAUDRATES
    '****************************************************************/
    Public Const COP_k_1000_KB As Integer = 0
    Public Const COP_k_800_KB As Integer = 1
    Public Const COP_k_500_KB As Integer = 2
    Public Const COP_k_250_KB As Integer = 3
    Public Const COP_k_125_KB As Integer = 4
    Public Const COP_k_100_KB As Integer = 5
    Public Const COP_k_50_KB As Integer = 6
    Public Const COP_k_20_KB As Integer = 7
    Public Const COP_k_10_KB As Integer = 8
#End Region

#Region "CANCOMM Declarations"
    '/* boardhdl = board handle
  'node_no = CANopen node number
  'sdo_no = sdo number
  'idx/subidx = CANopen index/subindex
  'txlen = data length in bytes
  'rxlen = byte counter of data read
  '*p_txdata = pointer to data (4 data bytes in one long)
  '*p_rxdat = pointer to data (4 data bytes in one long)
  'err_code = error code returned by sdo message, see object definition coerrdef.h
  'timestamp = timestamp of time of transmission in milliseconds*/
#End Region

#Region "Network Commands"

    ''' <summary>
    ''' boardhdl is an output here. Pass the returned handle by value to every later call, and to
    ''' QD_ReleaseBoard when done.
    ''' </summary>
    Public Declare Auto Function QD_InitBoard Lib "cancomm.dll" (ByRef boardhdl As UInt16, ByVal board_type As UInt16, _
    ByVal base_address As UInt16, ByVal irq_num As Byte, ByVal o_download As Byte) As Short

    Public Declare Auto Sub QD_ReleaseBoard Lib "cancomm.dll" (ByVal boardhdl As UInt16)

    ''' <summary>
    ''' Both selectors are Byte, so the Integer constants above are converted when passed.
    ''' </summary>
    Public Declare Auto Function QD_InitInterface Lib "cancomm.dll" (ByVal boardhdl As UInt16, ByVal baudtable As Byte, _
    ByVal baudrate As Byte) As Short

    Public Declare Auto Function QD_AddNode Lib "cancomm.dll" (ByVal boardhdl As UInt16, ByVal node_no As Byte, _
    ByVal profil As UInt16, ByVal dev_type As UInt16, _
    ByVal guardtime As UInt16, ByVal lifetime As UInt16) As Short

    Public Declare Auto Function QD_SearchNode Lib "cancomm.dll" (ByVal boardhdl As UInt16, ByVal node_no As Byte) As Short

    Public Declare Auto Function QD_DeleteNode Lib "cancomm.dll" (ByVal boardhdl As UInt16, ByVal node_no As Byte) As Short

    ''' <summary>
    ''' Addressed to a single node_no. The Short return code is the only outcome, so the node's
    ''' actual state has to be read separately.
    ''' </summary>
    Public Declare Auto Function QD_SetOperational Lib "cancomm.dll" (ByVal boardhdl As UInt16, ByVal node_no As Byte) As Short

    Public Declare Auto Function QD_SetPreOperational Lib "cancomm.dll" (ByVal boardhdl As UInt16, ByVal node_no As Byte) As Short


#End Region

#Region "SDO Commands"

    'write
    Public Declare Auto Function QD_WriteSDO Lib "cancomm.dll" (ByVal boardhdl As UInt16, ByVal node_no As Integer, _
    ByVal sdo_no As Byte, ByVal idx As UInt16, ByVal subidx As UInt16, _
    ByVal txlen As UInt16, <MarshalAs(UnmanagedType.LPArray)> ByVal p_txdata() As Byte, <MarshalAs(UnmanagedType.LPArray)> ByVal p_cnfdata() As Byte) As Short

    'read
    Public Declare Auto Function QD_ReadSDO Lib "cancomm.dll" (ByVal boardhdl As UInt16, ByVal node_no As Byte, _
        ByVal sdo_no As Byte, ByVal idx As UInt16, ByVal subidx As UInt16, _
        ByRef p_rxlen As UInt16, <MarshalAs(UnmanagedType.LPArray)> ByVal p_rxdat() As Byte, <MarshalAs(UnmanagedType.LPArray)> ByVal p_cnfdata() As Byte) As Short

#End Region

    Public Declare Auto Function QD_TimeStamp Lib "cancomm.dll" () As Double

#Region "PDO and Emergency Commands"

#Region "Events"

    ''' <summary>
    ''' The delegates are handed to native code. The caller must keep them referenced for as long as
    ''' the DLL may call them, because the marshaller does not keep them alive after this call
    ''' returns.
    ''' </summary>
    Public Declare Auto Function QD_DefineCallbacks Lib "cancomm.dll" (ByVal boardhdl As UInt16, ByVal RxPDOCallback As COP_t_EventCallback, ByVal EmergencyCallback As COP_t_EventCallback, _
                                                           ByVal NetEventCallback As COP_t_EventCallback, ByVal SynchCallback As COP_t_EventCallback) As Short

#End Region
    'create
    Public Declare Auto Function QD_CreatePDO Lib "cancomm.dll" (ByVal boardhdl As UInt16, ByVal node_no As Byte, _
    ByVal pdo_no As Byte, ByVal pdo_type As UInt16, ByVal mode As UInt16, _
    ByVal length As UInt16, ByVal prio As UInt16, ByVal cop_id As UInt16, _
    ByVal inhibittime As UInt16) As Short

    'read and write commands
    'NOTE: this will read incoming PDO NOT for this board, it will read any incoming PDO
    Public Declare Auto Function QD_ReadPDOEx Lib "cancomm.dll" (ByVal boardhdl As UInt16, ByRef node_no As Byte, ByRef pdo_no As Byte, _
    ByRef rxlen As Byte, <MarshalAs(UnmanagedType.LPArray)> ByVal p_rxdat() As Byte, ByRef TimeStamp As Double) As Short

    'otherwise you can use this for writing PDO, this is not yet implemented in the PC board card, you must
    'construct other PDO from outputting the pdo.
    Public Declare Auto Function QD_WritePDO Lib "cancomm.dll" (ByVal boardhdl As UInt16, ByVal node_no As Byte, ByVal pdo_no As Byte, _
    <MarshalAs(UnmanagedType.LPArray)> ByVal p_txdata() As Byte) As Short

    'emergency commands

    Public Declare Auto Function QD_GetEmergencyObj Lib "cancomm.dll" (ByVal boardhdl As UInt16, _
            ByRef node_no As Byte, ByRef err_value As UShort, _
            ByRef err_register As Byte, <MarshalAs(UnmanagedType.LPArray)> ByVal p_err_data() As Byte) As Short

#End Region

End Class

Friend Delegate Sub COP_t_EventCallback(ByVal QueNum As Byte, ByVal CanLine As Byte)
