' Keeps a list of ports with at most one per PORTtype, and tracks one selected port that Close,
' Open and CleanUp act on. Add appends a port only if its type is new, raises the added event,
' then selects it, so the most recently accepted port becomes the selection and the previous one
' is closed. Remove clears the selection when it removes the selected instance, then raises the
' removed event. Type lookups go through GetPORTByEnums, which PORTCOM, PORTEthernet, the typed
' Open overloads and SelectPORTByType all depend on.
Option Explicit On
Option Strict On

Imports DALDATOR.Core.Obsolete.EventArgs
Imports DALDATOR.Core.Obsolete.Enums
Imports DALDATOR.Core.Obsolete.INTERFACEs
Imports DALDATOR.Core.Classes

Namespace Obsolete.Classes
<System.Serializable()> Public Class IMPACPORTCollectionClass
    Inherits DALDATOR.Core.Classes.DALDATORBaseCollectionClass
    Implements IPORTCollection

    ''' <summary>
    ''' Set only through SelectPORTByType, and reset to Nothing by Remove when the removed instance
    ''' is the selected one.
    ''' </summary>
    Private _vSelectedPORT As IPORT

#Region "Properties"
    ' *************************************************************************
    '   Properties
    ' *************************************************************************
    ''' <summary>
    ''' prot collection
    ''' </summary>
    Default Public Overloads ReadOnly Property Item(ByVal index As Integer) As IMPACPORTClass Implements IPORTCollection.Item
        Get
            ' The collection is checked before indexing; the cast then requires the stored entry
            ' to be an IMPACPORTClass.
            CheckIfNullOrEmpty(Me)
            Return CType(MyBase.Item(index), IMPACPORTClass)
        End Get
    End Property
    ''' <summary>
    ''' Returns PORTCOM
    ''' </summary>
    Public ReadOnly Property PORTCOM() As IPORTCOM Implements IPORTCollection.PORTCOM
        Get
            '## returns PORTCOM
            Return CType(GetPORTByEnums(PORTtype.COM), IPORTCOM)
        End Get
    End Property
    ''' <summary>
    ''' Returns PORTEthernet
    ''' </summary>
    Public ReadOnly Property PORTEthernet() As IPORTEthernet Implements IPORTCollection.PORTEthernet
        Get
            '## returns PORTEthernet
            Return CType(GetPORTByEnums(PORTtype.Ethernet), IPORTEthernet)
        End Get
    End Property
    Public ReadOnly Property SelectedPORT() As IPORT Implements IPORTCollection.SelectedPORT
        Get
            Return _vSelectedPORT
        End Get
    End Property

#End Region

#Region "Event declarations"

    Public Event _EPORTAdded As IPORTCollectionEvent._EPORTAddedEventHandler Implements IPORTCollectionEvent._EPORTAdded
    Protected Sub OnPORTAdded(e As PORTEventArgs) Implements IPORTCollectionEvent.OnPORTAdded
        ' Debug.WriteLine runs only in debug builds; the event itself always reaches subscribers,
        ' with this collection as sender.
        Debug.WriteLine(Me, System.Reflection.MethodBase.GetCurrentMethod.Name & "=" & e.PORTImpl.ToString)
        RaiseEvent _EPORTAdded(Me, e)
    End Sub

    Public Event _EPORTRemoved As IPORTCollectionEvent._EPORTRemovedEventHandler Implements IPORTCollectionEvent._EPORTRemoved
    Protected Sub OnPORTRemoved(e As PORTEventArgs) Implements IPORTCollectionEvent.OnPORTRemoved
        Debug.WriteLine(Me, System.Reflection.MethodBase.GetCurrentMethod.Name & "=" & e.PORTImpl.ToString)
        RaiseEvent _EPORTRemoved(Me, e)
    End Sub

    Public Event _ESelectedPORTChanged As IPORTCollectionEvent._ESelectedPORTChangedEventHandler Implements IPORTCollectionEvent._ESelectedPORTChanged
    Protected Sub OnSelectedPORTChanged(e As PORTEventArgs) Implements IPORTCollectionEvent.OnSelectedPORTChanged
        Debug.WriteLine(Me, System.Reflection.MethodBase.GetCurrentMethod.Name & "=" & e.PORTImpl.ToString)
        RaiseEvent _ESelectedPORTChanged(Me, e)
    End Sub

#End Region


#Region "Methods"
    ' *************************************************************************
    '   Methods
    ' *************************************************************************

#Region "Management"
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Ctor from collection
    ''' </summary>
    Public Sub New(ByVal vCollection As ICollection(Of IPORT))
        MyBase.New(If(vCollection Is Nothing, Nothing, New System.Collections.Generic.List(Of Object)(vCollection)))
    End Sub

#End Region

#Region "Management Collection"

    ''' <summary>
    ''' Flattens an array of sequences and sends each port through Add. Ports whose type is already
    ''' present are skipped, and each accepted port becomes selected in turn, so the last accepted
    ''' one ends up selected.
    ''' </summary>
    Public Overloads Sub AddRange(ByVal collection() As System.Collections.Generic.IEnumerable(Of IPORT)) Implements IPORTCollection.AddRange

        For Each vItems As System.Collections.Generic.IEnumerable(Of IPORT) In collection
            For Each vPORT As IPORT In vItems
                Me.Add(vPORT)
            Next
        Next
    End Sub

    Public Overloads Sub Add(ByVal vPORT As IPORT) Implements IPORTCollection.Add
        '## check if already initialized
        If Me.Contains(vPORT) = True Then
            Exit Sub
        End If
        MyBase.Add(CType(vPORT, Object))     'Collection

        OnPORTAdded(New PORTEventArgs(vPORT))
        ' Example: COM is selected and an Ethernet port is added. Ethernet is appended and the
        ' added event fires, then COM is closed and Ethernet becomes selected with a changed
        ' event.
        Call SelectPORTByType(vPORT.Type)
    End Sub

    ''' <summary>
    ''' Matches on Type only, and each stored entry is cast to IPORT while iterating.
    ''' </summary>
    Public Overloads Function Contains(ByVal vPORT As IPORT) As Boolean Implements IPORTCollection.Contains
        For Each Item As IPORT In Me
            If Item.Type = vPORT.Type Then
                Return True
            End If
        Next
        Return False
    End Function
    Public Sub Remove(ByVal vPORT As IPORT) Implements IPORTCollection.Remove
        If Me.IsEmpty = True Then
            Exit Sub
        End If

        ' Removal goes by the stored instance, unlike Contains, which matches by Type. The
        ' selection is cleared before the removed event fires, so handlers see the updated
        ' SelectedPORT.
        MyBase.Remove(CType(vPORT, Object))     'Collection
        If _vSelectedPORT Is vPORT Then _vSelectedPORT = Nothing

        OnPORTRemoved(New PORTEventArgs(vPORT))
    End Sub
    Public Shadows Sub Clear() Implements IPORTCollection.Clear
        MyBase.Clear()
    End Sub

#End Region


    ''' <summary>
    ''' Close does nothing when there is no selection. The parameterless Open below calls
    ''' SelectedPORT directly, so a port must already be selected.
    ''' </summary>
    Public Sub Close() Implements IPORTCollection.Close
        If IsNullOrEmpty(SelectedPORT) = True Then Exit Sub
        '## close selected port
        SelectedPORT.Close()
    End Sub
    Public Sub Open() Implements IPORTCollection.Open
        '## open selected port
        SelectedPORT.Open()
    End Sub

    ''' <summary>
    ''' Open Port
    ''' </summary>
    Public Sub Open(ByVal vPortNumber As Integer, ByVal vIP As String) Implements IPORTCollection.Open
        '## select port
        Call SelectPORTByType(PORTtype.Ethernet)
        '## open port
        PORTEthernet.Open(vPortNumber, vIP)
    End Sub
    ''' <summary>
    ''' Open Port
    ''' </summary>
    Public Sub Open(ByVal vPortName As String, vBaudRate As Integer) Implements IPORTCollection.Open
        '## select port
        Call SelectPORTByType(PORTtype.COM)
        '## open port
        PORTCOM.Open(vPortName, vBaudRate)
    End Sub

    ''' <summary>
    ''' The selected port is checked, under the name "SelectedPORT", before cleanup is passed to it.
    ''' </summary>
    Public Sub CleanUp() Implements IPORTCollection.CleanUp
        CheckIfNullOrEmpty(Me.SelectedPORT, "SelectedPORT")
        '## make cleanup on selected port
        SelectedPORT.CleanUp()
    End Sub
    ''' <summary>
    ''' If no port of vType exists, GetPORTByEnums throws and the selection is left as it was.
    ''' Requesting the port that is already selected does nothing. Any other change closes the old
    ''' port first, then raises the changed event.
    ''' </summary>
    Public Sub SelectPORTByType(ByVal vType As PORTtype) Implements IPORTCollection.SelectPORTByType
        Dim vPort As IPORT = GetPORTByEnums(vType)

        If Me.SelectedPORT Is Nothing OrElse vPort IsNot Me.SelectedPORT Then
            If IsNotNullOrEmpty(Me.SelectedPORT) = True Then
                '## change to Port
                _vSelectedPORT.Close()
            End If
            _vSelectedPORT = vPort
            OnSelectedPORTChanged(New PORTEventArgs(_vSelectedPORT))
        End If
    End Sub
    ''' <summary>
    ''' Returns the first port whose Type matches. Both an empty collection and a missing type go to
    ''' ExceptionEx.Throw; the final Return Nothing runs only if that call returns.
    ''' </summary>
    Private Function GetPORTByEnums(ByVal vType As PORTtype) As IPORT
        If IsNullOrEmpty(Me) Then ExceptionEx.Throw(New ExNullParamException(BaseClass.ClassName))
        '## find port
        For Each vPort As IPORT In Me
            If vPort.Type = vType Then Return vPort
        Next
        ExceptionEx.Throw(New ExParamNotSupportedException("PORT type {x1}".Replace("x1", vType.ToString)))
        Return Nothing
    End Function

#Region "Overrides"

    ''' <summary>
    ''' The IsDisposed guard makes repeated calls no-ops, and the selected port is closed before the
    ''' base class disposes the list.
    ''' </summary>
    Public Overrides Sub Dispose()
        '## check if already disposed
        If IsDisposed = True Then Exit Sub
        Me.Close()
        MyBase.Dispose()
    End Sub

    Public Overrides Function ToString() As String
        Return MyBase.ToString
    End Function
#End Region


    ''' <summary>
    ''' Shadows hides the base ToArray, so a caller holding a base-typed reference gets the base
    ''' version. Every entry is cast to IPORT here.
    ''' </summary>
    Public Shadows Function ToArray() As IPORT()
        Dim arr As New List(Of IPORT)
        For Each item As Object In Me
            arr.Add(CType(item, IPORT))
        Next
        Return arr.ToArray
    End Function

#End Region

End Class
End Namespace
