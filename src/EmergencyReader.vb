Option Explicit On

Imports System.Text.RegularExpressions

Module EmergencyReader

    Friend Class Emergency
        Public NodeID As Byte
        Public Subsystem As Byte
        Public ErrorNum As Short
        Public ErrorString As String = ""
        Public TimeStamp As Double
        Public Severity As SByte
        Public Source As String = ""

        Public Overrides Function ToString() As String
            Return "Node " & NodeID & ": {" & Subsystem & ", " & ErrorNum & "} " & ErrorString
        End Function
    End Class

    Friend Function ReadFirstAlarmFromFIFO(ByVal node As Byte) As Emergency
        Dim can As RenriRia = RenriRia.Instance(False)
        Dim result As Emergency = New Emergency

        'Data Flow: QD_canCommon.vb -> QD_ReadSDO in CanComm.vb -> cancomm.dll.

        'Read the centralized error stack (popping it off). Format specified in Tension manual.
        'Note we do not use abstracted versions of the following object-type commands, for reliability on Tension
        Dim data() As Byte = CType(can.ReadSDO(node, &H2008, 0, TCanType.Bin, 0), Byte())

        ' Sets result to Nothing when the queue reports empty, hence the check below.
        GetEmergencyFromByteData(node, data, result)

        If result IsNot Nothing Then
            result.Source = "F"
        End If
        Return result
    End Function

    Friend Function ReadAllAlarmsFromFIFO(ByVal node As Byte) As List(Of Emergency)
        Dim returnVal As List(Of Emergency) = New List(Of Emergency)

        ' Each read pops one entry, and the loop ends only on the empty marker (subindex 0). An
        ' exception from the read propagates, and the alarms gathered so far are not returned.
        Do While True
            Dim nextErr As Emergency = ReadFirstAlarmFromFIFO(node)
            If nextErr Is Nothing Then Return returnVal

            returnVal.Add(nextErr)
        Loop
    End Function

    Friend Sub GetEmergencyFromByteData(ByVal node As Byte, ByRef alarmData() As Byte, ByRef alarm As Emergency)
        Dim subIndx As Byte = AlarmSubIndex(alarmData)

        'If subindex is zero, it is the marker that the FIFO is empty for this node.
        If subIndx = 0 Then
            ' Reaches the caller through the ByRef parameter.
            alarm = Nothing
            Exit Sub
        End If

        alarm.NodeID = node
        ParseEmergency(node, subIndx, alarmData, True, alarm)
    End Sub

    Friend Function AlarmSubIndex(ByRef data() As Byte) As Byte
        'Expects data in format returned by ReadSDO, as with a four byte array, part of object storing a FIFO stack for Tension, which should never 
        'need to be greater than four. Strips it from the first two bytes. Description available in Tension manual.
        Dim can As RenriRia = RenriRia.Instance(False)
        Dim returnVal As Byte

        Try
            ' The subindex is the U8 at byte offset 2. A CANException here counts as an empty
            ' queue.
            returnVal = CType(can.GetValueFromDomain(data, 2, TCanType.U8, 0, False), Byte)
        Catch e As CANException
            returnVal = 0
        End Try

        Return returnVal
    End Function

    Friend Sub ParseEmergency(ByVal node As Byte, ByVal subIndex As Byte, ByRef data As Byte(), ByVal SourceIsFIFO As Boolean, ByRef emcy As Emergency)
        Dim can As RenriRia = RenriRia.Instance(False)
        Dim index As Byte
        Dim locErrString As String, locArray() As String
        
        Try 'Normal running of this function
            If SourceIsFIFO Then
                With emcy
                    ' The raw U32 at byte 8 is divided by 10, then the node's 0x2002 subindex 2 is
                    ' subtracted, both taken as seconds. Example: raw 12000 and a reading of
                    ' 1250.0 place the alarm 50 s before now. The result is stored as seconds
                    ' since QD_TIME_ORIGIN.
                    .TimeStamp = DateTime.Now.AddSeconds(CDbl(can.GetValueFromDomain(data, 8, TCanType.U32, 0, False) / 10 - can.ReadSDO(node, &H2002, 2, TCanType.F32, 0))).Subtract(can.QD_TIME_ORIGIN).TotalSeconds
                End With
            End If

            emcy.Severity = CSByte(can.ReadSDO(node, &H2007, subIndex, TCanType.S8, 0)) 'Emerg GUI stuff

            locErrString = CStr(can.ReadSDO(node, &H2004, subIndex, TCanType.STR, 0))
            ' The expected form is "{subsystem,error} text". Example: "{3,17} Limit %d" gives 3,
            ' 17 and "Limit %d". Non-numeric fields fall to the last Catch and leave the alarm
            ' partly filled.
            locArray = locErrString.Split("}"c) 'Parse out error num, name, etc.

            If locArray.Length > 1 Then
                emcy.Subsystem = CByte(Replace(locArray(0).Split(","c)(0), "{", ""))
                emcy.ErrorNum = CShort(locArray(0).Split(","c)(1))
                emcy.ErrorString = locArray(1).Trim
            Else
                emcy.Subsystem = 0
                emcy.ErrorNum = 0
                emcy.ErrorString = locErrString.Trim
            End If

            If SourceIsFIFO Then
                ' Byte offset of the first value used to fill the placeholders.
                index = 4
            Else
                index = 1 'Values won't be sent with alarm indexes, only subindexes, and all are formatted as strings.
            End If

            ' Placeholders take values from consecutive bytes, in order; each value replaces the first
            ' placeholder still left. %d, %u and %x use 2 bytes as S16; the %l forms use 4 bytes as
            ' S32; %f, %g and %e use 4 bytes as F32.
            For Each m As Match In Regex.Matches(emcy.ErrorString, "(%d|%u|%x|%ld|%lu|%lx|%f|%g|%e)")
                If m.Value = "%d" Or m.Value = "%u" Or m.Value = "%x" Then
                    emcy.ErrorString = Replace(emcy.ErrorString, m.Value, CStr(can.GetValueFromDomain(data, index, TCanType.S16, 0, False)), 1, 1)
                    index = CByte(index + 2)
                ElseIf m.Value = "%ld" Or m.Value = "%lu" Or m.Value = "%lx" Then
                    emcy.ErrorString = Replace(emcy.ErrorString, m.Value, CStr(can.GetValueFromDomain(data, index, TCanType.S32, 0, False)), 1, 1)
                    index = CByte(index + 4)
                ElseIf m.Value = "%f" Or m.Value = "%g" Or m.Value = "%e" Then
                    emcy.ErrorString = Replace(emcy.ErrorString, m.Value, CStr(can.GetValueFromDomain(data, index, TCanType.F32, 0, False)), 1, 1)
                    index = CByte(index + 4)
                End If

            Next

        Catch e As CANException
            ' Any failed read replaces the text and zeroes the codes. A TimeStamp that was already
            ' set is kept.
            emcy.ErrorString = "Failed to read alarm at subindex " & subIndex & ". Module may be offline."
            emcy.Subsystem = 0
            emcy.ErrorNum = 0
            emcy.Severity = 0
        Catch e As Exception
            ' Only logged. The alarm is returned with whatever was filled before the failure.
            Console.WriteLine("Error reading alarm from node " & node & ".")
        End Try
    End Sub

End Module
