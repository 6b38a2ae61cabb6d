' Models named flag values, which are special numbers such as empty, pause or threshold that mark
' samples instead of measurements, and keeps them in lists that can tell whether a number is a
' flag. OsiFlagData pairs a Single value with a name, display text, optional bitmap and
' visibility, and its = operators compare by value with NaN equal to NaN. OsiFlagCollection
' recomputes DetectValue after each add or remove made through its own overloads, and
' InsideFlagRange and Flag(Single) rely on that value being current. Two tables, OsiSampleFlags
' and Temperature.FlagData, are shared, and their members are spared when a collection is
' disposed.
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Classes.Pyrometry

Namespace Classes
''' <summary>
''' Name and Value are read-only; the other fields are public and writable. The debugger shows the
''' ToString text.
''' </summary>
<System.Diagnostics.DebuggerDisplay("{ToString}")> _
Public Class OsiFlagData
    Implements DALDATOR.Core.INTERFACEs.IDisposableEx

    ''' <summary>
    ''' Shared flag for Single.NaN with the Err_16 resource image, visible for all parameters.
    ''' OsiSampleFlags holds this same instance, so OsiFlagCollection.Dispose never disposes it.
    ''' </summary>
    Public Shared NaN As New OsiFlagData("NaN", Single.NaN, "NaN", Global.DALDATOR.Core.My.Resources.Err_16, False, OsiFlagParam.All)
    Public ReadOnly Name As String
    Public ReadOnly Value As Single
    Public Text As String
    Public Image As System.Drawing.Bitmap
    Public OnlineBarVisible As Boolean
    Public Visible As OsiFlagParam

    ''' <summary>
    ''' By default the image is Nothing, the online bar is hidden and visibility is
    ''' OsiFlagParam.All.
    ''' </summary>
    Public Sub New(ByVal name As String, ByVal value As Single, ByVal text As String, Optional ByVal image As System.Drawing.Bitmap = Nothing, Optional ByVal onlineBarVisible As Boolean = False, Optional ByVal visible As OsiFlagParam = OsiFlagParam.All)
        Me.Name = name
        Me.Value = value
        Me.Text = text
        Me.Image = image
        Me.OnlineBarVisible = onlineBarVisible
        Me.Visible = visible
    End Sub
    Public Overrides Function ToString() As String
        ' The arguments are listed Name, Value, Text, but the format puts Value first, giving e.g.
        ' Value=-1999, Name="Pause", Text="pause", Image=Ok, Visible=All.
        Return String.Format("Value={1}, Name=""{0}"", Text=""{2}"", Image={3}, Visible={4}", Me.Name, Me.Value, Me.Text, IIf(Me.Image Is Nothing, "null", "Ok"), Me.Visible.ToString)
    End Function

#Region " IDisposable Support "
    Private _isDisposed As Boolean
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public ReadOnly Property IsDisposed() As Boolean Implements DALDATOR.Core.INTERFACEs.IDisposableEx.IsDisposed
        Get
            Return _isDisposed
        End Get
    End Property
    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        ' A second call does nothing. _isDisposed is set even when disposing is False.
        If Not Me._isDisposed Then
            If disposing Then
                ' Only the image and text are released. Name and Value stay readable, so a
                ' disposed flag still works in the comparisons below.
                BitmapEx.Delete(Me.Image)
                Me.Text = Nothing
            End If
        End If
        Me._isDisposed = True
    End Sub
    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Overloads Sub Dispose() Implements DALDATOR.Core.INTERFACEs.IDisposableEx.Dispose
        ' "protected sub Dispose(disposing as boolean)" Do not change this code.  Put cleanup code in above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

    ''' <summary>
    ''' A plain = test fails for NaN, so the second test is what makes a NaN flag equal to NaN. A
    ''' Nothing flag equals no value.
    ''' </summary>
    Public Shared Operator =(ByVal obj1 As OsiFlagData, ByVal value As Single) As Boolean
        If obj1 Is Nothing Then Return False
        If obj1.Value = value Then Return True
        If Single.IsNaN(obj1.Value) AndAlso Single.IsNaN(value) Then Return True
        Return False
    End Operator
    Public Shared Operator <>(ByVal obj1 As OsiFlagData, ByVal value As Single) As Boolean
        Return Not (obj1 = value)
    End Operator
    ''' <summary>
    ''' Two Nothing references are equal and one Nothing is unequal. Otherwise two flags are equal
    ''' when their Values match under the Single operator above, even if they are different
    ''' instances. Equals is not overridden, so List methods such as Contains(OsiFlagData) still
    ''' compare references.
    ''' </summary>
    Public Shared Operator =(ByVal obj1 As OsiFlagData, ByVal obj2 As OsiFlagData) As Boolean
        If obj1 Is Nothing AndAlso obj2 Is Nothing Then Return True
        If obj1 Is Nothing AndAlso obj2 IsNot Nothing Then Return False
        If obj1 IsNot Nothing AndAlso obj2 Is Nothing Then Return False
        Return obj1 = obj2.Value
    End Operator
    Public Shared Operator <>(ByVal obj1 As OsiFlagData, ByVal obj2 As OsiFlagData) As Boolean
        Return Not (obj1 = obj2)
    End Operator
End Class
''' <summary>
''' Add, Insert, AddRange, Remove, RemoveAt and Clear are declared Overloads here, and each
''' refreshes DetectValue. Calls made through a List(Of OsiFlagData) reference, or through the
''' indexer setter, reach the base list and leave DetectValue unchanged.
''' </summary>
Public Class OsiFlagCollection
    Inherits System.Collections.Generic.List(Of OsiFlagData)
    Implements DALDATOR.Core.INTERFACEs.IDisposableEx

    ''' <summary>
    ''' Temperature's flag table, read when asked: a copy taken while the two classes initialise
    ''' each other would stay Nothing.
    ''' </summary>
    Public Shared ReadOnly Property TemperaturFlags As OsiFlagCollection
        Get
            Return DALDATOR.Core.Classes.Pyrometry.Temperature.FlagData
        End Get
    End Property
    ''' <summary>
    ''' Built-in sample flags. For this table setStateDetectValue yields -1998, so NaN and any value
    ''' at or below -1998 count as flags.
    ''' </summary>
    Public Shared OsiSampleFlags As New OsiFlagCollection(New OsiFlagData() {OsiFlagData.NaN, _
       New OsiFlagData(OsiSampleFlag.Empty.ToString, -2000, "-", Nothing, False, OsiFlagParam.All), _
       New OsiFlagData(OsiSampleFlag.Pause.ToString, -1999, "pause", Global.DALDATOR.Core.My.Resources.Pause_16, True, OsiFlagParam.All), _
       New OsiFlagData(OsiSampleFlag.Threshold.ToString, -1998, "th", Global.DALDATOR.Core.My.Resources.Threshold_16, False, OsiFlagParam.All)})

    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ByVal flagType As System.Type)
        ' Builds one flag for each member of the enum type passed in.
        Me.New(ctrFlagArray(flagType))
    End Sub
    Public Sub New(ByVal collection As OsiFlagData())
        MyBase.New()
        Me.AddRange(collection)
    End Sub

    ''' <summary>
    ''' Enum.GetNames and Enum.GetValues return members in matching order, so names(i) pairs with
    ''' values(i). Each name serves as both Name and Text, each value is converted to Single, and no
    ''' image is attached. A type that is not an enum makes GetNames throw ArgumentException.
    ''' </summary>
    Private Shared Function ctrFlagArray(ByVal flagType As System.Type) As OsiFlagData()
        Dim names() As String = System.Enum.GetNames(flagType)
        Dim values As Array = System.Enum.GetValues(flagType)
        Dim result As New List(Of OsiFlagData)

        For i As Integer = 0 To names.Length - 1
            result.Add(New OsiFlagData(names(i), values(i), names(i), Nothing, False))
        Next
        Return result.ToArray
    End Function

#Region " IDisposable Support "
    Private _isDisposed As Boolean
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public ReadOnly Property IsDisposed() As Boolean Implements DALDATOR.Core.INTERFACEs.IDisposableEx.IsDisposed
        Get
            Return _isDisposed
        End Get
    End Property
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        If Not _isDisposed Then
            If disposing Then
                Me.DetectValue = 0
                For i As Integer = 0 To Me.Count - 1
                    ' Flags found in OsiSampleFlags or Temperature.FlagData belong to shared
                    ' tables and are left alone. Only the others are disposed, and Contains here
                    ' matches by reference. Every slot is then set to Nothing before the list is
                    ' cleared.
                    If DALDATOR.Core.Classes.Pyrometry.Temperature.FlagData.Contains(Me(i)) Then
                    ElseIf OsiSampleFlags.Contains(Me(i)) Then
                    Else : Me(i).Dispose()
                    End If
                    Me(i) = Nothing
                Next
                Me.Clear()
            End If
        End If
        Me._isDisposed = True
    End Sub
    Public Overloads Sub Dispose() Implements DALDATOR.Core.INTERFACEs.IDisposableEx.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#Region " Flag Getter & Setter "
    ' ###############################################################################################################
    ' Suche den groesten Flagwert
    ' ###############################################################################################################
    Public DetectValue As Single
#Region " Methods requires setStateDetectValue() "
    ''' <summary>
    ''' Each mutation changes the base list first and then rescans, so DetectValue reflects the new
    ''' contents.
    ''' </summary>
    Public Overloads Sub Add(ByVal item As OsiFlagData)
        MyBase.Add(item)
        Me.setStateDetectValue()
    End Sub
    Public Overloads Sub Insert(ByVal index As Integer, ByVal item As OsiFlagData)
        MyBase.Insert(index, item)
        Me.setStateDetectValue()
    End Sub
    Public Overloads Sub AddRange(ByVal collection As System.Collections.Generic.IEnumerable(Of OsiFlagData))
        MyBase.AddRange(collection)
        Me.setStateDetectValue()
    End Sub
    Public Overloads Function Remove(ByVal item As OsiFlagData) As Boolean
        Remove = MyBase.Remove(item)
        Me.setStateDetectValue()
    End Function
    Public Overloads Sub RemoveAt(ByVal index As Integer)
        MyBase.RemoveAt(index)
        Me.setStateDetectValue()
    End Sub
    Public Overloads Sub Clear()
        MyBase.Clear()
        Me.setStateDetectValue()
    End Sub
#End Region
    ''' <summary>
    ''' Finds the boundary of the flag range. NaN values are skipped and the first non-NaN value
    ''' fixes the sign. A later value of that sign replaces DetectValue when it lies nearer zero,
    ''' and values of the other sign are ignored. Example: NaN, -2000, -1999, -1998 gives -1998, and
    ''' 5, 9, 4 gives 4. If the first value is 0, DetectValue stays 0. An empty list, or one holding
    ''' only NaN, leaves DetectValue as NaN.
    ''' </summary>
    Private Sub setStateDetectValue()
        DetectValue = Single.NaN
        For i As Integer = 0 To Me.Count - 1
            If Single.IsNaN(DetectValue) Then
            ElseIf Me(i).Value < 0 AndAlso Me(i).Value > DetectValue Then
            ElseIf Me(i).Value > 0 AndAlso Me(i).Value < DetectValue Then
            Else : Continue For
            End If
            If Single.IsNaN(Me(i).Value) Then
                ' .. do nothing 0,4,5,8,9 are flags
            Else
                DetectValue = Me(i).Value
            End If
        Next
    End Sub
    ' ###############################################################################################################
    ' Prueft, ob flagValue ein Flag in einem Flagbereich (abs(0,4,5) <= 8,9,F10) darstellt.
    ' ###############################################################################################################
    Public Function InsideFlagRange(ByVal value As Single) As Boolean
        ' With DetectValue -1998, both -2000 and -1998 are flags and -1997 is not. A positive
        ' DetectValue makes the range run upward instead. When DetectValue is NaN or 0 both tests
        ' fail, so only NaN is reported.
        If Me.DetectValue < 0 AndAlso value <= Me.DetectValue Then Return True
        If Me.DetectValue > 0 AndAlso value >= Me.DetectValue Then Return True
        ' NaN counts as a flag whatever the table holds.
        If Single.IsNaN(value) Then Return True
        Return False
    End Function
    Public Overloads Function Contains(ByVal value As Single) As Boolean
        For Each flag As OsiFlagData In Me
            ' Uses the OsiFlagData = Single operator, so Contains(Single.NaN) is True whenever a
            ' NaN flag is present.
            If flag = value Then Return True
        Next
        Return False
    End Function
    ' ###############################################################################################################
    ' Suche Flags
    ' ###############################################################################################################
    Public Overridable Overloads ReadOnly Property Flag(ByVal flagValue As Single) As OsiFlagData
        Get
            ' A value outside the flag range returns Nothing without a scan. Inside the range the
            ' first flag with an equal value wins, and a value with no matching entry also gives
            ' Nothing.
            If InsideFlagRange(flagValue) = False Then Return Nothing
            For i As Integer = 0 To Count - 1
                If Me.Item(i) = flagValue Then Return Me(i)
            Next
            Return Nothing
        End Get
    End Property
    Public Overridable Overloads ReadOnly Property Flag(ByVal flagName As String) As OsiFlagData
        Get
            For i As Integer = 0 To Count - 1
                ' Returns the first flag whose Name equals flagName.
                If Me.Item(i).Name = flagName Then Return Me(i)
            Next
            Return Nothing
        End Get
    End Property
#End Region
End Class
End Namespace
