Imports DALDATOR.Framework.Core.Obsolete.INTERFACEs
Imports System.Reflection
Imports System.ComponentModel
Imports DALDATOR.Framework.Core.Classes
Imports DALDATOR.Framework.Core.Collections
Imports DALDATOR.Framework.Core.Obsolete.Enums
Imports DALDATOR.Framework.Core.Obsolete.EventArgs

Namespace Obsolete.Classes

    ''' <summary>
    ''' Holds at most one port per PORTtype, since Contains compares by type. One of them is the
    ''' selected port, which Open, Close and CleanUp act on.
    ''' </summary>
    <Serializable()> Public Class IMPACPORTCollectionClass
        Inherits DALDATORBaseCollectionClass
        Implements IPORTCollection

#Region " Constructors & Destructors "

        ''' <summary>
        '''     Constructor
        ''' </summary>
        ''' <remarks>
        ''' </remarks>
        Public Sub New()
            'Do Nothing
        End Sub

        ''' <summary>
        '''     Constructor
        ''' </summary>
        ''' <remarks>
        ''' </remarks>
        Public Sub New(ByVal vCollection As ICollection(Of IPORT))
            MyBase.New(If(vCollection Is Nothing, Nothing, New System.Collections.Generic.List(Of Object)(vCollection)))
        End Sub

#End Region

#Region " Methods & Functions "

        ''' <summary>
        '''     Adds a range of elements to the end of the DALDATORBaseCollectionClass.
        ''' </summary>
        ''' <param name="collection"></param>
        ''' <remarks>Assign standard values to the parameter</remarks>
        Public Overloads Sub AddRange(ByVal collection() As IEnumerable(Of IPORT))
            For Each vItems As IEnumerable(Of IPORT) In collection
                For Each vPORT As IPORT In vItems
                    Add(vPORT)
                Next
            Next
        End Sub

        ''' <summary>
        '''     Add a PORT to the collection. Only one PORT of the same type
        '''     is added. If two PORTs with the same type are added to the
        '''     collection, then only the first PORT is kept
        ''' </summary>
        ''' <param name="vPORT">PORT object to be added</param>
        Public Overloads Sub Add(ByVal vPORT As IPORT) Implements IPORTCollection.Add

            ' Matches by type, not by reference. A second port of a type already present is
            ' silently dropped and raises no event.
            If Not Contains(vPORT) Then
                MyBase.Add(vPORT)
                OnPORTAdded(New PORTEventArgs(vPORT))
                ' The port just added is the only one of its type, so it always becomes the
                ' selected port. Any previously selected port is closed first.
                SelectPORTByType(vPORT.Type)
            End If

        End Sub

        ''' <summary>
        '''     Checks if a PORT of a given type is already defined
        '''     in the PORT collection
        ''' </summary>
        ''' <param name="vPORT">PORT identifier</param>
        ''' <returns>True if a PORT of this type is already in the colleciton</returns>
        Public Overloads Function Contains(ByVal vPORT As IPORT) As Boolean Implements IPORTCollection.Contains
            ' vPORT must not be Nothing once the collection has items, because its Type is read
            ' for each comparison.
            For Each item As IPORT In Me
                If item.Type = vPORT.Type Then
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>
        '''     Remove a PORT object from the collection based on its PORT type
        ''' </summary>
        ''' <param name="vPORT">PORT object to be removed</param>
        Public Overloads Sub Remove(ByVal vPORT As IPORT) Implements IPORTCollection.Remove
            ' On an empty collection no removed event is raised. Otherwise the event is raised
            ' after the base removal. Removing the selected port clears SelectedPORT.
            If IsEmpty Then Exit Sub
            MyBase.Remove(vPORT)
            If _vSelectedPORT Is vPORT Then _vSelectedPORT = Nothing
            OnPORTRemoved(New PORTEventArgs(vPORT))
        End Sub

        ''' <summary>
        '''     Removes all the elements from the DALDATORBaseCollectionClass
        ''' </summary>
        ''' <remarks></remarks>
        Public Overloads Sub Clear() Implements IPORTCollection.Clear
            ' Raises no removed events and leaves SelectedPORT as it was.
            MyBase.Clear()
        End Sub

        ''' <summary>
        '''     Close currently selected PORT
        ''' </summary>
        Public Sub Close() Implements IPORTCollection.Close
            ' With no selected port there is nothing to close, so this returns quietly.
            If IsNullOrEmpty(SelectedPORT) Then Exit Sub
            SelectedPORT.Close()
        End Sub

        ''' <summary>
        '''     Open currently selected PORT
        ''' </summary>
        Public Sub Open() Implements IPORTCollection.Open
            ' Needs a selected port, which exists after the first Add or a typed Open. With none,
            ' SelectedPORT is Nothing.
            SelectedPORT.Open()
        End Sub

        ''' <summary>
        '''     Open a TCP/IP connection to a TCP server
        ''' </summary>
        ''' <param name="vPortNumber">Server port number</param>
        ''' <param name="vIP">Server name or IP address</param>
        Public Sub Open(ByVal vPortNumber As Integer, ByVal vIP As String) Implements IPORTCollection.Open
            ' Select before opening, so the previously active port is closed first and Close and
            ' CleanUp then target the Ethernet port. This throws if no Ethernet port was added.
            SelectPORTByType(PORTtype.Ethernet)
            PORTEthernet.Open(vPortNumber, vIP)
        End Sub

        ''' <summary>
        '''     Open a COM PORT
        ''' </summary>
        ''' <param name="vPortName">PORT name</param>
        ''' <param name="vBaudRate">Baud rate</param>
        Public Sub Open(ByVal vPortName As String, ByVal vBaudRate As Integer) Implements IPORTCollection.Open
            ' Same order as the Ethernet overload. This throws if no COM port was added.
            SelectPORTByType(PORTtype.COM)
            PORTCOM.Open(vPortName, vBaudRate)
        End Sub

        ''' <summary>
        '''     Clean up of the selected PORT's output buffer
        ''' </summary>
        Public Sub CleanUp() Implements IPORTCollection.CleanUp
            ' Unlike Close, this does not return quietly without a selected port. The check runs
            ' first.
            CheckIfNullOrEmpty(SelectedPORT, "SelectedPORT")
            SelectedPORT.CleanUp()
        End Sub

        ''' <summary>
        '''     Selects the active PORT based on its type
        ''' </summary>
        ''' <param name="vType">PORT type to be selected</param>
        Public Sub SelectPORTByType(ByVal vType As PORTtype) Implements IPORTCollection.SelectPORTByType
            ' The lookup throws before anything changes, so a failed selection keeps the current
            ' port selected and open.
            Dim vNewPORT As IPORT = GetPORTByEnums(vType)

            ' Selecting the type that is already active does nothing: no close and no event.
            If SelectedPORT Is Nothing OrElse vNewPORT IsNot SelectedPORT Then
                If IsNotNullOrEmpty(SelectedPORT) Then
                    ' The old port is closed before it is replaced, so at most one port is left
                    ' open by switching.
                    _vSelectedPORT.Close()
                End If
                _vSelectedPORT = vNewPORT
                ' The field is set before the event, so handlers reading SelectedPORT see the new
                ' port.
                OnSelectedPORTChanged(New PORTEventArgs(_vSelectedPORT))
            End If

        End Sub

        ''' <summary>
        '''     Get a PORT from the PORT Collection based on the PORT type enumeration
        ''' </summary>
        ''' <param name="vType">PORT type</param>
        ''' <returns>PORT object</returns>
        Private Function GetPORTByEnums(ByVal vType As PORTtype) As IPORT
            ' An empty collection and a missing type are reported with different exceptions.
            If IsNullOrEmpty(Me) Then ExceptionEx.[Throw](New ExNullParamException(BaseClass.ClassName))
            For Each item As IPORT In Me
                If item.Type = vType Then
                    Return item
                End If
            Next
            ' The message names the requested type, for example "PORT type Ethernet".
            ExceptionEx.[Throw](New ExParamNotSupportedException("PORT type {x1}".Replace("x1", vType.ToString)))
            Return Nothing
        End Function

#End Region

#Region " Properties "

        '''<summary>Provides accessor the the Int32-th element within the DALDATORBaseCollectionClass</summary> 
        '''<param name="index">The index within the DALDATORBaseCollectionClass to access</param> 
        <System.Runtime.CompilerServices.IndexerName("Item")> _
        Public Overloads ReadOnly Property Item(ByVal index As Integer) As IMPACPORTClass
            Get
                CheckIfNullOrEmpty(Me)
                ' Items that are not IMPACPORTClass fail this cast.
                Return DirectCast(MyBase.Item(index), IMPACPORTClass)
            End Get
        End Property

        ''' <summary>
        '''     Access to COM PORT
        ''' </summary>
        Public ReadOnly Property PORTCOM() As IPORTCOM Implements IPORTCollection.PORTCOM
            Get
                ' The port is looked up on every access. This throws if no COM port exists.
                Return CType(GetPORTByEnums(PORTtype.COM), IPORTCOM)
            End Get
        End Property

        ''' <summary>
        '''     Access to Ethernet PORT
        ''' </summary>
        Public ReadOnly Property PORTEthernet() As IPORTEthernet Implements IPORTCollection.PORTEthernet
            Get
                Return CType(GetPORTByEnums(PORTtype.Ethernet), IPORTEthernet)
            End Get
        End Property
#End Region

#Region " Events "
        Public Event _EPORTAdded(ByVal sender As Object, ByVal e As PORTEventArgs) Implements IPORTCollectionEvent._EPORTAdded
        ''' <summary>Raises the IPORTCollection.[event] _EPORTAdded.</summary>
        Protected Sub OnPORTAdded(ByVal e As PORTEventArgs) Implements IPORTCollectionEvent.OnPORTAdded
            ' Debug calls are compiled out without DEBUG, arguments included. Here the collection
            ' is the message and the method name with the port is the category.
            Debug.WriteLine(Me, MethodBase.GetCurrentMethod.Name & "=" & e.PORTImpl.ToString)
            RaiseEvent _EPORTAdded(Me, e)
        End Sub
        Public Event _EPORTRemoved(ByVal sender As Object, ByVal e As PORTEventArgs) Implements IPORTCollectionEvent._EPORTRemoved
        ''' <summary>Raises the IPORTCollection.[event] _EPORTRemoved.</summary>
        Protected Sub OnPORTRemoved(ByVal e As PORTEventArgs) Implements IPORTCollectionEvent.OnPORTRemoved
            Debug.WriteLine(Me, MethodBase.GetCurrentMethod.Name & "=" & e.PORTImpl.ToString)
            RaiseEvent _EPORTRemoved(Me, e)
        End Sub
        Public Event _ESelectedPORTChanged(ByVal sender As Object, ByVal e As PORTEventArgs) Implements IPORTCollectionEvent._ESelectedPORTChanged
        ''' <summary>Raises the IPORTCollection.[event] _ESelectedPORTChanged.</summary>
        Protected Sub OnSelectedPORTChanged(ByVal e As PORTEventArgs) Implements IPORTCollectionEvent.OnSelectedPORTChanged
            Debug.WriteLine(Me, MethodBase.GetCurrentMethod.Name & "=" & e.PORTImpl.ToString)
            RaiseEvent _ESelectedPORTChanged(Me, e)
        End Sub
#End Region

#Region " Public Members "

        ''' <summary>
        ''' Stays Nothing until the first port is added or a type is selected.
        ''' </summary>
        Public ReadOnly Property SelectedPORT() As IPORT Implements IPORTCollection.SelectedPORT
            Get
                Return _vSelectedPORT
            End Get
        End Property
#End Region

#Region " Private Members "

        Private _vSelectedPORT As IPORT
#End Region

        Public Overrides Sub Dispose()

            ' Repeated Dispose calls do nothing.
            If IsDisposed Then Exit Sub

            ' Dispose of other contained object references.
            Close()

            MyBase.Dispose()

        End Sub

        Public Overrides Function ToString() As String
            Return MyBase.ToString
        End Function

        Public Function ToArray() As IPORT()

            Dim listOf As New List(Of IPORT)

            For Each item In Me
                listOf.Add(DirectCast(item, IPORT))
            Next

            Return listOf.ToArray

        End Function
    End Class

End Namespace
