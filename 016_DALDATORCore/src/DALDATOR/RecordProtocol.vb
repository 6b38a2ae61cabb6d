' Record-protocol object that meets the record, record-protocol and list interfaces and hands
' itself out as the implementation of each. Its record operations have empty bodies, and its list
' members report a read-only, empty list. The Begin/End/Progress events, raised by the On methods
' with this object as sender, carry the record activity. Dispose follows the standard disposable
' pattern and only sets IsDisposed.
Option Explicit On
Imports DALDATOR.Core
Imports DALDATOR.Core.EventArgs
Imports System.ComponentModel
Imports DALDATOR.Core.INTERFACEs


Namespace Global.DALDATOR
<TypeConverter(GetType(ExpandableObjectConverter))>
Public Class RecordProtocol : Inherits CollectionBase : Implements IRecordProtocol
  ''' <summary>
  ''' _vPath backs Path, _vIsRunning backs IsRunning, and _vIsDisposed is set by Dispose.
  ''' </summary>
  Private _vPath As String : Private _vIsRunning As Boolean : Private _vIsDisposed As Boolean

#Region "IPORT Implement"


  Public Sub SetRecordProtocolImpl(vRecordProtocolImpl As IRecord) Implements IRecordProtocol.SetRecordProtocolImpl
  End Sub

  Public Sub Open() Implements IRecordFunction.Open
  End Sub

  Public Sub Save() Implements IRecordFunction.Save
  End Sub

  Public Sub SetExtension(extension As String) Implements IRecordFunction.SetExtension
  End Sub

  Public Sub SetPath(vPath As String) Implements IRecordFunction.SetPath
  End Sub

  Public Sub Start() Implements IRecordFunction.Start
  End Sub

  Public Sub [Stop]() Implements IRecordFunction.Stop
  End Sub

  Public Sub SetRecordImpl(vRecordImpl As IRecord) Implements IRecord.SetRecordImpl
  End Sub

  Public Sub Add(item As Object) Implements ICollection(Of Object).Add
  End Sub

  Public Sub Clear() Implements ICollection(Of Object).Clear
  End Sub

  Public Function Contains(item As Object) As Boolean Implements ICollection(Of Object).Contains
    Return False
  End Function

  Public Sub CopyTo(array() As Object, arrayIndex As Integer) Implements ICollection(Of Object).CopyTo
  End Sub

  Public Function Remove(item As Object) As Boolean Implements ICollection(Of Object).Remove
    Return False
  End Function

  Public Function GetEnumerator() As IEnumerator(Of Object) Implements IEnumerable(Of Object).GetEnumerator
    ' This enumerates CollectionBase's InnerList, cast to Object to fit IEnumerable(Of Object). It
    ' reflects whatever that list holds, independent of Count.
    Return MyBase.InnerList.Cast(Of Object)().GetEnumerator()
  End Function

  Public Function IndexOf(item As Object) As Integer Implements IList(Of Object).IndexOf
    Return -1
  End Function

  Public Sub Insert(index As Integer, item As Object) Implements IList(Of Object).Insert
  End Sub

  Public Sub RemoveAt(index As Integer) Implements IList(Of Object).RemoveAt
  End Sub

  Public ReadOnly Property Extension As String Implements IRecordProperty.Extension
    Get
      ' GetExtension keeps the dot ("a.csv" gives ".csv") and gives an empty string when there is
      ' no extension. It returns Nothing while Path is Nothing.
      Return IO.Path.GetExtension(Me.Path)
    End Get
  End Property

  Public ReadOnly Property Path As String Implements IRecordProperty.Path
    Get
      Return _vPath
    End Get
  End Property

  <Browsable(False)>
  Public ReadOnly Property RecordProtocolImpl As IRecordProtocol Implements IRecordProtocol.RecordProtocolImpl
    Get
      ' It returns itself, as RecordImpl and DALDATORRecordProtocolClass do, so every accessor
      ' reaches this same instance.
      Return Me
    End Get
  End Property

  <Browsable(False)>
  Public Overridable ReadOnly Property DALDATORRecordProtocolClass As RecordProtocol
    Get
      Return Me
    End Get
  End Property

  Public ReadOnly Property IsRunning As Boolean Implements IRecordProperty.IsRunning
    Get
      Return _vIsRunning
    End Get
  End Property

  Public ReadOnly Property LastRecordItem As Object Implements IRecordProperty.LastRecordItem
    Get
      Return Nothing
    End Get
  End Property

  Public ReadOnly Property RecordImpl As IRecord Implements IRecord.RecordImpl
    Get
      Return Me
    End Get
  End Property

  Public Property Item(index As Integer) As Object Implements IList(Of Object).Item
    Get
      Return Nothing
    End Get
    Set(value As Object)
    End Set
  End Property

  ''' <summary>
  ''' Overloads hides CollectionBase.Count. Code that holds this type or ICollection(Of Object) sees
  ''' 0, while a CollectionBase reference gets the base count.
  ''' </summary>
  Public Overloads ReadOnly Property Count As Integer Implements ICollection(Of Object).Count
    Get
      Return 0
    End Get
  End Property

  Public ReadOnly Property IsReadOnly As Boolean Implements ICollection(Of Object).IsReadOnly
    Get
      Return True
    End Get
  End Property

  Public ReadOnly Property IsDisposed As Boolean
    Get
      Return _vIsDisposed
    End Get
  End Property

  Public Event _ERecordBegin(sender As Object, e As RecordEventArgs) Implements IRecordEvent._ERecordBegin

  ''' <summary>
  ''' Handlers get the given e, with this object as sender.
  ''' </summary>
  Public Sub OnRecordBegin(e As RecordEventArgs) Implements IRecordEvent.OnRecordBegin
    ' With no handler attached, RaiseEvent does nothing.
    RaiseEvent _ERecordBegin(Me, e)
  End Sub

  Public Event _ERecordEnd(sender As Object, e As RecordEventArgs) Implements IRecordEvent._ERecordEnd

  Public Sub OnRecordEnd(e As RecordEventArgs) Implements IRecordEvent.OnRecordEnd
    RaiseEvent _ERecordEnd(Me, e)
  End Sub

  Public Event _ERecordProgress(sender As Object, e As RecordEventArgs) Implements IRecordEvent._ERecordProgress

  Public Sub OnRecordProgress(e As RecordEventArgs) Implements IRecordEvent.OnRecordProgress
    RaiseEvent _ERecordProgress(Me, e)
  End Sub

  Protected Overridable Sub Dispose(disposing As Boolean)
    If Not Me._vIsDisposed Then
      If disposing Then
      End If
    End If
    ' The flag is set outside the check, so repeated Dispose calls are harmless and IsDisposed
    ' reads True after the first.
    Me._vIsDisposed = True
  End Sub

  ' This code added by Visual Basic to correctly implement the disposable pattern.
  Public Overridable Sub Dispose() Implements IDisposable.Dispose
    ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
    Dispose(True)
    GC.SuppressFinalize(Me)
  End Sub

#End Region

End Class
End Namespace
