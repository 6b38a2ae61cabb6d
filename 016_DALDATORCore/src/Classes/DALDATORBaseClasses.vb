Imports DALDATOR.Core.INTERFACEs
Imports System
Imports System.ComponentModel

Namespace Classes

#Region " DALDATORCollectionClass "

    <Serializable()> _
    <System.Diagnostics.DebuggerDisplay("{ToString}")> _
    <TypeConverter(GetType(ExpandableObjectConverter))> Partial Public Class DALDATORCollectionClass
        Inherits List(Of Object)
        Implements DALDATOR.Core.INTERFACEs.ICollectionEx

        Private Shared _vIDCounter As Integer
        Protected _vID As Integer
        Private _vIsDisposed As Boolean

#Region " DALDATOR.Core.INTERFACEs.ICollectionEx Interface "
#Region " SetCollectionEx "
        ''' <summary>
        ''' The value is ignored: CollectionEx always returns this instance.
        ''' </summary>
        Private Sub SetCollectionEx(ByVal value As INTERFACEs.ICollectionEx) Implements INTERFACEs.ICollectionEx.SetCollectionEx
        End Sub
#End Region
#End Region

#Region " New, Equals, SetRange,  AddRange, Add, Clear, Remove, Contains "
        ''' <summary>  removes all items from this collection and then adds all specified ones. </summary>
        ''' <param name="collection">collection to set</param>
        ''' <remarks></remarks>
        Public Overridable Sub SetRange(ByVal collection As IEnumerable(Of Object)) Implements INTERFACEs.ICollectionExFunction.SetRange
            ' Clearing first means items in both the old and new contents are not kept twice. Both
            ' calls are overridable, so a derived class's per-item handling runs for every new
            ' item.
            Clear()
            AddRange(collection)
        End Sub

        ''' <summary>
        ''' Adds a new item
        ''' </summary>
        ''' <param name="vItem">item to add</param>
        ''' <remarks></remarks>
        Public Overridable Overloads Sub Add(ByVal vItem As Object) Implements INTERFACEs.ICollectionExFunction.Add
            ' No null or duplicate check at this level; derived classes add their own.
            MyBase.Add(vItem)
        End Sub

        ''' <summary>  clears all currently existing items </summary>
        ''' <remarks></remarks>
        Public Overridable Overloads Sub Clear() Implements INTERFACEs.ICollectionExFunction.Clear
            MyBase.Clear()
        End Sub

        ''' <summary>
        ''' Checks whether two items are the same
        ''' </summary>
        ''' <param name="vObject1">item 1</param>
        ''' <param name="vObject2">item 2</param>
        ''' <returns>Same = True, obviously not = False</returns>
        ''' <remarks></remarks>
        Public Overridable Overloads Function Equals(ByVal vObject1 As Object, ByVal vObject2 As Object) As Boolean Implements INTERFACEs.ICollectionExFunction.Equals
            ' All membership tests (Contains, Remove) use this comparison rather than the List
            ' default equality.
            Return DALDATORBaseClass.Equals(vObject1, vObject2)
        End Function

        Public Overridable Overloads Function ToArray() As Object() Implements INTERFACEs.ICollectionExFunction.ToArray
            Return MyBase.ToArray
        End Function

        ''' <summary> adds all items in the collection to this collection </summary>
        Public Overridable Overloads Sub AddRange(ByVal collection As IEnumerable(Of Object)) Implements INTERFACEs.ICollectionExFunction.AddRange
            ' Each item goes through the overridable Add, so derived checks apply one item at a
            ' time. A Nothing collection throws NullReferenceException.
            For Each mGraphicObject In collection
                Add(mGraphicObject)
            Next
        End Sub

        ''' <summary>
        ''' Removes the specified item from the collection
        ''' </summary>
        ''' <param name="vItem">item to remove</param>
        ''' <remarks></remarks>
        Public Overridable Overloads Sub Remove(ByVal vItem As Object) Implements INTERFACEs.ICollectionExFunction.Remove
            ' Every item equal to vItem is dropped, not only the first. The kept items are put
            ' back through the overridable SetRange, so a derived Add runs again for each of them.
            ' The list is rebuilt even when vItem is not present.
            Dim mTemp As New List(Of Object)
            For Each mItem In Me
                If Equals(vItem, mItem) Then
                Else
                    mTemp.Add(mItem)
                End If
            Next
            SetRange(mTemp)
        End Sub

        ''' <summary>
        ''' Clears all items from this collection
        ''' </summary>
        ''' <param name="disposing">if true then all items will be disposed</param>
        Public Overridable Overloads Sub Clear(ByVal disposing As Boolean) Implements INTERFACEs.ICollectionExFunction.Clear
' Once an item has been removed, the jump back to this label leaves the For Each before its
' enumerator sees the changed list. Otherwise the next step would throw InvalidOperationException.
' The scan then restarts from the first remaining item.
WhileRemove:
            For Each mItem In Me
                Dim mCountBefore As Integer = Count
                ' Late-bound call on Object.
                If disposing AndAlso TypeOf mItem Is System.IDisposable Then mItem.Dispose()
                If Contains(mItem) Then Remove(mItem)
                If mCountBefore <> Count Then GoTo WhileRemove
            Next
            ' Empties the list even if an item was not removed inside the loop.
            Clear()
        End Sub

        ''' <summary>  if the collection contains the specified item </summary>
        Public Overridable Overloads Function Contains(ByVal vObject As Object) As Boolean Implements INTERFACEs.ICollectionExFunction.Contains
            If Count > 0 Then
                For Each mItem In Me
                    If Equals(mItem, vObject) Then Return True
                Next
            End If
            Return False
        End Function
#End Region

#Region " Properties: CollectionEx, IsDisposed, Items, Item(), Count, IsEmpty, XmlDeserialize(...) "
#Region " CollectionEx "
        ''' <summary>
        ''' returns current implementation of ICollectionEx
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overridable ReadOnly Property CollectionEx() As INTERFACEs.ICollectionEx Implements INTERFACEs.ICollectionEx.CollectionEx
            Get
                Return Me
            End Get
        End Property
#End Region

#Region " IsDisposed As Boolean   "
        ''' <summary>
        ''' Shadows the List member; reflects only the flag set by Dispose(Boolean).
        ''' </summary>
        Public Overridable Shadows ReadOnly Property IsDisposed() As Boolean Implements INTERFACEs.ICollectionEx.IsDisposed
            Get
                Return _vIsDisposed
            End Get
        End Property
#End Region

#Region " Items "
        ''' <summary>  List of all items in this collection, sets all specified items </summary>
        ''' <remarks></remarks>
        Public Overridable Overloads Property Items() As Object() Implements INTERFACEs.ICollectionExProperty.Items
            Get
                ' Returns a new array, so changing it does not change the collection.
                Return ToArray()
            End Get
            Set(ByVal value() As Object)
                ' Replaces the whole contents through SetRange.
                SetRange(value)
            End Set
        End Property

        ''' <summary>
        ''' returns a child
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overridable Overloads ReadOnly Property Item(ByVal vIndex As Integer) As Object Implements INTERFACEs.ICollectionExProperty.Item
            Get
                ' Copies all items on every call. An index outside 0 to Count - 1 throws.
                Return Items(vIndex)
            End Get
        End Property

        ''' <summary>
        ''' returns count of childs
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overridable Overloads ReadOnly Property Count As Integer Implements INTERFACEs.ICollectionExProperty.Count
            Get
                Return MyBase.Count
            End Get
        End Property

        ''' <summary>
        ''' Is this collection empty
        ''' </summary>
        ''' <value></value>
        ''' <returns>True if empty</returns>
        ''' <remarks></remarks>
        Public Overridable ReadOnly Property IsEmpty() As Boolean Implements INTERFACEs.ICollectionExProperty.IsEmpty
            Get
                ' Goes through Items, so this also copies the list.
                Return Items.Count = 0
            End Get
        End Property

#End Region

#Region " XmlDeserialize(..)  As Object "
        ''' <summary>
        ''' Tries to deserialize an xml file
        ''' </summary>
        ''' <param name="vXmlPath">filename of xml file to deserialize</param>
        ''' <param name="vType">Type of serialized class, use GetType statement to access</param>
        ''' <returns>Object, need to be casted to specified vType</returns>
        ''' <remarks>call static method by using:
        ''' file to deserialize:
        ''' xmlFile = "C:\Test\SerializedTerminal.xml"
        ''' deserialized terminal:
        ''' dim terminal as ITerminal = ITerminal.Xmldeserialize(xmlFile, GetType(ITerminal))
        ''' </remarks>
        Public Shared Function XmlDeserialize(ByVal vXmlPath As String, ByVal vType As Type) As Object
            Return Basics.XmlDeserialize(vXmlPath, vType)
        End Function
#End Region
#End Region

#Region " New, Constructor, Dispose "
        ''' <summary>
        ''' Increments _vIDCounter and takes its new value as the ID. If _vIDCounter is 2, this
        ''' instance gets 3.
        ''' </summary>
        Public Sub New()
            _vIDCounter += 1
            _vID = _vIDCounter
        End Sub

        Public Sub New(ByVal Collection As ICollection(Of Object))
            MyBase.New(Collection)
        End Sub

        ''' <summary>
        ''' Items are cleared and disposed only when disposing is True and the object is not already
        ''' disposed. With disposing False, only the flag is set.
        ''' </summary>
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not IsDisposed Then
                If disposing Then
                    Clear(True)
                    _vIDCounter -= 1
                End If
            End If
            _vIsDisposed = True
        End Sub

        Public Overridable Sub Dispose() Implements System.IDisposable.Dispose
            Dispose(True)
            ' After explicit disposal, the GC does not need to finalize this object.
            System.GC.SuppressFinalize(Me)
        End Sub
#End Region

#Region " ToString function  As String "
        ''' <summary>
        ''' Used by DebuggerDisplay. With 3 items this gives "{DALDATORCollectionClass, Count=3}",
        ''' or "{DALDATORCollectionClass &lt;Is Disposed&gt;, Count=3}" after disposal.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return "{" & _
                                    String.Format("{0}{1}, Count={2}", Me.GetType.Name, _
                                    IIf(IsDisposed, " <Is Disposed>", ""), Count) & _
                                    "}"
        End Function
#End Region
    End Class

#End Region

#Region " DALDATORChildColloction "

    ''' <summary>
    ''' used as a child collection for child containers
    ''' </summary>
    ''' <remarks></remarks>
    <System.Diagnostics.DebuggerDisplay("{ToString}")> _
    <TypeConverter(GetType(ExpandableObjectConverter))> Partial Public Class DALDATORChildColloction
        Inherits DALDATORCollectionClass

        Private _vCorrespondenceBaseClass As DALDATORBaseClass

#Region " New(vCorrespondenceBaseClass As DALDATORBaseClass) "
        ''' <summary>
        ''' The owner whose children this collection holds. DirectCast throws InvalidCastException
        ''' for an IBaseClass that is not a DALDATORBaseClass.
        ''' </summary>
        Public Sub New(ByVal vCorrespondenceBaseClass As Interfaces.IBaseClass)
            MyBase.New()
            Me._vCorrespondenceBaseClass = DirectCast(vCorrespondenceBaseClass, DALDATORBaseClass)
        End Sub
#End Region

#Region " Add(vChild As Object), AddRange(vChilds As IEnumerable), SetRange(vChilds As IEnumerable) "

        ''' <summary>
        ''' Adds a new Childs
        ''' </summary>
        ''' <param name="vChild">Child to add</param>
        ''' <remarks></remarks>
        Public Overloads Overrides Sub Add(ByVal vChild As Object)
            ' Items rejected by Basics.IsNotNullOrEmptyObject are ignored without error. Items
            ' already contained are ignored the same way.
            If Basics.IsNotNullOrEmptyObject(vChild) Then
                If Not Contains(vChild) Then
                    MyBase.Add(vChild)
                    ' Items that do not resolve to a base class are only logged. Base-class items
                    ' are moved under the owner.
                    Dim mIBaseClass As INTERFACEs.IBaseClass = Basics.GetBaseClass(vChild)
                    If mIBaseClass Is Nothing Then
                        WriteLine(_vCorrespondenceBaseClass, String.Format("ChildAdded TypeOf<{0}>", vChild.GetType.Name))
                    Else
                        ' SetClassParent is called only when the parent actually changes.
                        If Not DALDATORBaseClass.Equals(mIBaseClass.ClassParent, _vCorrespondenceBaseClass) Then
                            mIBaseClass.SetClassParent(_vCorrespondenceBaseClass)
                        End If
                        Dim mParentIBaseClass As INTERFACEs.IBaseClass = Basics.GetBaseClass(mIBaseClass.ClassParent)
                        ' A child's error is copied up only when the parent has none, so an
                        ' existing parent error is never overwritten.
                        If mIBaseClass.IsError AndAlso mParentIBaseClass IsNot Nothing AndAlso Not mParentIBaseClass.IsError Then _
                            DirectCast(mParentIBaseClass, DALDATOR.Core.Interfaces.IErrorFunction).CopyError(mIBaseClass.ErrorImpl)
                    End If
                End If
            End If
        End Sub

        Private Sub WriteLine(ByVal vChild As Object, ByVal vEvent As String)
            ' Logs only when Debug.Enabled_BaseClass is set and the target resolves to a base
            ' class.
            If Not Debug.Enabled_BaseClass Then Exit Sub
            Dim mIBaseClass As INTERFACEs.IBaseClass = Basics.GetBaseClass(vChild)
            If Not mIBaseClass Is Nothing Then DirectCast(mIBaseClass, Classes.DALDATORBaseClass).WriteLine(vEvent)
        End Sub

        ''' <summary>
        ''' Adds new Childs
        ''' </summary>
        ''' <param name="vChilds">Childs to add</param>
        ''' <remarks></remarks>
        Public Overrides Sub AddRange(ByVal vChilds As System.Collections.Generic.IEnumerable(Of Object))
            ' Each child goes through Add, so duplicates are skipped and each child is reparented.
            For Each mChild In vChilds
                Add(mChild)
            Next
        End Sub

        ''' <summary>
        ''' Sets a child collection
        ''' </summary>
        ''' <param name="vChilds">Collection of childs</param>
        ''' <remarks></remarks>
        Public Overrides Sub SetRange(ByVal vChilds As System.Collections.Generic.IEnumerable(Of Object))
            Clear()
            AddRange(vChilds)
        End Sub

#End Region

#Region " Equals(vChild1 as Object,vChild2 as Object), CopyError(...), ClearLastError(...), "

        ''' <summary>
        ''' Checks whether two childs are the same
        ''' </summary>
        ''' <param name="vChild1">Child 1</param>
        ''' <param name="vChild2">Child 2</param>
        ''' <returns>Same = True, obviously not = False</returns>
        ''' <remarks></remarks>
        Public Overloads Overrides Function Equals(ByVal vChild1 As Object, ByVal vChild2 As Object) As Boolean
            Return DALDATORBaseClass.Equals(vChild1, vChild2)
        End Function

        Public Sub CopyError(ByVal e As Core.EventArgs.ErrorEventArgs)
        End Sub

        ''' <summary>
        ''' clears last error in all collection errorable baseclass childs
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub ClearLastError()
            ' Only children that resolve to a base class and are in error are cleared. Other items
            ' are skipped.
            If Count > 0 Then
                Dim mIBaseClass As INTERFACEs.IBaseClass
                For Each mChild In Me
                    mIBaseClass = Basics.GetBaseClass(mChild)
                    If mIBaseClass IsNot Nothing AndAlso mIBaseClass.IsError Then mIBaseClass.ClearLastError()
                Next
            End If
        End Sub


        ''' <summary>  if the collection contains the specified child </summary>
        Public Overloads Overrides Function Contains(ByVal vChild As Object) As Boolean
            If Count > 0 Then
                For Each mItem In Me
                    If Equals(mItem, vChild) Then Return True
                Next
            End If
            Return False
        End Function

#End Region

#Region " Item(), Items "
        ''' <summary>
        ''' returns a child
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides ReadOnly Property Item(ByVal vIndex As Integer) As Object
            Get
                ' The base Item indexes a fresh copy from the Items below. An index outside 0 to
                ' Count - 1 throws.
                Return MyBase.Item(vIndex)
            End Get
        End Property

        ''' <summary>  List of all childs in this collection, sets all specified childs </summary>
        ''' <remarks></remarks>
        Public Overrides Property Items() As Object()
            Get
                ' Returns a new array; changing it does not change the collection.
                Dim mList As New List(Of Object)
                For Each mItem In Me
                    mList.Add(mItem)
                Next
                Return mList.ToArray()
            End Get
            Set(ByVal value() As Object)
                ' The base setter calls the overridable SetRange, so every child passes through
                ' this class's Add and is reparented.
                MyBase.Items = value
            End Set
        End Property

#End Region

#Region " GrandChilds  As Object() "
        ''' <summary>
        ''' Returns a collection of all grandchilds
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property GrandChilds() As Object()
            Get
                ' All descendants of the owner, depth-first, including its direct children. If the
                ' owner has child B and B has child C, this returns {B, C}. Throws if the owner is
                ' Nothing.
                Return GetGrandChilds(_vCorrespondenceBaseClass, New List(Of Object)).ToArray()
            End Get
        End Property

        Private Function GetGrandChilds(ByVal vBaseClass As Interfaces.IBaseClass, ByVal vCollection As List(Of Object)) As List(Of Object)
            If vBaseClass.ClassChilds.Count > 0 Then
                For Each mGrandChild In vBaseClass.ClassChilds
                    ' Each object is added once, which also stops endless recursion when children
                    ' refer back to an ancestor.
                    If Not vCollection.Contains(mGrandChild) Then
                        vCollection.Add(mGrandChild)
                        If TypeOf mGrandChild Is Interfaces.IBaseClass Then
                            ' Only IBaseClass items, or the BaseClass of IBaseClassEx items, are
                            ' descended into. Other items are collected but not searched.
                            ' IBaseClass is tested first.
                            vCollection = GetGrandChilds(DirectCast(mGrandChild, Interfaces.IBaseClass), vCollection)
                        ElseIf TypeOf mGrandChild Is Interfaces.IBaseClassEx Then
                            vCollection = GetGrandChilds(DirectCast(mGrandChild, Interfaces.IBaseClassEx).BaseClass, vCollection)
                        End If
                    End If
                Next
            End If
            Return vCollection
        End Function

#End Region

#Region " remove(vChild as object), clear(), "

        ''' <summary>
        ''' Removes the specified child from the collection
        ''' </summary>
        ''' <param name="vChild">Child to remove</param>
        ''' <remarks></remarks>
        Public Overrides Sub Remove(ByVal vChild As Object)
            ' Nothing and items not contained are ignored.
            If vChild IsNot Nothing AndAlso Contains(vChild) Then
                MyBase.Remove(vChild)
                Dim mIBaseClass As INTERFACEs.IBaseClass = Basics.GetBaseClass(vChild)
                If mIBaseClass Is Nothing Then
                    WriteLine(_vCorrespondenceBaseClass, String.Format("ChildRemoved TypeOf<{0}>", vChild.GetType.Name))
                Else
                    Dim mBaseClass As Object = mIBaseClass.ClassParent
                    Dim mDaldatorBaseClass As DALDATORBaseClass = DirectCast(Basics.GetBaseClass(mIBaseClass.ClassParent), DALDATORBaseClass)
                    If mDaldatorBaseClass <> Nothing Then mIBaseClass.SetClassParent(Nothing)
                    ' Clears the parent's error only if it came from this child; this undoes the
                    ' error propagation done in Add.
                    If mDaldatorBaseClass IsNot Nothing AndAlso mDaldatorBaseClass.IsError AndAlso mDaldatorBaseClass.SourceError.Equals(mIBaseClass) Then mDaldatorBaseClass.ClearLastError()
                    ' Mirrors the removal in the owner's derived collection. If that collection
                    ' removes the child here again, the Contains check above returns early.
                    If TypeOf _vCorrespondenceBaseClass.DerivedClass Is DALDATORBaseCollectionClass Then
                        DirectCast(_vCorrespondenceBaseClass.DerivedClass, DALDATORBaseCollectionClass).Remove(vChild)
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Only empties the list: children keep their ClassParent and any error they passed up.
        ''' </summary>
        Public Overrides Sub Clear()
            MyBase.Clear()
        End Sub

#End Region

#Region " ToString   As String "
        ''' <summary>
        ''' With 2 children this gives "{DALDATORChildColloction; Count=2}".
        ''' </summary>
        Public Overrides Function ToString() As String
            Return "{DALDATORChildColloction; Count=" & Count & "}"
        End Function
#End Region
    End Class

#End Region

#Region " DALDATORBaseCollectionClass "
    ''' <summary>
    ''' base collectionclass
    ''' daldator collection class that contains and implements the following members: 
    ''' 1. interface: BaseClassEx(Control)Impl, BaseClass
    ''' 2. interface: SettingsImpl, Settings, Default Settings(Handling)
    ''' 3. interface: DebugImpl, expanded with: ClearLastError(), CopyError(new baseclass as source), SetError(and ClearLastError by using setError(null))
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    <System.Diagnostics.DebuggerDisplay("{ToString}")> _
    <TypeConverter(GetType(ExpandableObjectConverter))> Public Class DALDATORBaseCollectionClass
        Inherits DALDATORCollectionClass
        Implements INTERFACEs.IBaseCollectionClass

#Region " DALDATOR Base Class "
#Region " Events ( # _EError, # _ESettingsLoaded, # _ESettingsSaving "

        ''' <summary>  if an error was set, only fired by set error procedure </summary>
#Region " _EError(...) As ErrorEventHandler "
        ''' <summary>
        ''' Raised with this collection as sender.
        ''' </summary>
        Public Shadows Event _EError As INTERFACEs.IErrorEvents._EErrorEventHandler Implements INTERFACEs.IErrorEvents._EError

        ''' <summary>  Raises the new error event </summary>
        Protected Overloads Sub OnError(ByVal e As Core.EventArgs.ErrorEventArgs)
            RaiseEvent _EError(Me, e)
        End Sub

        Private Sub OnError1(ByVal e As Core.EventArgs.ErrorEventArgs) Implements Interfaces.IErrorEvents.OnError
            Me.OnError(e)
        End Sub

#End Region
#Region " _ESettingsLoaded(...) As SettingsEventHandler "
        ''' <summary>
        ''' A Baseclass settings have been loaded  
        ''' </summary>
        ''' <remarks></remarks>
        Public Shadows Event _ESettingsLoaded As INTERFACEs.IBaseSettingsEvent._ESettingsLoadedEventHandler Implements INTERFACEs.IBaseSettingsEvent._ESettingsLoaded

        ''' <summary>
        ''' settings have been loaded </summary>
        ''' <param name="e">settings args</param>
        ''' <remarks></remarks>
        Protected Overridable Overloads Sub OnSettingsLoaded(ByVal e As Core.EventArgs.SettingsEventArgs)
            RaiseEvent _ESettingsLoaded(Me, e)
        End Sub

        ''' <summary>
        ''' Interface calls go through the Overridable OnSettingsLoaded, so derived overrides also
        ''' run.
        ''' </summary>
        Private Overloads Sub OnSettingsLoaded1(ByVal e As Core.EventArgs.SettingsEventArgs) Implements Core.INTERFACEs.IBaseSettingsEvent.OnSettingsLoaded
            Me.OnSettingsLoaded(e)
        End Sub

#End Region
#Region " _ESettingsSaving(...) As SettingsEventHandler "

        ''' <summary>  Settings Are About To save to file</summary>
        ''' <remarks> </remarks>
        Public Shadows Event _ESettingsSaving As INTERFACEs.IBaseSettingsEvent._ESettingsSavingEventHandler Implements INTERFACEs.IBaseSettingsEvent._ESettingsSaving

        ''' <summary>  about to save settings </summary>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Protected Overridable Overloads Sub OnSettingsSaving(ByVal e As DALDATOR.Core.EventArgs.SettingsEventArgs)
            RaiseEvent _ESettingsSaving(Me, e)
        End Sub

        Private Overloads Sub OnSettingsSaving1(ByVal e As Core.EventArgs.SettingsEventArgs) Implements INTERFACEs.IBaseSettingsEvent.OnSettingsSaving
            Me.OnSettingsSaving(e)
        End Sub

#End Region
#End Region
#Region " Members ( #IBaseClassEx "
        ''' <summary>
        ''' Should be set in derived class constructor: (Me as Interfaces.IBaseClassEx) 
        ''' if derived class not implements interfacebaseclassEX than call MyBase(IBaseClass)-constructor
        ''' </summary>
        ''' <remarks></remarks>
        Private Overloads Sub SetBaseClassEx(ByVal value As INTERFACEs.IBaseClassEx) Implements INTERFACEs.IBaseClassEx.SetBaseClassEx
            ' The value is checked by Basics.CheckIfNullOrEmpty before it is stored.
            Basics.CheckIfNullOrEmpty(value)
            _vBaseClassEx = value
        End Sub

        ''' <summary>
        ''' Implemented Baseclassex
        ''' instance of implemented Baseclassex : (IBaseclassex)
        ''' </summary>
        ''' <remarks></remarks>
        Private WithEvents _vBaseClassEx As INTERFACEs.IBaseClassEx

        Private Overloads Sub SetBaseClass(ByVal value As DALDATORBaseClass) Implements IBaseClassEx.SetBaseClass
            ' The wrapper must be set before a base class can be passed on to it.
            Basics.CheckIfNullOrEmpty(_vBaseClassEx)
            _vBaseClassEx.SetBaseClass(value)
        End Sub

        ''' <summary>
        ''' Retreives the actual baseclass
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Protected Friend Overridable ReadOnly Property BaseClassEx() As IBaseClassEx Implements INTERFACEs.IBaseClassEx.BaseClassEx
            Get
                Return _vBaseClassEx
            End Get
        End Property

        ''' <summary>
        ''' Retreives the baseclass
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overridable ReadOnly Property BaseClass() As DALDATORBaseClass Implements INTERFACEs.IBaseClassEx.BaseClass
            Get
                ' Nothing until a wrapper has been set.
                If _vBaseClassEx Is Nothing Then Return Nothing
                Return _vBaseClassEx.BaseClass
            End Get
        End Property

#Region " IBaseCollectionClass "
        ''' <summary>
        ''' Interfaces.IBaseCollectionClass 
        ''' </summary>
        ''' <remarks></remarks>
        Friend Overridable Sub SetBaseCollectionClass(ByVal value As IBaseCollectionClass)
        End Sub

        Private Overloads Sub SetBaseCollectionClass1(ByVal value As IBaseCollectionClass) Implements INTERFACEs.IBaseCollectionClass.SetBaseCollectionClass
            Me.SetBaseCollectionClass(value)
        End Sub

#End Region

#Region " Add, Remove, AddRange "
        ''' <summary>
        ''' Keeps this list and BaseClass.ClassChilds in step. Throws NullReferenceException when
        ''' BaseClass is Nothing.
        ''' </summary>
        Public Overrides Sub Add(ByVal vItem As Object)
            MyBase.Add(vItem)
            BaseClass.ClassChilds.Add(vItem)
        End Sub

        ''' <summary>
        ''' Removes from this list first, then from BaseClass.ClassChilds.
        ''' </summary>
        Public Overrides Sub Remove(ByVal vItem As Object)
            MyBase.Remove(vItem)
            BaseClass.ClassChilds.Remove(vItem)
        End Sub

        Public Overrides Sub AddRange(ByVal collection As IEnumerable(Of Object))
            MyBase.AddRange(collection)
            BaseClass.ClassChilds.AddRange(Me)
        End Sub
#End Region

#Region " Error "
        ''' <summary> if an error has occured newvalue is true and vice vera. Similair to IError.IsError or ITXTError.IsError, just more simple. </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overridable ReadOnly Property IsError() As Boolean Implements INTERFACEs.IBaseClassEx.IsError
            Get
                ' Without a wrapper the collection is never in error.
                If _vBaseClassEx Is Nothing Then Return False
                Return _vBaseClassEx.IsError
            End Get
        End Property

#End Region

#Region " IsDisposed, Dispose "
        ''' <summary>
        ''' if this object is disposed (cleared) than true else false
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overridable Shadows ReadOnly Property IsDisposed() As Boolean Implements INTERFACEs.IBaseClassEx.IsDisposed
            Get
                ' Without a wrapper the collection counts as disposed, so Dispose below does
                ' nothing.
                If _vBaseClassEx Is Nothing Then Return True
                Return _vBaseClassEx.IsDisposed
            End Get
        End Property

        ''' <summary>
        ''' Checks whether this class is disposing or not
        ''' </summary>
        ''' <value></value>
        ''' <returns>true if the class is disposing, false if not</returns>
        ''' <remarks></remarks>
        Protected Overridable ReadOnly Property IsDisposing() As Boolean Implements INTERFACEs.IBaseClassEx.IsDisposing
            Get
                If _vBaseClassEx Is Nothing Then Return False
                Return BaseClassEx.IsDisposing
            End Get
        End Property

#End Region
#End Region

#End Region

        Public Overridable ReadOnly Property BaseCollectionClass() As IBaseCollectionClass
            Get
                Return Me
            End Get
        End Property

#Region " Overridden Function IsEmpty As Boolean "
        ''' <summary>
        ''' Checks whether the collection is empty or not
        ''' </summary>
        ''' <value>true if this collection is empty</value>
        ''' <remarks></remarks>
        Public Overrides ReadOnly Property IsEmpty() As Boolean
            Get
                ' True when Basics.IsNullOrEmpty reports this instance, or when Count is 0.
                Return If(Basics.IsNullOrEmpty(Me), True, Count = 0)
            End Get
        End Property

#End Region

#Region " New(...) "
        ''' <summary>  creates a new daldator collection class </summary>
#Region " New() "
        ''' <summary>
        ''' The wrapper is created for this instance. The overload below lets a derived class pass
        ''' its own IBaseClassEx instead. Add and Remove rely on the wrapper, so it must exist
        ''' before any item is added.
        ''' </summary>
        Public Sub New()
            SetBaseClassEx(New DALDATORBaseClassEx(Me))
        End Sub

        Public Sub New(ByVal vToImplementedDerivedClass As IBaseClassEx)
            SetBaseClassEx(New DALDATORBaseClassEx(vToImplementedDerivedClass))
        End Sub
#End Region
#Region " New( Collection As ICollection(Of Object) ) "
        ''' <summary> Initializes a new instance of the System.Collections.Generic.List(Of Type) class that contains elements copied from the specified collection and has sufficient capacity to accommodate the number of elements copied.</summary>
        ''' <param name="Collection">The collection whose elements are copied to the new list.</param>
        Public Sub New(ByVal Collection As ICollection(Of Object))
            ' Items copied by the List constructor do not pass through Add, so they are not
            ' entered in BaseClass.ClassChilds.
            MyBase.New(Collection)
            SetBaseClassEx(New DALDATORBaseClassEx(Me))
        End Sub
        Public Sub New(ByVal Collection As ICollection(Of Object), ByVal vToImplementedDerivedClass As IBaseClassEx)
            MyBase.New(Collection)
            SetBaseClassEx(New DALDATORBaseClassEx(vToImplementedDerivedClass))
        End Sub
#End Region
#End Region

        ''' <summary>
        ''' Items are released first, while the wrapper is still live, because Remove reaches
        ''' BaseClass.ClassChilds.
        ''' </summary>
        Public Overrides Sub Dispose()
            If IsDisposed Then Exit Sub
            Me.Clear(True)
            Me._vBaseClassEx.Dispose()
            MyBase.Dispose()
        End Sub

        ''' <summary>
        ''' Without a base class this falls back to the collection format. Otherwise it gives, for
        ''' example, "{&lt;ClassName&gt;; Count=2}".
        ''' </summary>
        Public Overrides Function ToString() As String
            If BaseClass Is Nothing Then Return MyBase.ToString()
            If Debug.Enabled_BaseClass_DisplayBaseTYPE Then Return "DALDATORBaseCllection " & BaseClass.ToString
            Return "{" & BaseClass.ClassName & IIf(IsDisposed, " <Is Disposed>", "") & "; Count=" & Count & "}"
        End Function

        Public Shared Widening Operator CType(ByVal obj As DALDATORBaseCollectionClass) As DALDATORBaseClass
            ' Gives Nothing when no wrapper is set. Throws if obj is Nothing.
            Return obj.BaseClass
        End Operator

        ''' <summary>
        ''' The constructors always store a DALDATORBaseClassEx. The cast fails only if
        ''' SetBaseClassEx is later called through the interface with another implementation.
        ''' </summary>
        Public Shared Widening Operator CType(ByVal obj As DALDATORBaseCollectionClass) As DALDATORBaseClassEx
            Return DirectCast(obj.BaseClassEx, DALDATORBaseClassEx)
        End Operator
    End Class

#End Region

End Namespace
