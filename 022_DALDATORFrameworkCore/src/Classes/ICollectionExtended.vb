' Implements a general object collection on List(Of Object), in which adding, removing, searching
' and clearing go through overridable methods. Membership is decided by a two-argument Equals that
' forwards to DALDATORBaseClass.Equals. Remove rebuilds the list from the items that don't match,
' using SetRange, which clears and re-adds through the overridable Add, so a subclass override of
' Add sees every kept item. Clear(True) disposes elements before emptying, and a shared counter
' numbers instances. A switch-contact collection inside #If False forwards each item's threshold,
' name and color changes as a single edit event.
Imports System.Runtime.Serialization.Formatters
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Runtime.CompilerServices
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.EventArgs

Namespace Classes
#Region "-  DALDATORSwitchContactCollection  -"

#If False Then ' DALDATORSwitchContactCollection is built from 016_DALDATORCore/src/Classes/DALDATORSwitchContactCollection.vb
    ''' <summary>
    ''' Subscribes to each item's change events when the item is added and unsubscribes when it is
    ''' removed or replaced, so every contact's edits reach listeners through one event.
    ''' </summary>
    <System.ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))>
    <System.Diagnostics.DebuggerDisplay("{ToString}")>
    Public Class DALDATORSwitchContactCollection
        Inherits DALDATORBaseCollectionClass
        Implements ISwitchContactCollection


        Public Sub New()
            MyBase.New()
        End Sub
        Public Sub New(vCollection As ICollection(Of DALDATORSwitchContact))
            ' The items are copied into a List(Of Object) because the base constructor expects
            ' that element type.
            MyBase.New(New List(Of Object)(vCollection))
        End Sub
#Region "- Methods -"

        Public Overrides Sub Dispose()
            ' Returns early on a repeated call, so the base dispose runs once.
            If IsDisposed Then Exit Sub
            MyBase.Dispose()
        End Sub
        Public Overrides Function ToString() As String
            Return MyBase.ToString()
        End Function

        ''' <summary>
        ''' The three change handlers all forward to OnSwitchContactEditted, so a listener needs
        ''' only one subscription to see threshold, name or color edits.
        ''' </summary>
        Private Sub SwitchContact_ThresholdChanged(sender As Object, e As SwitchContactEventArgs)
            OnSwitchContactEditted(e)
        End Sub
        Private Sub SwitchContact_NameChanged(sender As Object, e As SwitchContactEventArgs)
            OnSwitchContactEditted(e)
        End Sub
        Private Sub SwitchContact_ColorChanged(sender As Object, e As SwitchContactEventArgs)
            OnSwitchContactEditted(e)
        End Sub


#End Region
#Region "- Events -"

        Public Event _ESwitchContactEditted(sender As Object, e As SwitchContactEventArgs) Implements ISwitchContactCollectionEvent._ESwitchContactEditted
        Public Sub OnSwitchContactEditted(e As SwitchContactEventArgs) Implements ISwitchContactCollectionEvent.OnSwitchContactEditted
            RaiseEvent _ESwitchContactEditted(Me, e)
        End Sub

#End Region
#Region "- Functions -"

        Private Sub SetSwitchContactCollection(value As ISwitchContactCollection) Implements ISwitchContactCollection.SetSwitchContactCollection
        End Sub

        ''' <summary>
        ''' The item is stored first and then subscribed. Remove and SetRange undo these same three
        ''' handlers, so each stored item is subscribed exactly once.
        ''' </summary>
        Overridable Overloads Sub Add(vItem As ISwitchContact)
            MyBase.Add(vItem)

            AddHandler vItem._EThresholdChanged, AddressOf SwitchContact_ThresholdChanged
            AddHandler vItem._ENameChanged, AddressOf SwitchContact_NameChanged
            AddHandler vItem._EColorChanged, AddressOf SwitchContact_ColorChanged
        End Sub

        ''' <summary>
        ''' Returns the contact with the largest Threshold that does not exceed vThreshold, or
        ''' Nothing if none does. For thresholds 10, 50 and 30 with vThreshold 40: 10 is taken, 50
        ''' is too high, and 30 replaces 10, so 30 is returned. On equal thresholds the later item
        ''' wins, because the skip test is a strict less-than.
        ''' </summary>
        Function Find(vThreshold As Double) As ISwitchContact Implements ISwitchContactCollectionFunction.Find
            Find = Nothing
            ' The flag marks that a candidate exists. Without it, the first match would be
            ' compared against CurrentThreshold's default of 0, and a negative threshold could
            ' never be chosen.
            Dim FindingThresHold As Boolean
            Dim CurrentThreshold As Double

            For Each aSwitchContact As ISwitchContact In Me

                If vThreshold >= aSwitchContact.Threshold Then
                    If FindingThresHold AndAlso aSwitchContact.Threshold < CurrentThreshold Then
                        Continue For
                    Else
                        Find = aSwitchContact
                        CurrentThreshold = aSwitchContact.Threshold
                        FindingThresHold = True
                    End If


                End If

            Next

        End Function

        ''' <summary>
        ''' The base removal happens before the casts. A vItem that is not an ISwitchContact is
        ''' therefore removed first, and the cast then throws InvalidCastException.
        ''' </summary>
        Public Overrides Sub Remove(vItem As Object)
            MyBase.Remove(vItem)

            RemoveHandler DirectCast(vItem, ISwitchContact)._EThresholdChanged, AddressOf SwitchContact_ThresholdChanged
            RemoveHandler DirectCast(vItem, ISwitchContact)._ENameChanged, AddressOf SwitchContact_NameChanged
            RemoveHandler DirectCast(vItem, ISwitchContact)._EColorChanged, AddressOf SwitchContact_ColorChanged
        End Sub
        Overridable Overloads Sub AddRange(collection As IEnumerable(Of ISwitchContact))
            For Each vItem As ISwitchContact In collection
                Me.Add(vItem)
            Next
        End Sub
        ''' <summary>
        ''' All current items are unsubscribed before the replacement, and everything present
        ''' afterwards is subscribed again. An item that is kept keeps exactly one subscription per
        ''' event.
        ''' </summary>
        Overridable Overloads Sub SetRange(collection As IEnumerable(Of ISwitchContact))
            For Each vOldItem As ISwitchContact In Me
                RemoveHandler vOldItem._EThresholdChanged, AddressOf SwitchContact_ThresholdChanged
                RemoveHandler vOldItem._ENameChanged, AddressOf SwitchContact_NameChanged
                RemoveHandler vOldItem._EColorChanged, AddressOf SwitchContact_ColorChanged
            Next
            MyBase.SetRange(collection)
            For Each vNewItem As ISwitchContact In Me
                AddHandler vNewItem._EThresholdChanged, AddressOf SwitchContact_ThresholdChanged
                AddHandler vNewItem._ENameChanged, AddressOf SwitchContact_NameChanged
                AddHandler vNewItem._EColorChanged, AddressOf SwitchContact_ColorChanged
            Next
        End Sub

        Overridable Overloads Function Contains(vItem As ISwitchContact) As Boolean
            Return MyBase.Contains(vItem)
        End Function

        Overridable ReadOnly Property SwitchContactCollection As DALDATORSwitchContactCollection
            Get
                Return Me
            End Get
        End Property
        Overridable ReadOnly Property IsDisposed As Boolean Implements ISwitchContactCollection.IsDisposed
            Get
                Return MyBase.IsDisposed
            End Get
        End Property

#End Region

#Region "- CollectionImplementation -"


        ''' <summary>
        ''' Builds a new typed array on every read, casting each stored object. A stored
        ''' non-ISwitchContact throws here.
        ''' </summary>
        Overridable ReadOnly Property Items As ISwitchContact()
            Get
                Dim lList As New List(Of ISwitchContact)

                For Each lItem As Object In MyBase.Items
                    lList.Add(DirectCast(lItem, ISwitchContact))
                Next

                Return lList.ToArray
            End Get
        End Property
        Default Overridable Overloads ReadOnly Property Item(vIndex As Integer) As ISwitchContact
            Get
                Return DirectCast(MyBase.Item(vIndex), ISwitchContact)
            End Get

        End Property

#End Region


    End Class
#End If

#End Region



    <System.ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter)), Serializable()>
    <System.Diagnostics.DebuggerDisplay("{ToString}")>
    Partial Public Class ICollectionExtended
        Inherits List(Of Object)
        Implements ICollectionEx


#Region " Implements "

        Private Sub SetCollectionEx(value As ICollectionEx) Implements ICollectionEx.SetCollectionEx


        End Sub
        ''' <summary>
        ''' Clears and then re-adds through the overridable Add, so subclass logic runs for each new
        ''' item. Remove depends on this to rebuild the list.
        ''' </summary>
        Overridable Overloads Sub SetRange(collection As IEnumerable(Of Object)) Implements ICollectionExFunction.SetRange
            Clear()
            AddRange(collection)
        End Sub

        ''' <summary>
        ''' Overloads with the same signature as List.Add hides the base method by signature. Calls
        ''' made through a List(Of Object) or IList reference reach the base Add and skip any
        ''' override.
        ''' </summary>
        Overridable Overloads Sub Add(vItem As Object) Implements ICollectionExFunction.Add
            MyBase.Add(vItem)
        End Sub

        Overridable Overloads Sub Clear() Implements ICollectionExFunction.Clear
            MyBase.Clear()
        End Sub
        ''' <summary>
        ''' Every membership test in this class (Remove and Contains) uses this method, not List's
        ''' default equality, so DALDATORBaseClass.Equals decides what counts as the same item.
        ''' </summary>
        Overridable Overloads Function Equals(vObject1 As Object, vObject2 As Object) As Boolean Implements ICollectionExFunction.Equals
            Return DALDATORBaseClass.Equals(vObject1, vObject2)
        End Function
#End Region
#Region "- XMLDATA -"

        ''' <summary>
        ''' Forwards to Basics.XmlDeserialize and returns an untyped Object, which the caller casts
        ''' to vType.
        ''' </summary>
        Public Shared Function XmlDeserialize(vXmlPath As String, vType As Type) As Object
            Return Basics.XmlDeserialize(vXmlPath, vType)

        End Function

#End Region
#Region "- Collection Members -"
        Overridable Overloads Function ToArray() As Object() Implements ICollectionExFunction.ToArray
            Return MyBase.ToArray()

        End Function

        ''' <summary>
        ''' Loops through the overridable Add instead of calling List.AddRange, so an override
        ''' applies to each element.
        ''' </summary>
        Overridable Overloads Sub AddRange(collection As IEnumerable(Of Object)) Implements ICollectionExFunction.AddRange
            For Each Item As Object In collection
                Add(Item)

            Next
        End Sub
        ''' <summary>
        ''' Removes every item equal to vItem, not just the first. For [a, b, a], removing a keeps
        ''' [b] and passes it to SetRange, which clears and re-adds it.
        ''' </summary>
        Overridable Overloads Sub Remove(vItem As Object) Implements ICollectionExFunction.Remove
            Dim liste As New List(Of Object)

            For Each Item As Object In Me

                ' An empty branch, so a matching item is simply not copied into the new list.
                If Equals(vItem, Item) Then

                Else
                    liste.Add(Item)
                End If
            Next

            SetRange(liste)
        End Sub
        ''' <summary>
        ''' Disposes each IDisposable element when disposing is True, and removes it. Removing an
        ''' element inside For Each would break the enumerator, so whenever Count changes the scan
        ''' restarts from the top via Continue Do.
        ''' </summary>
        Overridable Overloads Sub Clear(disposing As Boolean) Implements ICollectionExFunction.Clear
            Do
                ' Because Remove rebuilds the whole list, the enumerator of this For Each becomes
                ' stale once anything is removed. Comparing Count before and after each step
                ' detects that and triggers the restart.
                For Each Item As Object In Me

                    Dim c As Integer = Count
                    If disposing AndAlso TypeOf Item Is IDisposable Then
                        ' Item is typed Object, so this Dispose call is late-bound. It needs
                        ' Option Strict Off and resolves at run time.
                        Item.Dispose()
                    End If
                    If Contains(Item) Then
                        Remove(Item)
                    End If

                    ' With three disposable items, each pass removes the first item and restarts,
                    ' so the list goes 3, 2, 1, 0. A pass that changes nothing falls through to
                    ' Exit Do.
                    If c <> Count Then
                        Continue Do
                    End If


                Next
                Exit Do
            Loop

            ' Empties whatever is left, including items that the remove step did not take out.
            Clear()
        End Sub
        ''' <summary>
        ''' A linear scan using the two-argument Equals. The Count check only skips building an
        ''' enumerator when the list is empty.
        ''' </summary>
        Overridable Overloads Function Contains(vObject As Object) As Boolean Implements ICollectionExFunction.Contains
            If Count > 0 Then
                For Each Item As Object In Me

                    If Equals(Item, vObject) Then
                        Return True
                    End If

                Next
            End If

            Return False
        End Function


#End Region

#Region " Construktor "
        Public Sub New()
            MyBase.New()

            ' The counter is shared by all instances. Each new instance takes the next value as
            ' its _vID, and Dispose(True) decrements the counter again.
            _vIDCounter += 1
            _vID = _vIDCounter
        End Sub
        Public Sub New(Collection As ICollection(Of Object))
            ' Items pass straight to List's constructor, so the overridable Add is not called for
            ' them, and the ID counter is not advanced.
            MyBase.New(Collection)


        End Sub

#End Region
#Region " Dispose "
        ''' <summary>
        ''' Clear(True) disposes and removes the elements before the counter is decremented. The
        ''' flag is set even when disposing is False, and any later call skips the work.
        ''' </summary>
        Protected Overridable Overloads Sub Dispose(disposing As Boolean)
            If Not IsDisposed Then
                If disposing Then

                    Me.Clear(True)
                    _vIDCounter -= 1
                End If
            End If
            _vIsDisposed = True

        End Sub
        Overridable Overloads Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            ' Tells the garbage collector not to run a finalizer for this instance once cleanup
            ' has run.
            GC.SuppressFinalize(Me)
        End Sub
#End Region
#Region " Variables "
        Dim _vIsDisposed As Boolean
        ''' <summary>
        ''' Shared, so it counts instances across the whole process, not per collection.
        ''' </summary>
        Private Shared _vIDCounter As Integer
        Private _vID As Integer
#End Region
#Region " .ToString "
        Public Overrides Function ToString() As String
            ' Produces text such as {ICollectionExtended, Count=3}, or {ICollectionExtended <Is
            ' Disposed>, Count=0} after disposal. GetType.Name shows the runtime subclass name.
            Return "{" & String.Format("{0}{1}, Count={2}", Me.GetType.Name, IIf(IsDisposed, " <Is Disposed>", ""), Count) & "}"
        End Function
#End Region
#Region " Properties "

        Overridable ReadOnly Property CollectionEx As ICollectionEx Implements ICollectionEx.CollectionEx
            Get
                Return Me
            End Get
        End Property
        Overridable ReadOnly Property IsDisposed As Boolean Implements ICollectionEx.IsDisposed
            Get
                Return _vIsDisposed
            End Get
        End Property
#End Region
#Region " PropertyImplements "

        ''' <summary>
        ''' The getter returns a fresh array copy, so changing it does not touch the collection. The
        ''' setter replaces all contents through SetRange.
        ''' </summary>
        Overridable Overloads Property Items As Object() Implements ICollectionExProperty.Items
            Get
                Return Me.ToArray
            End Get
            Set(value As Object())
                SetRange(value)
            End Set
        End Property
        ''' <summary>
        ''' Copies the whole list into an array on every access, so each read costs time in
        ''' proportion to Count. A bad index throws IndexOutOfRangeException from the array.
        ''' </summary>
        Overridable Overloads ReadOnly Property Item(vIndex As Integer) As Object Implements ICollectionExProperty.Item
            Get
                Return Me.Items(vIndex)
            End Get
        End Property

        ''' <summary>
        ''' Shadows hides List.Count by name. A caller holding a List(Of Object) reference still
        ''' reaches the base property.
        ''' </summary>
        Overridable Shadows ReadOnly Property Count As Integer Implements ICollectionExProperty.Count
            Get
                Return MyBase.Count
            End Get
        End Property

#End Region


        ''' <summary>
        ''' Builds a full array copy just to test for zero elements, so it gives the same answer as
        ''' Count = 0 at higher cost.
        ''' </summary>
        Overridable ReadOnly Property IsEmpty As Boolean Implements ICollectionExProperty.IsEmpty
            Get
                Return Items.Count = 0
            End Get
        End Property
    End Class

End Namespace
