' Keeps a list of device objects that every member treats as Py, and adds connection, lookup and
' bulk-removal helpers on top of List. All enumeration goes through the shadowed GetEnumerator,
' which returns a snapshot taken under a lock that Add and Remove also take. Add, Remove,
' RemoveAt, RemoveRange and RemoveAll all end in the locked Remove or locked base Add. RemoveAll
' raises begin, progress and completed events, and a progress handler can stop it. Dispose runs
' the derived Disposing hook, then clears and disposes the items, then raises OnDisposed once.
Imports DALDATOR.APN

''' <summary>
''' COLLECTION base for the <see cref="PyCollection(Of T)"></see> type
''' </summary>
<System.Serializable()>
<System.Diagnostics.DebuggerDisplay("{ToString}")>
<System.ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))>
Public MustInherit Class PyCollection(Of T)
    Inherits System.Collections.Generic.List(Of T)
    Implements Interfaces.IDisposable

    ''' <summary>
    ''' For Each walks a copy: the discovery, connect, read and DoEvents threads fill, empty and walk
    ''' the same collection at once, and List's own enumerator throws once the list changed. The
    ''' copy is taken, and items are added and removed, under one lock: List's ToArray beside an Add
    ''' or a Remove threw or held Nothing in place of an item.
    ''' </summary>
    Public Shadows Function GetEnumerator() As IEnumerator(Of T)
        SyncLock _itemsLock
            Return DirectCast(ToArray(), IEnumerable(Of T)).GetEnumerator()
        End SyncLock
    End Function
    ''' <summary>
    ''' Shared, so every PyCollection instance with the same type argument T uses this one lock
    ''' object.
    ''' </summary>
    Private Shared ReadOnly _itemsLock As New Object

#Region " DESTRUCTOR "

    ''' <summary>
    ''' implemented by derived classes to
    ''' dispose other interfacing RESOURCES that should be disposed before this class
    ''' </summary>
    Protected MustOverride Sub Disposing()
    ''' <summary>
    ''' implemented by derived classes to handle the "Disposed" event 
    ''' </summary>
    Protected Friend MustOverride Sub OnDisposed(e As System.EventArgs)
    ''' <summary>
    ''' releases RESOURCES and begins 
    ''' suppression of FINALIZATION
    ''' </summary>
    Public Overridable Sub Dispose() Implements Interfaces.IDisposable.Dispose
        ' Dispose(True) runs the Disposing hook and Clear(True) before the collection is marked
        ' disposed.
        Me.Dispose(True)
        System.GC.SuppressFinalize(Me)
    End Sub
    ''' <summary>
    ''' A collection disposes at once; DeviceCollection overrides this with its loop.
    ''' </summary>
    Public Overridable Function DisposeAsync() As Boolean Implements Interfaces.IDisposable.DisposeAsync
        Me.Dispose()
        Return False
    End Function
    ''' <summary>
    ''' disposes for real!
    ''' </summary>
    Protected Sub Dispose(disposing As Boolean)
        ' A second Dispose call skips the logging, the cleanup and OnDisposed, and only briefly
        ' sets _disposing.
        If (Not Me._disposed) Then
            If (disposing) Then
                DALDATOR.MyLogger.DllApiDebugger.WriteLine(MyLogger.DllApiDebugger.Filter.Debug, "... Disposing {0}", ToString)
            End If
        End If

        ' _disposing stays True while Disposing() and Clear(True) run, so ToString reports
        ' "<Disposing...>" during cleanup.
        Me._disposing = disposing

        If (Not Me._disposed) Then
            If (disposing) Then
                Me.Disposing()
                Me.Clear(True)
            End If
        End If

        Me._disposing = False


        If (Not Me._disposed) Then
            ' The flag is set before OnDisposed runs, so IsDisposed already returns True inside
            ' that handler.
            Me._disposed = True
            Me.OnDisposed(EventArgs.Empty)
            DALDATOR.MyLogger.DllApiDebugger.WriteLine(MyLogger.DllApiDebugger.Filter.Debug, "Disposed DONE!")
        End If

    End Sub

    ''' <summary>
    ''' Gets whether Me entity has already called Dispose() or DisposeAsync()
    ''' </summary>
    Public ReadOnly Property IsDisposed() As Boolean Implements Interfaces.IDisposable.IsDisposed
        <System.Diagnostics.DebuggerNonUserCode()>
        Get
            Return Me._disposed
        End Get
    End Property
    ''' <summary>
    ''' Gets whether disposing is in process
    ''' </summary>
    Public ReadOnly Property IsDisposing() As Boolean Implements Interfaces.IDisposable.IsDisposing
        <System.Diagnostics.DebuggerNonUserCode()>
        Get
            Return Me._disposing
        End Get
    End Property
    ''' <summary>
    ''' remembers whether Me entity is in its DISPOSING process or not
    ''' </summary>
    Private _disposing As Boolean

    Private _disposed As Boolean

#End Region

#Region " CONNECTION "

    Public Overridable ReadOnly Property AllConnected() As Boolean
        <System.Diagnostics.DebuggerNonUserCode()>
        Get
            ' An empty collection counts as not all connected, not as vacuously connected.
            If Me.Count = 0 Then Return False
            For Each item As T In Me
                If Me.ToPy(item).IsConnected = False Then
                    Return False
                End If
            Next
            Return True
        End Get
    End Property
    Public Overridable ReadOnly Property AnyConnected() As Boolean
        <System.Diagnostics.DebuggerNonUserCode()>
        Get
            ' An empty collection returns False.
            For Each item As T In Me
                If Me.ToPy(item).IsConnected = True Then
                    Return True
                End If
            Next
            Return False
        End Get
    End Property
    Public Overridable ReadOnly Property AnyConnecting() As Boolean
        <System.Diagnostics.DebuggerNonUserCode()>
        Get
            For Each item As T In Me
                If Me.ToPy(item).Connecting = True Then
                    Return True
                End If
            Next
            Return False
        End Get
    End Property
    Public Overridable Sub Connect(Optional throwExceptionOnFailedConnection As Boolean = True)
        ' Devices are connected one after another in snapshot order; an exception from one Connect
        ' ends the loop and leaves the later devices untouched.
        For Each device As T In Me
            Me.ToPy(device).Connect(throwExceptionOnFailedConnection)
        Next
    End Sub
    Public Overridable Sub Disconnect()
        For Each device As T In Me
            Me.ToPy(device).Disconnect()
        Next
    End Sub

#End Region

#Region " Supported Params "

    ''' <summary>
    ''' The parameter lists of all devices are concatenated in collection order, with duplicates
    ''' kept.
    ''' </summary>
    Public Overridable ReadOnly Property AllSupportedParameters() As ParameterData()
        Get
            Dim lst As New System.Collections.Generic.List(Of ParameterData)
            Try
                For Each item As T In Me
                    lst.AddRange(Me.ToPy(item).SupportedParameters)
                Next
                Return lst.ToArray
            Finally
                lst = Nothing
            End Try
        End Get
    End Property

#End Region

#Region " CONSTRUCTOR "

    ''' <summary>
    ''' initializes a new instance of the PyCollection class
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Friend Sub New()
    End Sub

#End Region

#Region " TO STRING "

    ''' <summary>
    ''' returns the count and the APNs type
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim s As String = ""
        Try
            ' For a T named Py, two items give "(2) Pys", while one or zero items give "(1) Py" or
            ' "(0) Py".
            If Me.Count > 1 Then
                s = String.Format("({0}) {1}s", Me.Count, GetType(T).Name)
            Else
                s = String.Format("({0}) {1}", Me.Count, GetType(T).Name)
            End If
        Finally
            ' Runs in Finally, so the state suffix is added even if formatting throws.
            If Me.IsDisposing Then
                s = String.Format("{0} <Disposing...>", s)
            ElseIf Me.IsDisposed Then
                s = String.Format("{0} <Disposed>", s)
            End If
        End Try
        Return s
    End Function

#End Region

#Region " FIND "

    Public Overridable Function FindBySettings(settings As Settings) As T
        ' The baud rate is converted to a string here and parsed back with CDbl in the overload.
        Return Me.FindBySettings(settings.PortName, settings.DeviceAddress, CStr(settings.Baudrate), settings.SensorAddress)
    End Function

    ''' <summary>
    ''' Returns the first item whose port, baud rate, device address and sensor address all match by
    ''' value, or Nothing when none match; an item that is not a Py throws InvalidCastException.
    ''' </summary>
    Public Overridable Function FindBySettings(port As String, devadr As String, baud As String, senadr As String) As T
        For Each item As Object In Me
            Dim dev As Py = DirectCast(item, Py)
            If dev.Settings.PortName = port AndAlso dev.Settings.Baudrate = CDbl(baud) AndAlso dev.Settings.DeviceAddress = devadr AndAlso dev.Settings.SensorAddress = senadr Then
                Return CType(item, T)
            End If
            dev = Nothing
        Next
        Return Nothing
    End Function

#End Region

#Region " ADD "

    Public Overridable Shadows Sub AddRange(collection As System.Collections.Generic.IEnumerable(Of T))
        For Each item As T In collection
            ' Each added item is connected, but failed connections never throw here.
            Me.Add(item, True, False)
        Next
    End Sub

    ''' <summary>
    ''' Returns False without connecting when the item is already present, which keeps the list free
    ''' of duplicates. It connects only items that are not already connected.
    ''' </summary>
    Public Overridable Shadows Function Add(obj As T, Optional andTryToConnectIt As Boolean = True, Optional throwExceptionOnFailedConnection As Boolean = False) As Boolean
        If MyBase.Contains(obj) Then
            Return False
        End If
        SyncLock _itemsLock
            MyBase.Add(obj)
        End SyncLock
        If andTryToConnectIt AndAlso Not Me.ToPy(obj).IsConnected Then
            Me.ToPy(obj).Connect(throwExceptionOnFailedConnection)
        End If
        Return True
    End Function

#End Region

#Region " INDEX "

    Public Overloads Function IndexOf(settings As Settings) As Integer
        Dim index As Integer = -1
        ' The index counts positions in the snapshot being walked.
        For Each item As T In Me
            index += 1
            ' Matches by reference (Is), unlike FindBySettings, which compares the setting values.
            If Me.ToPy(item).Settings Is settings Then
                Return index
            End If
        Next
        Return -1
    End Function

    Public Overloads Function Contains(settings As Settings) As Boolean
        Return Me.IndexOf(settings) > -1
    End Function

#End Region

#Region " EVENT: REMOVE ALL: BEGIN "

    Public Event RemoveAllBegin(sender As Object, e As System.EventArgs)
    Protected Friend Overridable Sub OnRemoveAllBegin(ByVal e As System.EventArgs)
        Me.RaiseRemoveAllBegin(e)
    End Sub
    Protected Friend Overridable Sub RaiseRemoveAllBegin(ByVal e As System.EventArgs)
        RaiseEvent RemoveAllBegin(Me, e)
    End Sub

#End Region

#Region " EVENT: REMOVING ALL "

    Public Event RemoveAllProgressed(sender As Object, e As ProgressedEventArgs)
    ''' <summary>
    ''' Returns the same args object so RemoveAll can read a Cancel flag set by a handler.
    ''' </summary>
    Protected Friend Overridable Function OnRemoveAllProgressed(ByVal e As ProgressedEventArgs) As ProgressedEventArgs
        Me.RaiseRemoveAllProgressed(e)
        Return e
    End Function
    Protected Friend Overridable Sub RaiseRemoveAllProgressed(e As ProgressedEventArgs)
        RaiseEvent RemoveAllProgressed(Me, e)
    End Sub

#End Region

#Region " EVENT: REMOVE ALL: COMPLETED "

    Public Event RemoveAllCompleted(sender As Object, e As System.EventArgs)
    Protected Friend Overridable Sub OnRemoveAllCompleted(ByVal e As System.EventArgs)
        Me.RaiseRemoveAllCompleted(e)
    End Sub
    Protected Friend Overridable Sub RaiseRemoveAllCompleted(ByVal e As System.EventArgs)
        RaiseEvent RemoveAllCompleted(Me, e)
    End Sub

#End Region

#Region " REMOVE ALL "

    Public Overridable ReadOnly Property RemoveAllRunning As Boolean
        <System.Diagnostics.DebuggerNonUserCode()>
        Get
            Return Me._removing
        End Get
    End Property
    Private _removing As Boolean

    ''' <summary>
    ''' Clears through RemoveAll with no predicate, raising the same begin, progress and completed
    ''' events.
    ''' </summary>
    Public Overridable Shadows Sub Clear(disposeitems As Boolean)
        Me.RemoveAll(Nothing, disposeitems)
    End Sub

    ''' <summary>
    ''' Returns the number of items actually removed. With an empty list the loop body never runs,
    ''' so there is no division by a zero total.
    ''' </summary>
    Public Overridable Shadows Function RemoveAll(Optional match As System.Predicate(Of T) = Nothing, Optional disposeitems As Boolean = False) As Integer
        DALDATOR.MyLogger.DllApiDebugger.WriteLine(MyLogger.DllApiDebugger.Filter.Debug, "... RemoveAll({0}) {1}", disposeitems.ToString, ToString)
        Dim removed As Integer = 0
        Me._removing = True
        Dim progressed As Integer = 0
        Dim total As Integer = Me.Count
        Me.OnRemoveAllBegin(EventArgs.Empty)

        Dim restart As Boolean
        Dim skip As Integer = 0
        Do
            restart = False
            ' Each pass handles only the first item not yet examined and then restarts the For Each, because
            ' removing from the list during enumeration would make the enumerator throw.
            Dim seen As Integer = 0
            For Each item As T In Me
                seen += 1
                If seen <= skip Then Continue For
                ' A Nothing predicate takes every item.
                Dim taken As Boolean = match Is Nothing OrElse match(item)
                ' An item is disposed before it is removed, and only when it is taken and
                ' implements the interface.
                If disposeitems AndAlso taken AndAlso TypeOf item Is Interfaces.IDisposable Then
                    DirectCast(item, Interfaces.IDisposable).Dispose()
                End If
                ' If Remove returns False because the item is already gone, skip stays unchanged;
                ' the next pass no longer sees that item, so nothing is counted twice.
                If taken AndAlso Me.Remove(item) Then
                    removed += 1
                ElseIf Not taken Then
                    skip += 1
                End If
                progressed += 1
                ' Progress is handled items over the starting count. In the [A,B,C] example the
                ' steps are 33, 67 and 100.
                If Me.OnRemoveAllProgressed(New ProgressedEventArgs(Nothing, CInt(progressed / total * 100), False)).Cancel Then
                    ' Cancelling leaves restart False, so the Do loop ends and the remaining items
                    ' stay.
                    Exit For
                End If
                restart = True
                Exit For
            Next
        Loop While restart

        Me._removing = False
        Me.OnRemoveAllCompleted(EventArgs.Empty)
        Return removed
    End Function

#End Region

#Region " REMOVE "

    Public Overridable Shadows Sub RemoveAt(index As Integer)
        ' An index outside 0 to Count-1 matches nothing and returns silently instead of throwing
        ' as List.RemoveAt does.
        For i As Integer = 0 To Me.Count - 1
            If i = index Then
                ' Removes by value through the locked Remove. Add blocks duplicates, so this is
                ' the item at that index.
                Me.Remove(MyBase.Item(i))
                Exit Sub
            End If
        Next
    End Sub

    Public Overridable Shadows Sub RemoveRange(index As Integer, count As Integer)
        Dim removedCount As Integer = 0
        Dim restart As Boolean
        Do
            restart = False
            ' Each pass removes the item now sitting at index, because later items shift down. For
            ' example, index 1 and count 2 on [A,B,C,D] remove B, then C, leaving [A,D]. If the
            ' list runs out first, fewer items are removed and no exception is thrown.
            For i As Integer = 0 To Me.Count - 1
                If i >= index AndAlso removedCount < count Then
                    Me.Remove(MyBase.Item(i))
                    removedCount += 1
                    restart = True
                    Exit For
                End If
            Next
        Loop While restart
    End Sub

    Public Overridable Shadows Function Remove(obj As T) As Boolean
        Dim result As Boolean
        SyncLock _itemsLock
            result = MyBase.Remove(obj)
        End SyncLock
        Return result
    End Function

#End Region

#Region " ITEMS "

    Protected Friend Overridable ReadOnly Property FirstItem As T
        <System.Diagnostics.DebuggerNonUserCode()>
        Get
            ' Both FirstItem and LastItem return Nothing for an empty list instead of throwing.
            If Me.Count = 0 Then
                Return Nothing
            End If
            Return MyBase.Item(0)
        End Get
    End Property

    Protected Friend Overridable ReadOnly Property LastItem As T
        <System.Diagnostics.DebuggerNonUserCode()>
        Get
            If Me.Count = 0 Then
                Return Nothing
            End If
            Return MyBase.Item(Me.Count - 1)
        End Get
    End Property

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function ToPy(obj As T) As Py
        ' The CObj step is needed because T has no constraint that allows a direct cast to Py. An
        ' item that is not a Py throws InvalidCastException.
        Return DirectCast(CObj(obj), Py)
    End Function

#End Region

End Class
