' Keeps a set of ports with at most one per port type, plus one selected port that the open, close
' and clean-up calls act on. Add skips a port whose type is already present; otherwise it stores
' the port, raises the added event and selects it. Selecting a different port closes the old one
' first, then raises the selection-changed event. The COM and Ethernet Open overloads select their
' port by type, then open it with their arguments. Dispose closes the selected port before base
' disposal.
Imports System.Diagnostics.CodeAnalysis
Imports System.IO.Ports
Imports System.Reflection
Imports DALDATOR.Framework.Core.Classes
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.Obsolete.Classes
Imports DALDATOR.Framework.Core.Obsolete.EventArgs
Imports DALDATOR.Framework.Core.Obsolete.Enums
Imports DALDATOR.Framework.Core.Obsolete.INTERFACEs

#Region " IMPACPORTList "

Namespace Obsolete.Classes
  <Serializable()> _
  Partial Public Class IMPACPORTCollectionClass
    Inherits DALDATORBaseCollectionClass
    Implements INTERFACEs.IPORTCollection

#Region "Public Methods"

    Public Sub New()
      MyBase.New()
    End Sub
    Public Sub New(ByVal vCollection As ICollection(Of INTERFACEs.IPORT))
      ' A Nothing argument is passed on as Nothing; otherwise the items are copied into a new
      ' list. These items reach the base constructor directly rather than through Add, so neither
      ' the per-type check nor the events or selection apply to them.
      MyBase.New(If(vCollection Is Nothing, Nothing, New System.Collections.Generic.List(Of Object)(vCollection)))
    End Sub

    Public Sub AddRange(ByVal collection As System.Collections.Generic.IEnumerable(Of INTERFACEs.IPORT)()) Implements INTERFACEs.IPORTCollection.AddRange
      For Each vItems As System.Collections.Generic.IEnumerable(Of INTERFACEs.IPORT) In collection
        For Each vPORT As INTERFACEs.IPORT In vItems
          Add(vPORT)
        Next
      Next
    End Sub

    Public Shadows Sub Add(ByVal vPORT As IPORT) Implements [INTERFACEs].[IPORTCollection].Add
      ' Uniqueness is by Type, not by reference, so a second, distinct COM port is silently
      ' ignored.
      If Not Contains(vPORT) Then
        MyBase.Add(vPORT)
        OnPORTAdded(New EventArgs.PORTEventArgs(vPORT))
        ' Example: add COM, then Ethernet; Ethernet ends up selected and the COM port is closed by
        ' SelectPORTByType.
        SelectPORTByType(vPORT.Type)
      End If
    End Sub

    Public Overloads Function Contains(ByVal vPORT As IPORT) As Boolean Implements [INTERFACEs].[IPORTCollection].Contains
      For Each lPORT As IPORT In Me
        If lPORT.Type = vPORT.Type Then Return True
      Next
      Return False
    End Function

    Public Overloads Sub Remove(ByVal vPORT As IPORT) Implements [INTERFACEs].[IPORTCollection].Remove
      If IsEmpty Then Exit Sub
      MyBase.Remove(vPORT)
      ' Reference comparison, so only the very instance that was selected clears the selection.
      If _vSelectedPORT Is vPORT Then _vSelectedPORT = Nothing
      OnPORTRemoved(New EventArgs.PORTEventArgs(vPORT))
    End Sub

    Public Shadows Sub Clear() Implements [INTERFACEs].[IPORTCollection].Clear
      ' Neither the selection nor the removed event is touched here.
      MyBase.Clear()
    End Sub

    Public Sub Close() Implements [INTERFACEs].[IPORTCollection].Close
      ' With no selection this is a no-op, so Dispose can call it at any time.
      If Basics.IsNullOrEmpty(SelectedPORT) Then Exit Sub
      SelectedPORT.Close()
    End Sub

    Public Sub Open() Implements IPORTCollection.Open
      SelectedPORT.Open()
    End Sub

    ''' <summary>
    ''' Selecting Ethernet closes a currently selected COM port before the Ethernet port is looked
    ''' up again and opened.
    ''' </summary>
    Public Sub Open(ByVal vPortNumber As Integer, ByVal vIP As String) Implements [INTERFACEs].[IPORTCollection].Open
      SelectPORTByType(PORTtype.Ethernet)
      PORTEthernet.Open(vPortNumber, vIP)
    End Sub

    Public Sub Open(ByVal vPortName As String, ByVal vBaudRate As Integer) Implements [INTERFACEs].[IPORTCollection].Open
      SelectPORTByType(PORTtype.COM)
      PORTCOM.Open(vPortName, vBaudRate)
    End Sub

    Public Sub CleanUp() Implements [INTERFACEs].[IPORTCollection].CleanUp
      Basics.CheckIfNullOrEmpty(SelectedPORT, "SelectedPORT")
      SelectedPORT.CleanUp()
    End Sub

    Public Sub SelectPORTByType(ByVal vType As Enums.PORTtype) Implements [INTERFACEs].[IPORTCollection].SelectPORTByType
      Dim lSelectedPORT = GetPORTByEnums(vType)
      ' Exits only when a port is already selected and it is the same instance as the one found;
      ' otherwise the old selection is closed and replaced.
      If Not (SelectedPORT Is Nothing OrElse lSelectedPORT IsNot SelectedPORT) Then Exit Sub
      If Basics.IsNotNullOrEmpty(SelectedPORT) Then _vSelectedPORT.Close()
      _vSelectedPORT = lSelectedPORT
      OnSelectedPORTChanged(New EventArgs.PORTEventArgs(_vSelectedPORT))
    End Sub

    Private Shadows Function GetPORTByEnums(ByVal vType As PORTtype) As IPORT
      Dim lEx As Exception
      ' An empty collection is reported before the search; a missing type is reported after it,
      ' naming the requested type.
      If Basics.IsNullOrEmpty(Me) Then
        lEx = New ExNullParamException(BaseClass.ClassName)
        ExceptionEx.Throw(lEx)
      End If

      For Each lPORT As IPORT In Me
        If lPORT.Type = vType Then Return lPORT
      Next
      ' The placeholder x1 is replaced with the enum name, e.g. "PORT type COM".
      lEx = New ExParamNotSupportedException("PORT type {x1}".Replace("x1", vType.ToString))
      ExceptionEx.Throw(lEx)

      Return Nothing
    End Function

    Default Public Overloads ReadOnly Property Item(ByVal index As Integer) As IMPACPORTClass
      Get
        Basics.CheckIfNullOrEmpty(Me)
        ' DirectCast throws InvalidCastException if the stored port is some other IPORT
        ' implementation.
        Return DirectCast(MyBase.Item(index), IMPACPORTClass)
      End Get
    End Property

#End Region

#Region "Properties"

    Public ReadOnly Property PORTCOM() As IPORTCOM Implements [INTERFACEs].[IPORTCollection].PORTCOM
      Get
        ' Like PORTEthernet, this searches on every access, so it throws through GetPORTByEnums
        ' when no port of that type exists.
        Return CType(GetPORTByEnums(PORTtype.COM), IPORTCOM)
      End Get
    End Property

    Public ReadOnly Property PORTEthernet() As IPORTEthernet Implements [INTERFACEs].[IPORTCollection].PORTEthernet
      Get
        Return CType(GetPORTByEnums(PORTtype.Ethernet), IPORTEthernet)
      End Get
    End Property

    Public ReadOnly Property SelectedPORT() As INTERFACEs.IPORT Implements [INTERFACEs].[IPORTCollection].SelectedPORT
      Get
        Return _vSelectedPORT
      End Get
    End Property

#End Region

#Region " Events "

    Public Event _EPORTAdded(ByVal sender As Object, ByVal e As PORTEventArgs) Implements [INTERFACEs].[IPORTCollectionEvent]._EPORTAdded
    Protected Sub OnPORTAdded(ByVal e As PORTEventArgs) Implements [INTERFACEs].[IPORTCollectionEvent].OnPORTAdded
      ' Debug.WriteLine is compiled only into DEBUG builds; the event is raised either way.
      Debug.WriteLine(Me, String.Concat(MethodBase.GetCurrentMethod.Name, "=", e.PORTImpl.ToString))
      RaiseEvent _EPORTAdded(Me, e)
    End Sub

    Public Event _EPORTRemoved(ByVal sender As Object, ByVal e As PORTEventArgs) Implements [INTERFACEs].[IPORTCollectionEvent]._EPORTRemoved
    Protected Sub OnPORTRemoved(ByVal e As PORTEventArgs) Implements [INTERFACEs].[IPORTCollectionEvent].OnPORTRemoved
      Debug.WriteLine(Me, String.Concat(MethodBase.GetCurrentMethod.Name, "=", e.PORTImpl.ToString))
      RaiseEvent _EPORTRemoved(Me, e)
    End Sub

    Public Event _ESelectedPORTChanged(ByVal sender As Object, ByVal e As PORTEventArgs) Implements [INTERFACEs].[IPORTCollectionEvent]._ESelectedPORTChanged
    Protected Sub OnSelectedPORTChanged(ByVal e As PORTEventArgs) Implements [INTERFACEs].[IPORTCollectionEvent].OnSelectedPORTChanged
      Debug.WriteLine(Me, String.Concat(MethodBase.GetCurrentMethod.Name, "=", e.PORTImpl.ToString))
      RaiseEvent _ESelectedPORTChanged(Me, e)
    End Sub

#End Region

    Public Overrides Sub Dispose()
      ' The guard keeps a second Dispose from closing the port again.
      If IsDisposed Then Exit Sub
      Close()
      MyBase.Dispose()
    End Sub

    Public Overrides Function ToString() As String
      Return MyBase.ToString
    End Function

    Public Function ToArray() As [INTERFACEs].[IPORT]() Implements [INTERFACEs].[IPORTCollection].ToArray
      Dim lList As New System.Collections.Generic.List(Of [INTERFACEs].[IPORT])
      ' Builds a fresh array on each call, so later Add or Remove calls do not change an array
      ' already returned.
      For Each lObj In Me
        lList.Add(DirectCast(lObj, [INTERFACEs].[IPORT]))
      Next
      Return lList.ToArray
    End Function
  End Class
End Namespace

#End Region
