''' <summary>
''' One PDO's data: node, PDO number, payload bytes, timestamp and a fresh flag. byteData is 8 bytes
''' after either constructor.
''' </summary>
Friend Class PDOData

    'This class also acts as a structure of the PDO data in the PDOReader class PDOCollection.
    Friend nodeID As Byte
    Friend pdoNum As Byte
    Friend length As Byte
    Friend byteData As Byte()
    Friend TimeStamp As Double
    Friend fresh As Boolean

    ''' <summary>
    ''' Base COB-ID for PDO numbers 1–12, at index pdoNum - 1, to which the node offset is added.
    ''' Example: node 3, PDO 2 gives 0x280 + 3 = 0x283.
    ''' </summary>
    Shared ReadOnly PDONumToCOBID As Short() = New Short() _
    {&H180, &H280, &H380, &H480, _
     &H1C0, &H2C0, &H3C0, &H4C0, _
     &H240, &H340, &H440, &H540}
    ''' <summary>
    ''' Indexed by (COB-ID &gt;&gt; 6) - 6. Example: 0x283 &gt;&gt; 6 = 10, minus 6 = 4, which is
    ''' entry 2. Zero entries mark bases with no PDO number.
    ''' </summary>
    Shared ReadOnly COBIDToPDONum As Byte() = New Byte() {1, 5, 0, 9, 2, 6, 0, 10, 3, 7, 0, 11, 4, 8, 0, 12}

    Public Sub New()
        InitializeInternals()
    End Sub

    Public Sub New(ByVal inNode As Byte, ByVal inPDONum As Byte)
        InitializeInternals()
        nodeID = inNode
        pdoNum = inPDONum
    End Sub

    Private Sub InitializeInternals()
        ReDim byteData(7)
        fresh = False
    End Sub

    Friend Sub SetReadValuesFromPDO(ByRef pdoToSetValuesFrom As PDOData)
        'don't read nodeID or pdoNum
        length = pdoToSetValuesFrom.length
        TimeStamp = pdoToSetValuesFrom.TimeStamp
        ' Cloned so this object and the source never share one array.
        byteData = CType(pdoToSetValuesFrom.byteData.Clone, Byte())
        fresh = pdoToSetValuesFrom.fresh
    End Sub

    Friend Sub SetAllValuesFromPDO(ByRef pdoToSetValuesFrom As PDOData)
        nodeID = pdoToSetValuesFrom.nodeID
        pdoNum = pdoToSetValuesFrom.pdoNum
        SetReadValuesFromPDO(pdoToSetValuesFrom)
    End Sub

    Friend ReadOnly Property description() As String
        Get
            Return PDOData.DescriptionFromNodeAndPDONum(nodeID, pdoNum)
        End Get
    End Property

    Friend ReadOnly Property COBID() As Short
        Get
            Return PDOData.COBIDFromNodeAndPDONum(nodeID, pdoNum)
        End Get
    End Property

    Friend Shared Function DescriptionFromNodeAndPDONum(ByVal inNode As Byte, ByVal inPDONum As Byte) As String
        Return CStr(inNode) & "," & CStr(inPDONum)
    End Function

    Friend Shared Function COBIDFromNodeAndPDONum(ByVal inNode As Byte, ByVal inPDONum As Byte) As Short

        'CANOpener (this class) uses "Step Motor" 10-bit node addresses and associates a RPDO and TPDO with a given node
        'both PDOs have the same number. Instead of using a hex value directly, calculate the appropriate PDO COB-ID
        'from the PDO number (PDO No -> COB-ID )of CANopen, also: Use a separate set of PDOs for Tension modules (add 32 to node offset)
        'use a range of node offets from 8-63 (skip 40 since that isn't in the CANopen nodeID space)

        Dim nodeOffset As Short = inNode

        'Node Offset addressing
        If nodeOffset = 8 Then
            ' For node 8, PDOs 5–8 reuse the bases of PDOs 1–4 with node field 40. PDO 5 gives
            ' 0x1C0 - 24 = 0x1A8, whose low six bits are 40. PDOs 9–12 drop to 5–8 with offset 8.
            If inPDONum >= 5 And inPDONum <= 8 Then nodeOffset = nodeOffset - 32
            If inPDONum >= 9 And inPDONum <= 12 Then inPDONum = inPDONum - 4
        End If

        'PDOToCOBID addressing 
        If inPDONum < 1 Or inPDONum > 12 Then
            Return 0
        Else
            ' Round-trips only for nodes 1–63, because a larger node carries into the base bits.
            ' Example: node 64, PDO 1 gives 0x1C0, the PDO 5 base.
            Return PDOData.PDONumToCOBID(inPDONum - 1) + nodeOffset
        End If

    End Function

    Friend Shared Sub NodeAndPDONumFromCOBID(ByVal COBID As Short, ByRef outNode As Byte, ByRef outPDONum As Byte)

        'CANOpener (this class) uses "Step Motor" 10-bit node addresses and associates a RPDO and TPDO with a given node
        'both PDOs have the same number. Instead of using a hex value directly, calculate the appropriate PDO COB-ID
        'from the PDO number (PDO No -> COB-ID )of CANopen, also: Use a separate set of PDOs for Tension modules (add 32 to node offset)
        'use a range of node offets from 8-63 (skip 40 since that isn't in the CANopen nodeID space)

        'GET NODE
        'get node offset: bits 0-5
        outNode = CByte(COBID And &H3F)

        'GET PDO
        'get the bits from 6 upwards, then pdoNum = that value - 6
        Try
            ' COB-IDs below 0x180 make this negative and CByte throws. Those IDs return node 0,
            ' PDO 0.
            outPDONum = CByte((COBID >> 6) - 6)
        Catch e As System.OverflowException
            outPDONum = 0
            outNode = 0
            Exit Sub
        End Try

        'do final PDO lookup, this takes the value from 0 to 15
        'and gives the i-th element of the following array. Then
        'if value is bad, return PDO=0
        If outPDONum >= 0 And outPDONum <= 15 Then
            outPDONum = COBIDToPDONum(outPDONum)
        Else
            outPDONum = 0
        End If

        'raise outPDONum by 4 for node 8 PDOs above 4
        If outNode = 8 Then
            If outPDONum > 4 Then
                outPDONum = outPDONum + 4
            End If
        End If

        'node offset 40 is the second PDO set of node 8
        If outNode = 40 Then
            ' Inverse of the node 8 mapping. 0x1A8 gives node 40 and entry 1, so it becomes node
            ' 8, PDO 5.
            outNode = 8
            outPDONum = outPDONum + 4
        End If
    End Sub

End Class
