' Holds communication ports with at most one port per PORTtype and tracks one of them as the
' selected port, the port that Open, Close and CleanUp act on. Add skips a port whose type is
' already present; otherwise it stores the port, raises PORTAdded and then selects it, so the
' newest type becomes the selected port. Changing the selection closes the port that was selected
' before. The typed Open overloads select the matching port first and then open it with their
' arguments.
Imports System.Reflection
Imports DALDATOR.Framework.Core.Classes
Imports DALDATOR.Framework.Core.Classes.Basics
Imports DALDATOR.Framework.Core.Obsolete.INTERFACEs
Imports DALDATOR.Framework.Core.Obsolete.EventArgs
Imports DALDATOR.Framework.Core.Obsolete.Enums

Namespace Obsolete.Classes

<Serializable()>
Public Class IMPACPORTCollectionClass
    Inherits DALDATORBaseCollectionClass
    Implements IPORTCollection

#Region " Constructors "


    ''' <summary>
    ''' Construct a new class
    ''' The Default constructor
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub


    ''' <summary>
    ''' Construct a new class
    ''' </summary>
    Public Sub New(ByVal vCollection As ICollection(Of IPORT))
        ' A given collection is copied into a List(Of Object) for the base class; Nothing is
        ' passed on as Nothing.
        MyBase.New(If(vCollection Is Nothing, Nothing, New System.Collections.Generic.List(Of Object)(vCollection)))
    End Sub


#End Region

#Region " Methods "


    ''' <summary>
    ''' Each port goes through Add, so a port whose type is already present, or already added from
    ''' an earlier sequence, is skipped.
    ''' </summary>
    Public Overloads Sub AddRange(ByVal collection() As IEnumerable(Of IPORT))
        For Each vItems As IEnumerable(Of IPORT) In collection
            For Each vPORT As IPORT In vItems
                Add(vPORT)
            Next
        Next
    End Sub


    Public Overloads Sub Add(ByVal vPORT As IPORT) Implements IPORTCollection.Add

        ' Duplicates are judged by Type, not by reference; vPORT must not be Nothing, since
        ' Contains reads vPORT.Type.
        If Not Contains(vPORT) Then

            MyBase.Add(vPORT)

            OnPORTAdded(New PORTEventArgs(vPORT))

            ' Selecting after the event means listeners to PORTAdded still see the previous
            ' SelectedPORT.
            SelectPORTByType(vPORT.Type)

        End If

    End Sub


    ''' <summary>
    ''' Test if a port of the same type already exists in the collection
    ''' </summary>
    Public Overloads Function Contains(ByVal vPORT As IPORT) As Boolean Implements IPORTCollection.Contains

        For Each oPORT As IPORT In Me

            ' Returns True at the first port with the same Type; an empty collection gives False.
            If oPORT.Type = vPORT.Type Then
                Return True
            End If

        Next

        Return False

    End Function


    ''' <summary>
    ''' Remove a port from the collection
    ''' </summary>
    Public Overloads Sub Remove(ByVal vPORT As IPORT) Implements IPORTCollection.Remove

        ' An empty collection raises no event; removing the selected port clears SelectedPORT.
        If Not IsEmpty Then

            MyBase.Remove(vPORT)
            If _vSelectedPORT Is vPORT Then _vSelectedPORT = Nothing

            OnPORTRemoved(New PORTEventArgs(vPORT))

        End If

    End Sub


    ''' <summary>
    ''' Clears the collection
    ''' </summary>
    Public Overloads Sub Clear() Implements IPORTCollection.Clear

        ' Only the base list is cleared: _vSelectedPORT keeps its value and no PORTRemoved events
        ' are raised.
        MyBase.Clear()

    End Sub


    Public Overloads Sub Close() Implements IPORTCollection.Close

        If Not IsNullOrEmpty(SelectedPORT) Then SelectedPORT.Close()

    End Sub


    Public Overloads Sub Open() Implements IPORTCollection.Open

        ' Needs a selected port, set either by Add or by SelectPORTByType.
        SelectedPORT.Open()

    End Sub


    Public Overloads Sub Open(ByVal vPortNumber As Integer, ByVal vIP As String) Implements IPORTCollection.Open
        ' If another port is selected, this closes it first; PORTEthernet then looks up the same
        ' port that is now selected.
        SelectPORTByType(PORTtype.Ethernet)
        PORTEthernet.Open(vPortNumber, vIP)
    End Sub


    Public Overloads Sub Open(ByVal vPortName As String, ByVal vBaudRate As Integer) Implements IPORTCollection.Open
        SelectPORTByType(PORTtype.COM)
        PORTCOM.Open(vPortName, vBaudRate)
    End Sub


    Public Overloads Sub CleanUp() Implements IPORTCollection.CleanUp

        CheckIfNullOrEmpty(SelectedPORT, "SelectedPORT")

        SelectedPORT.CleanUp()

    End Sub


    ''' <summary>
    ''' If the port is already selected, nothing happens. Otherwise the old port is closed and the
    ''' new one is announced. For example, with COM selected, passing Ethernet closes the COM port,
    ''' stores the Ethernet port and raises SelectedPORTChanged with it.
    ''' </summary>
    Public Sub SelectPORTByType(ByVal vType As PORTtype) Implements IPORTCollection.SelectPORTByType

        ' Gets from collection a port with the same type
        Dim vPORT As IPORT = GetPORTByEnums(vType)

        ' Check if we have something to change
        If SelectedPORT Is Nothing OrElse vPORT IsNot SelectedPORT Then
            ' Close this port
            If IsNotNullOrEmpty(SelectedPORT) Then
                _vSelectedPORT.Close()
            End If
            ' Change to new port
            _vSelectedPORT = vPORT
            OnSelectedPORTChanged(New PORTEventArgs(_vSelectedPORT))
        End If

    End Sub


    ''' <summary>
    ''' Scans in order and returns the first port of vType. An empty collection, or no port of that
    ''' type, leads to ExceptionEx.Throw.
    ''' </summary>
    Private Function GetPORTByEnums(ByVal vType As PORTtype) As IPORT
        Dim oEx As Exception

        If IsNullOrEmpty(Me) Then
            oEx = New ExNullParamException(BaseClass.ClassName)
            ExceptionEx.Throw(oEx)
        End If

        For Each oPORT As IPORT In Me
            If oPORT.Type = vType Then Return oPORT
        Next

        ' The placeholder x1 is replaced by the enum name, giving e.g. "PORT type COM".
        oEx = New ExParamNotSupportedException("PORT type {x1}".Replace("x1", vType.ToString))
        ExceptionEx.Throw(oEx)

        Return Nothing

    End Function


#End Region

#Region " Interfaces "


#Region " IPORTCollection "


    Public ReadOnly Property PORTCOM() As IPORTCOM Implements IPORTCollection.PORTCOM
        Get
            ' Looks the port up by type without changing SelectedPORT.
            Return GetPORTByEnums(PORTtype.COM)
        End Get
    End Property


    Public ReadOnly Property PORTEthernet() As IPORTEthernet Implements IPORTCollection.PORTEthernet
        Get
            Return GetPORTByEnums(PORTtype.Ethernet)
        End Get
    End Property


    Default Public Shadows ReadOnly Property Item(ByVal index As Integer) As IMPACPORTClass
        Get
            CheckIfNullOrEmpty(Me)
            Return CType(MyBase.Item(index), IMPACPORTClass)
        End Get
    End Property

    ''' <summary>
    ''' Assigned only by SelectPORTByType, and reset to Nothing by Remove when that port is removed.
    ''' </summary>
    Private _vSelectedPORT As IPORT


    Public ReadOnly Property SelectedPORT() As IPORT Implements IPORTCollection.SelectedPORT
        Get
            Return _vSelectedPORT
        End Get

    End Property


#Region " EventHandlers "


    Public Event _EPORTAdded(ByVal sender As Object, ByVal e As PORTEventArgs) Implements IPORTCollectionEvent._EPORTAdded


    Protected Sub OnPORTAdded(ByVal e As PORTEventArgs) Implements IPORTCollectionEvent.OnPORTAdded

        ' Uses the Debug.WriteLine(value, category) overload: the collection is written and the
        ' method name plus port text is the category.
        Debug.WriteLine(Me, MethodBase.GetCurrentMethod.Name & "=" & e.PORTImpl.ToString)

        RaiseEvent _EPORTAdded(Me, e)

    End Sub


    Public Event _EPORTRemoved(ByVal sender As Object, ByVal e As PORTEventArgs) Implements IPORTCollectionEvent._EPORTRemoved


    Protected Sub OnPORTRemoved(ByVal e As PORTEventArgs) Implements IPORTCollectionEvent.OnPORTRemoved

        Debug.WriteLine(Me, MethodBase.GetCurrentMethod.Name & "=" & e.PORTImpl.ToString)

        RaiseEvent _EPORTRemoved(Me, e)

    End Sub


    Public Event _ESelectedPORTChanged(ByVal sender As Object, ByVal e As PORTEventArgs) Implements IPORTCollectionEvent._ESelectedPORTChanged


    Protected Sub OnSelectedPORTChanged(ByVal e As PORTEventArgs) Implements IPORTCollectionEvent.OnSelectedPORTChanged

        Debug.WriteLine(Me, MethodBase.GetCurrentMethod.Name & "=" & e.PORTImpl.ToString)

        RaiseEvent _ESelectedPORTChanged(Me, e)

    End Sub


#End Region

#Region " IBaseClass "


    Public Overrides Sub Dispose()

        If Not IsDisposed Then
            ' Closes the selected port before the base disposal; the IsDisposed check keeps a
            ' second Dispose from repeating this.
            Me.Close()
            MyBase.Dispose()
        End If

    End Sub


    Public Overrides Function ToString() As String

        Return MyBase.ToString

    End Function


#End Region

    Public Function ToArray() As IPORT()

        Dim vCol As New List(Of IPORT)

        For Each oData As Object In Me
            ' Each element is cast to IPORT; order is kept and an empty collection gives an empty
            ' array.
            vCol.Add(CType(oData, IPORT))
        Next

        Return vCol.ToArray

    End Function

#End Region

#End Region

End Class

End Namespace
