' Keeps at most one port per PORTtype, tracks a single selected port and routes Open, Close and
' CleanUp to it. Adding a port of a new type makes it the selected one. SelectPORTByType closes
' the previous selection whenever the type changes, so switching through this collection leaves
' only the newest choice opened by it. Lookups by type go through GetPORTByEnums, which throws
' when the collection is empty or lacks that type. Add, Remove and selection changes each write a
' debug line and then raise a matching event.
Imports DALDATOR.Framework.Core.Classes
Imports DALDATOR.Framework.Core.Obsolete.Enums
Imports DALDATOR.Framework.Core.Obsolete.INTERFACEs
Imports DALDATOR.Framework.Core.Obsolete.EventArgs
Imports System.Reflection

Namespace Obsolete.Classes

    <Serializable()> _
    Public Class IMPACPORTCollectionClass
        Inherits DALDATORBaseCollectionClass
        Implements IPORTCollection

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal vCollection As ICollection(Of IPORT))
            ' A null argument is passed on as Nothing. Otherwise the items are copied into a
            ' List(Of Object) for the base constructor.
            MyBase.New(If(vCollection Is Nothing, Nothing, New System.Collections.Generic.List(Of Object)(vCollection)))
        End Sub

        ''' <summary>
        ''' Flattens each sequence in order through Add. Duplicates by type are skipped, and each
        ''' newly added type in turn becomes the selection.
        ''' </summary>
        Public Overloads Sub AddRange(ByVal collection() As IEnumerable(Of IPORT)) Implements IPORTCollection.AddRange
            For Each vItems As IEnumerable(Of IPORT) In collection
                For Each lPORT As IPORT In vItems
                    Me.Add(lPORT)
                Next
            Next
        End Sub

        Public Overloads Sub Add(ByVal vPORT As IPORT) Implements IPORTCollection.Add
            ' Duplicates are judged by Type, not by reference: adding a second COM port is
            ' silently ignored and raises no event.
            If Not Me.Contains(vPORT) Then
                MyBase.Add(vPORT)
                Me.OnPORTAdded(New PORTEventArgs(vPORT))

                ' Select de actual Port
                Me.SelectPORTByType(vPORT.Type())
            End If
        End Sub

        Public Overloads Function Contains(ByVal vPORT As IPORT) As Boolean Implements IPORTCollection.Contains
            For Each lPORT As IPORT In Me
                If lPORT.Type = vPORT.Type Then Return True
            Next
            Return False
        End Function

        Public Overloads Sub Remove(ByVal vPORT As IPORT) Implements IPORTCollection.Remove
            If Me.IsEmpty = True Then Exit Sub

            MyBase.Remove(vPORT)
            ' Clears the selection only when the exact selected instance is removed, so
            ' SelectedPORT does not keep pointing at it.
            If _vSelectedPORT Is vPORT Then _vSelectedPORT = Nothing
            Me.OnPORTRemoved(New PORTEventArgs(vPORT))
        End Sub

        Public Shadows Sub Clear() Implements IPORTCollection.Clear
            MyBase.Clear()
            ' Resets the selection along with the contents. No removal event is raised here.
            _vSelectedPORT = Nothing
        End Sub

        Public Sub Close() Implements IPORTCollection.Close
            If Basics.IsNullOrEmpty(Me.SelectedPORT) = True Then Exit Sub
            Me.SelectedPORT.Close()
        End Sub

        Public Sub Open() Implements IPORTCollection.Open
            ' Requires a port to have been selected first, normally by Add or SelectPORTByType.
            Me.SelectedPORT.Open()
        End Sub

        Public Sub Open(ByVal vPortNumber As Integer, ByVal vIP As String) Implements IPORTCollection.Open
            ' Selecting first closes a selected COM port before the Ethernet port is opened.
            ' PORTEthernet then looks up the same port again by type.
            Me.SelectPORTByType(PORTtype.Ethernet)
            Me.PORTEthernet.Open(vPortNumber, vIP)
        End Sub

        Public Sub Open(ByVal vPortName As String, ByVal vBaudRate As Integer) Implements IPORTCollection.Open
            ' Mirrors the Ethernet overload: any selected Ethernet port is closed before the COM
            ' port is opened with the given name and baud rate.
            Me.SelectPORTByType(PORTtype.COM)
            Me.PORTCOM.Open(vPortName, vBaudRate)
        End Sub

        Public Sub CleanUp() Implements IPORTCollection.CleanUp
            Basics.CheckIfNullOrEmpty(Me.SelectedPORT, "SelectedPORT")
            Me.SelectedPORT.CleanUp()
        End Sub

#Region "SelectPORTByType"

        Private _vSelectedPORT As IPORT

        Public Sub SelectPORTByType(ByVal vType As PORTtype) Implements IPORTCollection.SelectPORTByType

            Dim lPORT As IPORT = Me.GetPORTByEnums(vType)

            ' Only a change of type counts. With COM selected, asking for COM does nothing, while
            ' asking for Ethernet closes the COM port, stores the Ethernet one and raises the
            ' changed event.
            If Me.SelectedPORT Is Nothing OrElse lPORT.Type <> Me.SelectedPORT.Type Then

                If Basics.IsNotNullOrEmpty(Me.SelectedPORT) Then
                    _vSelectedPORT.Close()
                End If

                _vSelectedPORT = lPORT
                Me.OnSelectedPORTChanged(New PORTEventArgs(_vSelectedPORT))
            End If

        End Sub

#End Region

#Region "GetPORTByEnum"

        ''' <summary>
        ''' Scans linearly and returns the first port of the requested type. PORTCOM, PORTEthernet
        ''' and SelectPORTByType all depend on it.
        ''' </summary>
        Private Function GetPORTByEnums(ByVal vType As PORTtype) As IPORT

            ' Check
            If Basics.IsNullOrEmpty(Me) Then
                ExceptionEx.Throw(New ExNullParamException(Me.BaseClass.ClassName))
            End If
            For Each lPORT As IPORT In Me
                If lPORT.Type = vType Then
                    Return lPORT
                End If
            Next

            ' The message is built by replacing x1 in the template, so for COM it reads "PORT type
            ' {COM}" with the braces kept.
            ExceptionEx.Throw(New ExParamNotSupportedException("PORT type {x1}".Replace("x1", vType.ToString)))
            Return Nothing

        End Function

#End Region

#Region "Methods"

        Public Shadows ReadOnly Property Item(ByVal index As Integer) As IMPACPORTClass Implements IPORTCollection.Item
            Get
                Basics.CheckIfNullOrEmpty(Me)
                Return DirectCast(MyBase.Item(index), IMPACPORTClass)
            End Get
        End Property

        Public ReadOnly Property PORTCOM() As IPORTCOM Implements IPORTCollection.PORTCOM
            Get
                ' The port found for COM is converted to IPORTCOM, so the stored COM port must
                ' implement that interface.
                Return Me.GetPORTByEnums(PORTtype.COM)
            End Get
        End Property

        Public ReadOnly Property PORTEthernet() As IPORTEthernet Implements IPORTCollection.PORTEthernet
            Get
                Return Me.GetPORTByEnums(PORTtype.Ethernet)
            End Get
        End Property

        Public ReadOnly Property SelectedPORT() As IPORT Implements IPORTCollection.SelectedPORT
            Get
                Return _vSelectedPORT
            End Get
        End Property

#Region "Events._EPORTAdded"

        Public Event _EPORTAdded As IPORTCollectionEvent._EPORTAddedEventHandler Implements IPORTCollectionEvent._EPORTAdded

        Protected Sub OnPORTAdded(ByVal e As PORTEventArgs)
            Debug.WriteLine(Me, String.Concat(MethodBase.GetCurrentMethod.Name, "=", e.PORTImpl.ToString))
            RaiseEvent _EPORTAdded(Me, e)
        End Sub

        ''' <summary>
        ''' The explicit interface implementations forward to the protected raisers, so callers
        ''' through IPORTCollectionEvent raise the same public event.
        ''' </summary>
        Private Sub OnPORTAdded1(ByVal e As PORTEventArgs) Implements IPORTCollectionEvent.OnPORTAdded
            Me.OnPORTAdded(e)
        End Sub

#End Region

#Region "Events._EPORTRemoved"

        Public Event _EPORTRemoved As IPORTCollectionEvent._EPORTRemovedEventHandler Implements IPORTCollectionEvent._EPORTRemoved

        Protected Sub OnPORTRemoved(ByVal e As PORTEventArgs)
            Debug.WriteLine(Me, String.Concat(MethodBase.GetCurrentMethod.Name, "=", e.PORTImpl.ToString))
            RaiseEvent _EPORTRemoved(Me, e)
        End Sub

        Private Sub OnPORTRemoved1(ByVal e As PORTEventArgs) Implements IPORTCollectionEvent.OnPORTRemoved
            Me.OnPORTRemoved(e)
        End Sub

#End Region

#Region "Events._ESelectedPORTChanged"

        Public Event _ESelectedPORTChanged As IPORTCollectionEvent._ESelectedPORTChangedEventHandler Implements IPORTCollectionEvent._ESelectedPORTChanged

        Protected Sub OnSelectedPORTChanged(ByVal e As PORTEventArgs)
            Debug.WriteLine(Me, String.Concat(MethodBase.GetCurrentMethod.Name, "=", e.PORTImpl.ToString))
            RaiseEvent _ESelectedPORTChanged(Me, e)
        End Sub

        Private Sub OnSelectedPORTChanged1(ByVal e As PORTEventArgs) Implements IPORTCollectionEvent.OnSelectedPORTChanged
            Me.OnSelectedPORTChanged(e)
        End Sub

#End Region

#End Region

#Region "Interface"

#Region "Dispose"

        Public Overrides Sub Dispose()
            If Me.IsDisposed = True Then Exit Sub
            ' Closes the selected port, if there is one, before the base disposes the collection.
            Me.Close()

            ' Base
            MyBase.Dispose()

        End Sub

#End Region

#Region "ToString"

        Public Overrides Function ToString() As String
            Return MyBase.ToString()
        End Function

#End Region

        ''' <summary>
        ''' Each element is cast to IPORT. An element that is not a port throws
        ''' InvalidCastException.
        ''' </summary>
        Public Shadows Function ToArray() As IPORT()

            Dim Collection As New List(Of IPORT)

            For Each obj As Object In Me
                Collection.Add(DirectCast(obj, IPORT))
            Next

            Return Collection.ToArray
        End Function

#End Region

    End Class

End Namespace
