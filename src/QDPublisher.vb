''' <summary>
''' Tracks PDOs read from the CAN bus in keyed collections and forwards the requested ones to a
''' registered owner. The owner registers its delegates through the shared instance, sets the list
''' of PDOs to look for with SetPDOList, and then turns reading on. With reading on, RenriRia calls
''' RxPDOCallback, which drains its read queue. Every PDO read is recorded as found on the bus.
''' Those on the lookup list are also stored as requested data and posted to the owner with
''' BeginInvoke. Emergencies are forwarded the same way, and each list is guarded by its own
''' reader/writer lock.
''' </summary>
Class PDOList
    Friend pdoColl As New Collection
    ''' <summary>
    ''' Keeps the object first stored under a description and copies the new read values into it, so
    ''' anyone holding that object sees later readings; a new description stores the given object
    ''' itself.
    ''' </summary>
    Friend Sub AddorUpdate(ByRef pdo As PDOData)
        If pdoColl.Contains(pdo.description) Then
            CType(pdoColl(pdo.description), PDOData).SetReadValuesFromPDO(pdo)
            'Update
        Else
            pdoColl.Add(pdo, pdo.description)
            'Add
        End If
    End Sub
    ''' <summary>
    ''' A duplicate description is ignored, so the first object added under that key stays.
    ''' </summary>
    Friend Sub Add(ByRef pdo As PDOData)
        If Not pdoColl.Contains(pdo.description) Then
            pdoColl.Add(pdo, pdo.description)
            'Add
        End If
    End Sub
    ''' <summary>
    ''' Finds entries only when their description matches the one built from node and PDO number;
    ''' returns Nothing when none is stored.
    ''' </summary>
    Friend Function Item(ByVal node As Byte, ByVal pdoNum As Byte) As PDOData
        Dim desc As String = PDOData.DescriptionFromNodeAndPDONum(node, pdoNum)
        If pdoColl.Contains(desc) Then
            Return pdoColl(desc)
        Else
            Return Nothing
        End If
    End Function
    Friend Sub Clear()
        pdoColl.Clear()
    End Sub
End Class
Class RENRIRIAEventPublisher
    Implements IDisposable
    ''' <summary>
    ''' Created on the first call to Instance and returned by every later call.
    ''' </summary>
    Private Shared ThisInstance As RENRIRIAEventPublisher
    Private can As RenriRia = RenriRia.Instance
    Private _listOfPDOsToSendToOwner As New PDOList
    Private _lockForListOfPDOsToSendToOwner As New Threading.ReaderWriterLockSlim

    Private _listOfPDOsForOwner_ContainsData As New PDOList
    Private _lockForListOfPDOsForOwner_ContainsData As New Threading.ReaderWriterLockSlim

    Private _listOfPDOsFoundOnBus As New PDOList
    Private _lockForListOfPDOsFoundOnBus As New Threading.ReaderWriterLockSlim
    Private _pdoEventDelegate As PDOEventDelegate
    Private _pdoDelegateOwner As System.Object
    Private _pdoReadEnabled As Boolean = False
    Private _emergencyEventDelegate As EmergencyEventDelegate
    Private _emergencyDelegateOwner As System.Object
    Private _emergencyReadEnabled As Boolean = False
    Private disposedValue As Boolean
    Sub New()

    End Sub
    Public Shared Function Instance(Optional ByVal forceSimulationMode As Boolean = False) As RENRIRIAEventPublisher
        If ThisInstance Is Nothing Then
            ThisInstance = New RENRIRIAEventPublisher
        End If
        Return ThisInstance
    End Function
    Friend Sub RegisterForPDOs(ByRef pdoDelegate As PDOEventDelegate, ByRef mainThreadOwner As System.Object)
        _pdoEventDelegate = pdoDelegate
        _pdoDelegateOwner = mainThreadOwner 'Main tread owner
    End Sub
    Friend Sub RegisterForEmergencies(ByRef emergencyDelegate As EmergencyEventDelegate, ByRef owner As System.Object)
        _emergencyEventDelegate = emergencyDelegate
        _emergencyDelegateOwner = owner 'Main tread owner
    End Sub
    ''' <summary>
    ''' Both callbacks are passed on every call, with Nothing for a disabled one, so changing one
    ''' flag re-sends the current state of the other.
    ''' </summary>
    Private Sub SetCallBacks() 'Call after changing _pdoReadEnabled or _emergencyReadEnabled
        Dim pdoC As COP_t_EventCallback = Nothing
        Dim emcyC As COP_t_EventCallback = Nothing
        If _pdoReadEnabled Then
            pdoC = AddressOf Me.RxPDOCallback
        End If
        If _emergencyReadEnabled Then
            emcyC = AddressOf Me.EmergencyCallback
        End If
        can.DefineCallbacks(pdoC, emcyC, Nothing, Nothing)
    End Sub
    Friend Property PDOReadEnabled() As Boolean
        Get
            Return _pdoReadEnabled
        End Get
        Set(ByVal value As Boolean)
            _pdoReadEnabled = value
            SetCallBacks()
        End Set
    End Property
    Friend Property EmergencyReadEnabled() As Boolean
        Get
            Return _emergencyReadEnabled
        End Get
        Set(ByVal value As Boolean)
            _emergencyReadEnabled = value
            SetCallBacks()
        End Set
    End Property
    ''' <summary>
    ''' Rebuilds the lookup list under the write lock so RxPDOCallback never sees it half filled;
    ''' since Add is used, a duplicate description in the source keeps its first entry.
    ''' </summary>
    Friend Sub SetPDOList(ByRef listOfPDOsToLookFor As PDOList)
        _lockForListOfPDOsToSendToOwner.EnterWriteLock()
        Try
            _listOfPDOsToSendToOwner.Clear()
            For Each singlePDO As PDOData In listOfPDOsToLookFor.pdoColl
                _listOfPDOsToSendToOwner.Add(singlePDO)
            Next

        Finally
            _lockForListOfPDOsToSendToOwner.ExitWriteLock()
        End Try
    End Sub
    Private Sub RxPDOCallback(ByVal QueNum As Byte, ByVal CanLine As Byte)
        ' Takes the three locks in a fixed order and releases them in reverse in Finally. The
        ' other methods each take only one of them, so they wait until the queue has been drained.
        _lockForListOfPDOsToSendToOwner.EnterReadLock()
        _lockForListOfPDOsFoundOnBus.EnterWriteLock()
        _lockForListOfPDOsForOwner_ContainsData.EnterWriteLock()
        Try
            ' Each pass reads into a new object, and the loop ends only when ReadPDOEx reports
            ' ERR_READQUEEMPTY.
            While True
                Dim newPDO As New PDOData
                If can.ReadPDOEx(newPDO) = CAN_ERRORS.ERR_READQUEEMPTY Then Exit While
                ' Every PDO read is recorded here, whether the owner asked for it or not.
                _listOfPDOsFoundOnBus.AddorUpdate(newPDO)
                If _listOfPDOsToSendToOwner.Item(newPDO.nodeID, newPDO.pdoNum) IsNot Nothing Then
                    _listOfPDOsForOwner_ContainsData.AddorUpdate(newPDO)
                    If _pdoEventDelegate IsNot Nothing Then
                        ' BeginInvoke is resolved late bound on the owner and returns without
                        ' waiting, so the owner's delegate runs on its side while this loop keeps
                        ' reading.
                        _pdoDelegateOwner.BeginInvoke(_pdoEventDelegate, New PDOEventArgs(newPDO))
                    End If
                End If
            End While
        Finally
            _lockForListOfPDOsForOwner_ContainsData.ExitWriteLock()
            _lockForListOfPDOsFoundOnBus.ExitWriteLock()
            _lockForListOfPDOsToSendToOwner.ExitReadLock()
        End Try

    End Sub
    ''' <summary>
    ''' Returns copies made with SetAllValuesFromPDO, which the caller can use after the lock is
    ''' released; each stored entry's fresh flag is cleared once it has been copied.
    ''' </summary>
    Friend Function GetRequestedPDOs() As PDOList
        Dim newColl As New PDOList
        _lockForListOfPDOsForOwner_ContainsData.EnterReadLock()
        Try
            For Each readPDO As PDOData In _listOfPDOsForOwner_ContainsData.pdoColl
                Dim newPDO As New PDOData
                newPDO.SetAllValuesFromPDO(readPDO)
                newColl.Add(newPDO)
                readPDO.fresh = False
            Next

        Finally
            _lockForListOfPDOsForOwner_ContainsData.ExitReadLock()
        End Try
        Return newColl
    End Function
    ''' <summary>
    ''' Fills the result with the stored entries as they are, without the SetAllValuesFromPDO copy
    ''' that GetRequestedPDOs makes.
    ''' </summary>
    Friend Function GetAllPDOs() As PDOList
        Dim newColl As New PDOList
        _lockForListOfPDOsFoundOnBus.EnterReadLock()
        Try
            For Each readPDO As PDOData In _listOfPDOsFoundOnBus.pdoColl
                newColl.Add(readPDO)
            Next

        Finally
            _lockForListOfPDOsFoundOnBus.ExitReadLock()
        End Try
        Return newColl
    End Function
    ''' <summary>
    ''' Only the found-on-bus list is emptied; the requested list keeps its data.
    ''' </summary>
    Friend Sub ClearPDOsOnBus()
        _lockForListOfPDOsFoundOnBus.EnterWriteLock()
        Try
            _listOfPDOsFoundOnBus.pdoColl.Clear()
        Finally
            _lockForListOfPDOsFoundOnBus.ExitWriteLock()
        End Try
    End Sub
    Private Sub EmergencyCallback(ByVal QueNum As Byte, ByVal CanLine As Byte)
        ' Keeps reading until GetEmergencyObj returns True, posting each emergency read to the
        ' owner.
        While True
            Dim newEMCY As New EmergencyReader.Emergency
            If can.GetEmergencyObj(newEMCY) Then
                Exit While
            End If
            ' And evaluates both operands, unlike AndAlso.
            If _emergencyEventDelegate IsNot Nothing And newEMCY IsNot Nothing Then
                _emergencyDelegateOwner.BeginInvoke(_emergencyEventDelegate, New EmergencyEventArgs(newEMCY))
            End If
        End While

    End Sub

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' The locks are disposed only on the first call with disposing True; disposedValue is set
        ' on every call.
        If Not Me.disposedValue Then
            If disposing Then
                If Not IsNothing(_lockForListOfPDOsForOwner_ContainsData) Then _lockForListOfPDOsForOwner_ContainsData.Dispose()
                If Not IsNothing(_lockForListOfPDOsFoundOnBus) Then _lockForListOfPDOsFoundOnBus.Dispose()
                If Not IsNothing(_lockForListOfPDOsToSendToOwner) Then _lockForListOfPDOsToSendToOwner.Dispose()
            End If

        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Do not change or add Overridable to these methods.
    ' Put cleanup code in Dispose(ByVal disposing As Boolean).
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
''' <summary>
''' The owner's handler must match this signature; RxPDOCallback passes it to the owner's
''' BeginInvoke.
''' </summary>
Delegate Sub PDOEventDelegate(ByVal args As PDOEventArgs)
Delegate Sub EmergencyEventDelegate(ByVal args As EmergencyEventArgs)
''' <summary>
''' Carries the PDO read in RxPDOCallback to the owner's delegate.
''' </summary>
Class PDOEventArgs
    Inherits EventArgs
    Public pdo As PDOData
    Sub New(ByRef inData As PDOData)
        pdo = inData
    End Sub
End Class
Class EmergencyEventArgs
    Inherits EventArgs
    Public emcy As EmergencyReader.Emergency
    Sub New(ByRef inEmcy As EmergencyReader.Emergency)
        emcy = inEmcy
    End Sub
End Class
