' Defines flag values, which are Single values with a name, display text and an optional image,
' and a list type that looks them up. OsiFlagData compares to a Single and treats NaN as equal to
' NaN. OsiFlagCollection shadows the list mutators so that each change recomputes DetectValue, the
' boundary beyond which a value counts as a flag. The value indexer first checks that boundary and
' only then searches by value. Entries that belong to the shared OsiSampleFlags or
' Pyrometry.Temperature.FlagData are left undisposed when a collection is disposed.
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.INTERFACEs

Namespace Classes

<DebuggerDisplay("{ToString}")>
 Public Class OsiFlagData
  Implements INTERFACEs.IDisposableEx
  Public ReadOnly Name As String
  Public ReadOnly Value As Single
  Public Text As String
  Public Image As Bitmap
  Public OnlineBarVisible As Boolean
  Public Visible As OsiFlagParam

  Public Sub New(name As String, value As Single, text As String, image As Bitmap, Optional onlineBarVisible As Boolean = False, Optional visible As OsiFlagParam = OsiFlagParam.All)
   Me.Name = name
   Me.Value = value
   Me.Text = text
   Me.Image = image
   Me.OnlineBarVisible = onlineBarVisible
   Me.Visible = visible
  End Sub
  Public Overrides Function ToString() As String
   Return String.Format("Value={1}, Name=""{0}"", Text=""{2}"", Image={3}, Visible={4}", Name, Value, Text, IIf(Image Is Nothing, "null", "Ok"), Visible.ToString)
  End Function
  ''' <summary>
  ''' Its Value is NaN, so through the = operator it matches any NaN sample value.
  ''' </summary>
  Public Shared NaN As New OsiFlagData("NaN", Single.NaN, "NaN", My.Resources.Err_16, False, OsiFlagParam.All)

  Private _isDisposed As Boolean
  Public ReadOnly Property IsDisposed As Boolean Implements IDisposableEx.IsDisposed
   <DebuggerNonUserCode> Get
    Return _isDisposed
   End Get
  End Property
  ''' <summary>
  ''' The image is released through BitmapEx.Delete only when this is called from Dispose(). A
  ''' second call returns at once because _isDisposed is already set.
  ''' </summary>
  Protected Overridable Sub Dispose(ByVal disposing As Boolean)
   If _isDisposed Then Exit Sub
   If disposing Then
    BitmapEx.Delete(Image)
    Text = Nothing
   End If
   _isDisposed = True
  End Sub
  Public Sub Dispose() Implements IDisposableEx.Dispose
   Dispose(True)
   GC.SuppressFinalize(Me)
  End Sub

  ''' <summary>
  ''' A plain = between NaN and NaN is False, so the second check is what lets a NaN flag match a
  ''' NaN value. A Nothing flag never matches any value.
  ''' </summary>
  Public Shared Operator =(obj1 As OsiFlagData, value As Single) As Boolean
   If obj1 Is Nothing Then Return False
   If obj1.Value = value Then Return True
   If Single.IsNaN(obj1.Value) AndAlso Single.IsNaN(value) Then Return True
   Return False
  End Operator
  Public Shared Operator <>(obj1 As OsiFlagData, value As Single) As Boolean
   Return Not (obj1 = value)
  End Operator

  ''' <summary>
  ''' Two Nothing references count as equal. Otherwise both must be set and are compared by Value
  ''' alone, so two flags with different names but the same value are equal.
  ''' </summary>
  Public Shared Operator =(obj1 As OsiFlagData, obj2 As OsiFlagData) As Boolean
   If obj1 Is Nothing AndAlso obj2 Is Nothing Then Return True
   If obj1 Is Nothing AndAlso obj2 IsNot Nothing Then Return False
   If obj1 IsNot Nothing AndAlso obj2 Is Nothing Then Return False
   Return obj1 = obj2.Value
  End Operator
  Public Shared Operator <>(obj1 As OsiFlagData, obj2 As OsiFlagData) As Boolean
   Return Not (obj1 = obj2)
  End Operator
 End Class

 Public Class OsiFlagCollection
  Inherits List(Of OsiFlagData)
  Implements INTERFACEs.IDisposableEx

#Region " Attributes "
  ''' <summary>
  ''' Boundary used by InsideFlagRange and kept current by setStateDetectValue. It is NaN when the
  ''' list holds no non-NaN value.
  ''' </summary>
  Public DetectValue As Single
  Public Shared TemperaturFlags As OsiFlagCollection = Pyrometry.Temperature.FlagData
  ''' <summary>
  ''' Built through the array constructor, whose AddRange computes DetectValue once. For these
  ''' values it ends as -1998.
  ''' </summary>
  Public Shared OsiSampleFlags As New OsiFlagCollection({OsiFlagData.NaN,
                                New OsiFlagData(OsiSampleFlag.Empty.ToString, -2000, "-", Nothing, False, OsiFlagParam.All),
                                New OsiFlagData(OsiSampleFlag.Pause.ToString, -1999, "pause", My.Resources.Pause_16, True, OsiFlagParam.All),
                                New OsiFlagData(OsiSampleFlag.Threshold.ToString, -1998, "th", My.Resources.Threshold_16, False, OsiFlagParam.All)
                                })
#End Region

#Region " IDisposableEx "
  Private _isDisposed As Boolean
  Public ReadOnly Property IsDisposed As Boolean Implements IDisposableEx.IsDisposed
   <DebuggerNonUserCode> Get
    Return _IsDisposed
   End Get
  End Property
  ''' <summary>
  ''' Entries found in Pyrometry.Temperature.FlagData or OsiSampleFlags are only unlinked, so those
  ''' shared instances stay usable. Every other entry is disposed. Contains matches by reference
  ''' here, because OsiFlagData does not override Equals.
  ''' </summary>
  Protected Overridable Sub Dispose(ByVal disposing As Boolean)
   If _IsDisposed Then Exit Sub
   If disposing Then
    Me.DetectValue = Nothing
    For n As Integer = 0 To Me.Count - 1
     If Pyrometry.Temperature.FlagData.Contains(Me(n)) Then
      '...nothing
     ElseIf OsiSampleFlags.Contains(Me(n)) Then
     Else
      Me(n).Dispose()
     End If
     Me(n) = Nothing
    Next
    ' This is the shadowing Clear, so it runs setStateDetectValue and DetectValue ends as NaN,
    ' even though it was set to Nothing (0) a few lines above.
    Me.Clear()
   End If
   _IsDisposed = True
  End Sub
  Public Sub Dispose() Implements IDisposableEx.Dispose
   Dispose(True)
   GC.SuppressFinalize(Me)
  End Sub
#End Region

#Region " Contructor "
  Public Sub New()
   MyBase.New()
  End Sub
  Public Sub New(flagType As Type)
   Me.New(ctrFlagArray(flagType))
  End Sub
  Public Sub New(collection As OsiFlagData())
   MyBase.New()
   Me.AddRange(collection)
  End Sub
  ''' <summary>
  ''' Builds one flag per enum member and uses the member name as both Name and Text. GetNames and
  ''' GetValues list the members in the same order, so index n pairs a name with its own value,
  ''' converted to Single.
  ''' </summary>
  Private Shared Function ctrFlagArray(flagType As Type) As OsiFlagData()
   Dim flagNames As String() = [Enum].GetNames(flagType)
   Dim flagValues As Array = [Enum].GetValues(flagType)
   Dim flagList As New List(Of OsiFlagData)
   For n As Integer = 0 To flagNames.Length - 1
    flagList.Add(New OsiFlagData(flagNames(n), CSng(flagValues(n)), flagNames(n), Nothing, False, OsiFlagParam.All))
   Next
   Return flagList.ToArray
  End Function
#End Region

#Region " Public Overrided Methods "
  ''' <summary>
  ''' These mutators shadow the base methods rather than override them. Only calls made through an
  ''' OsiFlagCollection reference reach them. Calls through a List(Of OsiFlagData) variable, or the
  ''' item setter, bind to the base and leave DetectValue unchanged.
  ''' </summary>
  Public Overloads Sub Add(item As OsiFlagData)
   MyBase.Add(item)
   Me.setStateDetectValue()
  End Sub
  Public Overloads Sub Insert(index As Integer, item As OsiFlagData)
   MyBase.Insert(index, item)
   Me.setStateDetectValue()
  End Sub
  Public Overloads Sub AddRange(ByVal collection As IEnumerable(Of OsiFlagData))
   MyBase.AddRange(collection)
   Me.setStateDetectValue()
  End Sub
  Public Overloads Function Remove(item As OsiFlagData) As Boolean
   Dim value As Boolean = MyBase.Remove(item)
   Me.setStateDetectValue()
   Return value
  End Function
  Public Overloads Sub RemoveAt(index As Integer)
   MyBase.RemoveAt(index)
   Me.setStateDetectValue()
  End Sub
  Public Overloads Sub Clear()
   MyBase.Clear()
   Me.setStateDetectValue()
  End Sub
#End Region

#Region " set DetectValue "
  ''' <summary>
  ''' The first non-NaN value sets the sign. After that, only values of the same sign that lie
  ''' closer to zero replace it, and zeros and NaNs never do. For NaN, -2000, -1999, -1998 the steps
  ''' are NaN, -2000, -1999, -1998. If the first non-NaN value is 0, DetectValue stays 0.
  ''' </summary>
  Private Sub setStateDetectValue()
   Me.DetectValue = Single.NaN
   For n As Integer = 0 To Me.Count - 1
    If Not Single.IsNaN(Me.DetectValue) Then
     If Me(n).Value < 0 Then
      If Me(n).Value <= Me.DetectValue Then Continue For
     ElseIf Me(n).Value > 0 Then
      If Me(n).Value >= Me.DetectValue Then Continue For
     Else
      Continue For
     End If
    End If
    If Not Single.IsNaN(Me(n).Value) Then Me.DetectValue = Me(n).Value
   Next n
  End Sub
#End Region

#Region " get Flag "
  ''' <summary>
  ''' With DetectValue -1998, any value at or below -1998 is inside the flag range, for example
  ''' -2000. With DetectValue NaN or 0 both comparisons are False, so only NaN counts.
  ''' </summary>
  Public Function InsideFlagRange(ByVal value As Single) As Boolean
   If Me.DetectValue < 0 AndAlso value <= Me.DetectValue Then Return True
   If Me.DetectValue > 0 AndAlso value >= Me.DetectValue Then Return True
   If Single.IsNaN(value) Then Return True
   Return False
  End Function
  ''' <summary>
  ''' Uses the Single = operator of OsiFlagData, so a NaN argument matches a NaN flag.
  ''' </summary>
  Public Overloads Function Contains(ByVal value As Single) As Boolean
   For Each item As OsiFlagData In Me
    If item = value Then Return True
   Next item
   Return False
  End Function
  ''' <summary>
  ''' Values outside the flag range return Nothing without a search. With OsiSampleFlags, -1999
  ''' returns the pause entry, while 5 stops at the range check.
  ''' </summary>
  Default Public Overridable ReadOnly Property Flag(ByVal flagValue As Single) As OsiFlagData
   Get
    If Not Me.InsideFlagRange(flagValue) Then Return Nothing
    For n As Integer = 0 To Me.Count - 1
     If Me(n) = flagValue Then Return Me(n)
    Next
    Return Nothing
   End Get
  End Property
  ''' <summary>
  ''' Returns the first entry whose Name equals flagName, or Nothing when there is none. DetectValue
  ''' is not consulted.
  ''' </summary>
  Default Public Overridable ReadOnly Property Flag(ByVal flagName As String) As OsiFlagData
   Get
    For n As Integer = 0 To Me.Count - 1
     If Me(n).Name = flagName Then Return Me(n)
    Next
    Return Nothing
   End Get
  End Property
#End Region

 End Class

End Namespace
