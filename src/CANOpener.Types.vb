' Declares the numeric enumerations behind the CAN interface: status return codes, PDO sync mode
' and direction, data-type tags and a two-value error set.
#Region " RENRIRIA return types "

''' <summary>
''' R_OK is 0, with negative codes below it and positive ones above, though listed out of strict
''' order.
''' </summary>
Friend Enum CANCOMMReturnCode As Short
    R_WRONGDIR = -41
    R_NOTSENT = -40
    R_NONEWDATA = -39
    R_TIMEOUT = -38
    R_INUSE = -37
    R_NOREQUEST = -36
    R_INPROCESS = -35
    R_NOTFOUND = -34
    R_VERERR = -32
    R_COMMERR = -30
    R_NORESP = -27
    R_INVPARAM = -28
    R_DISABLED = -8
    R_INVHNDL = -7
    R_BUSY = -5
    R_INVALID = -3
    R_IFERROR = -2
    R_ERR = -1
    R_OK = 0
    R_NO = 1
    R_CAL = 2
    R_IV = 3
    R_ABORT = 4
    R_NO_NODE = 5
    R_NOT_INIT = 6
    R_INIT = 7
    R_NOT_READY = 8
    R_EMPTY = 9
    R_SDO_TIMEOUT = 10
End Enum

Friend Enum CANCOMMPDOSyncType As Short
    R_PDO_MODE_SYNC = 0
    R_PDO_MODE_ASYNC = 1
End Enum

Friend Enum CANCOMMPDOType As Short
    R_PDO_TYP_RX = 0
    R_PDO_TYP_TX = 1
End Enum

Friend Enum TCanType
    unknown = 0
    U8
    U16
    U32
    U64
    S8
    S16
    S32
    S64
    F32
    F64
    STR
    ''' <summary>
    ''' STR is implicitly 11, so the explicit 12 keeps Bin directly after it.
    ''' </summary>
    Bin = 12
End Enum

Friend Enum CAN_ERRORS
    ERR_OK = 0
    ERR_READQUEEMPTY = 1
End Enum

#End Region
