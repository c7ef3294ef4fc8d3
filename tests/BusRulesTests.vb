Imports CANOpener

''' <summary>
''' Covers RenriRia's SDO byte encoding and decoding, its error texts, the alarm FIFO reader and PDO
''' COB-ID mapping; each test takes the RenriRia object through Started, so all tests share one
''' object.
''' </summary>
Public Class BusRulesTests

    ''' <summary>
    ''' Hands the given lines, if any, to UI.AppendBus inside UI.Run, then returns
    ''' RenriRia.Instance(), which builds the object only on its first call; later tests get the
    ''' same one.
    ''' </summary>
    Private Shared Function Started(ByVal ParamArray lines() As String) As RenriRia
        UI.Run(Sub()
                   UI.Main()
                   If lines.Length > 0 Then UI.AppendBus(lines)
                   UI.Pump(300)
               End Sub)
        Return RenriRia.Instance()
    End Function

    ''' <summary>
    ''' Turns the bytes into hex text with no separators, e.g. {&amp;H34, &amp;H12} gives "3412",
    ''' the form of the expected strings below.
    ''' </summary>
    Private Shared Function HexOf(ByVal data As Byte()) As String
        Return BitConverter.ToString(data).Replace("-", "")
    End Function

    <Fact>
    Public Sub WriteAndReadEachTypeLittleEndian()
        ' Each case holds a type, a value and its expected bytes in hex; U16 &H1234 goes low byte
        ' first as "3412", and STR is UTF-8, where ü and ß take two bytes each, so five characters
        ' give seven bytes.
        Dim cases As (Type As TCanType, Value As Object, Bytes As String)() = {
            (TCanType.U8, CByte(200), "C8"),
            (TCanType.U16, CUShort(&H1234), "3412"),
            (TCanType.U32, &HDEADBEEFUI, "EFBEADDE"),
            (TCanType.U64, &H102030405060708UL, "0807060504030201"),
            (TCanType.S8, CSByte(-5), "FB"),
            (TCanType.S16, CShort(-2), "FEFF"),
            (TCanType.S32, -100000, "6079FEFF"),
            (TCanType.S64, -1L, "FFFFFFFFFFFFFFFF"),
            (TCanType.F32, 1.5F, "0000C03F"),
            (TCanType.F64, -2.25, "00000000000002C0"),
            (TCanType.STR, "Grüße", "4772C3BCC39F65"),
            (TCanType.Bin, New Byte() {1, 2, 3}, "010203")}
        ' Builds one line per case naming node 30, object 0x3000 and subindices 1 to 12.
        Dim can = Started(Enumerable.Range(1, cases.Length).Select(Function(i) "SDO 30 0x3000 " & i & " 00").ToArray())
        For i = 0 To cases.Length - 1
            Dim c = cases(i)
            ' The subindex is i + 1, matching the lines built above.
            can.WriteSDO(30, &H3000, CByte(i + 1), c.Value, c.Type)
            ' Reading as Bin from offset 0 returns every received byte, so this checks the exact
            ' bytes WriteSDO sent.
            Assert.Equal(c.Bytes, HexOf(CType(can.ReadSDO(30, &H3000, CByte(i + 1), TCanType.Bin, 0), Byte())))
            ' Reading as the case's own type must give an equal value; for S8 the byte FB is 251 >
            ' 127, so GetValueFromDomain returns 251 - 256 = -5.
            Assert.Equal(c.Value, can.ReadSDO(30, &H3000, CByte(i + 1), c.Type, 0))
        Next
        ' Unsigned types keep the low bits of a negative value.
        can.WriteSDO(30, &H3000, 2, CShort(-1), TCanType.U16)
        ' WriteSDO masks CInt(-1) with &HFFFF, giving 65535.
        Assert.Equal(CUShort(&HFFFF), can.ReadSDO(30, &H3000, 2, TCanType.U16, 0))
        can.WriteSDO(30, &H3000, 3, -2, TCanType.U32)
        ' -2 masked to 32 bits is &HFFFFFFFE, stored little-endian as FE FF FF FF.
        Assert.Equal("FEFFFFFF", HexOf(CType(can.ReadSDO(30, &H3000, 3, TCanType.Bin, 0), Byte())))
        ' Byte offset 1 of those four bytes is &HFF.
        Assert.Equal(CByte(&HFF), can.ReadSDO(30, &H3000, 3, TCanType.U8, 1))
    End Sub

    <Fact>
    Public Sub GetValueFromDomainTakesOffsetAndLength()
        Dim can = Started()
        Dim data As Byte() = {&H10, &H20, &H30, &H40, &H41, &H42, 0, 0}
        ' Offset 1 takes bytes 20 30, read little-endian as &H3020.
        Assert.Equal(CUShort(&H3020), can.GetValueFromDomain(data, 1, TCanType.U16, 0, False))
        ' bigEndian reverses bytes 10 20, so they read as &H1020.
        Assert.Equal(CUShort(&H1020), can.GetValueFromDomain(data, 0, TCanType.U16, 0, True))
        Assert.Equal(&H4241UI, can.GetValueFromDomain(data, 4, TCanType.U32, 0, False))
        ' Length 0 uses all 8 bytes; from offset 4 that is 41 42 00 00, and TrimEnd drops the
        ' zeros, leaving "AB".
        Assert.Equal("AB", can.GetValueFromDomain(data, 4, TCanType.STR, 0, False))
        ' Length 5 limits the usable bytes to 0 to 4, so only &H41 remains.
        Assert.Equal("A", can.GetValueFromDomain(data, 4, TCanType.STR, 5, False))
        ' Length 4 with offset 2 leaves bytes 2 and 3.
        Assert.Equal(New Byte() {&H30, &H40}, can.GetValueFromDomain(data, 2, TCanType.Bin, 4, False))
        Assert.Equal(New Byte() {0, 0}, can.GetValueFromDomain(data, 6, TCanType.Bin, 0, False))
        ' Offset 5 plus 4 bytes needs 9, but only 8 are usable.
        Assert.Throws(Of CANException)(Function() can.GetValueFromDomain(data, 5, TCanType.U32, 0, False))
        ' Length 1 leaves one usable byte for a 2-byte type.
        Assert.Throws(Of CANException)(Function() can.GetValueFromDomain(data, 0, TCanType.U16, 1, False))
        ' STR has size 0, yet offset 9 still exceeds the 8 usable bytes.
        Assert.Throws(Of CANException)(Function() can.GetValueFromDomain(data, 9, TCanType.STR, 0, False))
        Assert.Throws(Of CANException)(Function() can.GetValueFromDomain(Nothing, 0, TCanType.U8, 0, False))
    End Sub

    <Fact>
    Public Sub FailuresCarryCodesAndTexts()
        Dim can = Started("SDO 32 0x1008 0 00")
        Dim abort = Assert.Throws(Of CANException)(Function() can.ReadSDO(32, &H3FFF, 0, TCanType.U8, 0))
        Assert.Equal(CInt(CANCOMMReturnCode.R_ABORT), abort.Data("CANError"))
        Assert.Equal(&H6020000UI, DirectCast(abort.Data("SDOError"), UInt32))
        Assert.Contains("Object does not exist in the object dictionary.", abort.Message)
        abort = Assert.Throws(Of CANException)(Sub() can.WriteSDO(32, &H3FFF, 0, 1, TCanType.U8))
        Assert.Equal(&H6020000UI, DirectCast(abort.Data("SDOError"), UInt32))
        ' includeCode adds the code in 8 hex digits, so &H6020000 shows as 0x06020000.
        Assert.Equal("0x06020000: Object does not exist in the object dictionary.", can.ErrorString(&H6020000, True))
        Assert.Equal("Attempt to write a read only object.", can.ErrorString(&H6010002, False))
        ' Codes outside the table fall to Case Else.
        Assert.Equal("Unknown SDO abort code", can.ErrorString(&H12345678, False))

        ' Node 100 fails with R_NOTFOUND on read and write; as that is not R_ABORT, RaiseSDOError
        ' reads no abort code, so no SDOError entry is added and the message is the plain
        ' CANCommErrorString text.
        For Each failure In {Assert.Throws(Of CANException)(Function() can.ReadSDO(100, &H1008, 0, TCanType.STR, 0)),
                             Assert.Throws(Of CANException)(Sub() can.WriteSDO(100, &H1008, 0, "x", TCanType.STR))}
            Assert.Equal(CInt(CANCOMMReturnCode.R_NOTFOUND), failure.Data("CANError"))
            Assert.False(failure.Data.Contains("SDOError"))
            Assert.Equal("Node not found", failure.Message)
        Next
        Assert.Equal("Node not found", can.CANCommErrorString(CANCOMMReturnCode.R_NOTFOUND))
        ' Values outside the Select fall to Case Else, which appends the number.
        Assert.Equal("Unknown CAN error -99", can.CANCommErrorString(CType(-99, CANCOMMReturnCode)))
    End Sub

    <Fact>
    Public Sub AlarmFIFOReadingStopsAtEmptyMarker()
        Started("SDO 31 0x2002 2 00000000", "SDO 31 0x2004 1 7B312C327D2041", "SDO 31 0x2007 1 01",
                "SDO 31 0x2008 0 000001000000000000000000",
                "SDO 31 0x2008 0 0000",
                "SDO 31 0x2008 0 000001000000000000000000",
                "SDO 31 0x2008 0 000000")
        ' A 2-byte entry has no subindex byte and counts as the marker too.
        For Each expected In {1, 1, 0}
            Dim alarms = EmergencyReader.ReadAllAlarmsFromFIFO(31)
            Assert.Equal(expected, alarms.Count)
            ' Every alarm read must carry node 31, Source "F" and error text "A".
            Assert.All(alarms, Sub(a) Assert.Equal("31 F A", a.NodeID & " " & a.Source & " " & a.ErrorString))
        Next
    End Sub

    <Fact>
    Public Sub PDONumbersOfNode8AndOutOfRange()
        Dim node As Byte, pdo As Byte
        ' Each tuple is node, PDO number and COB-ID, and each is checked both ways: built from
        ' node and PDO number, then decoded back to the same pair.
        For Each c In {(8, 1, &H188), (8, 5, &H1A8), (8, 6, &H2A8), (8, 9, &H1C8), (8, 12, &H4C8), (3, 12, &H543)}
            Assert.Equal(CShort(c.Item3), PDOData.COBIDFromNodeAndPDONum(CByte(c.Item1), CByte(c.Item2)))
            PDOData.NodeAndPDONumFromCOBID(CShort(c.Item3), node, pdo)
            Assert.Equal((CByte(c.Item1), CByte(c.Item2)), (node, pdo))
        Next
        ' PDO numbers 0 and 13 lie outside the range used above and give COB-ID 0.
        Assert.Equal(0S, PDOData.COBIDFromNodeAndPDONum(3, 0))
        Assert.Equal(0S, PDOData.COBIDFromNodeAndPDONum(3, 13))
        Assert.Equal(0S, PDOData.COBIDFromNodeAndPDONum(8, 13))
        ' These COB-IDs decode to the listed pairs, e.g. &H203 gives node 3 with PDO number 0.
        For Each c In {(&H103, 0, 0), (&H203, 3, 0), (&H583, 3, 0)}
            PDOData.NodeAndPDONumFromCOBID(CShort(c.Item1), node, pdo)
            Assert.Equal((CByte(c.Item2), CByte(c.Item3)), (node, pdo))
        Next
    End Sub

End Class
