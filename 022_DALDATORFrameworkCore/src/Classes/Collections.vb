' Two collections that keep parent and child objects linked. DALDATORChildColloction belongs to
' one DALDATORBaseClass owner. Its Add links each new child to that owner and passes a child's
' error up to the parent. Its Remove undoes the link, clears a parent error that came from that
' child, and repeats the removal in the owner's derived collection. DALDATORBaseCollectionClass
' sends error, disposal and name state to a DALDATORBaseClassEx helper made in every constructor.
' It repeats its own Add, Remove and AddRange on that helper's BaseClass.ClassChilds, so the
' helper must exist before any of these members are used.
Imports System.ComponentModel
Imports DALDATOR.Framework.Core.EventArgs
Imports DALDATOR.Framework.Core.INTERFACEs

Namespace Classes
    <DebuggerDisplay("{ToString}")>
    <TypeConverter(GetType(ExpandableObjectConverter))>
    Public Class DALDATORChildColloction
        Inherits ObjectCollection

        ''' <summary>
        ''' Owner fixed at construction; every added base-class child is parented to it, and debug
        ''' lines for plain items are written through it.
        ''' </summary>
        Private ReadOnly _vCorrespondenceBaseClass As DALDATORBaseClass

        ''' <summary>
        ''' Only DALDATORBaseClass instances are accepted; any other IBaseClass makes the cast throw
        ''' InvalidCastException.
        ''' </summary>
        Public Sub New(vCorrespondenceBaseClass As IBaseClass)
            _vCorrespondenceBaseClass = CType(vCorrespondenceBaseClass, DALDATORBaseClass)
        End Sub

        Public Overrides Sub Add(vChild As Object)
            ' Null or empty items and items already present are ignored, and duplicates are found
            ' with DALDATORBaseClass.Equals through Contains, so adding the same child twice
            ' leaves one entry and one parent link.
            If Basics.IsNotNullOrEmptyObject(vChild) AndAlso Not Contains(vChild) Then
                MyBase.Add(vChild)
                ' Items with no IBaseClass behind them stay in the list but get no parent link;
                ' only a debug line marks them.
                Dim dCheck As IBaseClass = Basics.GetBaseClass(vChild)
                If dCheck Is Nothing Then
                    WriteLine(_vCorrespondenceBaseClass, String.Format("ChildAdded TypeOf<{0}>", vChild.GetType().Name))
                    Return
                End If
                ' The parent is set only when it differs, so a child that already has another
                ' parent is moved under this owner.
                If Not DALDATORBaseClass.Equals(dCheck.ClassParent, _vCorrespondenceBaseClass) Then dCheck.SetClassParent(_vCorrespondenceBaseClass)
                Dim aParentIsError As IBaseClass = Basics.GetBaseClass(dCheck.ClassParent)
                ' The child's parent, normally the owner after the step above, takes the child's
                ' error only if it has none yet, so the first error reported stays.
                If dCheck.IsError AndAlso aParentIsError IsNot Nothing AndAlso Not aParentIsError.IsError Then CType(aParentIsError, IErrorFunction).CopyError(dCheck.ErrorImpl)
            End If
        End Sub

        ''' <summary>
        ''' Writes only when Debug.Enabled_BaseClass is on and the target resolves to a base class;
        ''' that base class must be a DALDATORBaseClass or the cast throws.
        ''' </summary>
        Private Sub WriteLine(vChild As Object, vEvent As String)
            If Debug.Enabled_BaseClass Then
                Dim dCheck As IBaseClass = Basics.GetBaseClass(vChild)
                If dCheck IsNot Nothing Then CType(dCheck, DALDATORBaseClass).WriteLine(vEvent)
            End If
        End Sub

        Public Overrides Sub AddRange(vChilds As IEnumerable(Of Object))
            For Each aChild As Object In vChilds
                Add(aChild)
            Next aChild
        End Sub

        ''' <summary>
        ''' Clear runs first, then every item goes through Add, so empty items and duplicates in the
        ''' input are dropped the same way.
        ''' </summary>
        Public Overrides Sub SetRange(vChilds As IEnumerable(Of Object))
            Clear()
            AddRange(vChilds)
        End Sub

        ''' <summary>
        ''' Contains calls this two-argument Equals, so membership is decided by
        ''' DALDATORBaseClass.Equals and not by reference alone.
        ''' </summary>
        Public Overrides Function Equals(vChild1 As Object, vChild2 As Object) As Boolean
            Return DALDATORBaseClass.Equals(vChild1, vChild2)
        End Function

        Public Sub CopyError(e As ErrorEventArgs)

        End Sub

        ''' <summary>
        ''' Only children that are currently in error are asked to clear their last error.
        ''' </summary>
        Public Sub ClearLastError()
            If Me.Count > 0 Then
                For Each aChildItem As Object In Me
                    Dim dCheck As IBaseClass = Basics.GetBaseClass(aChildItem)
                    If dCheck IsNot Nothing AndAlso dCheck.IsError Then
                        dCheck.ClearLastError()
                    End If
                Next
            End If
        End Sub

        ''' <summary>
        ''' Linear scan, so Add and Remove each cost one pass over the list.
        ''' </summary>
        Public Overrides Function Contains(vChild As Object) As Boolean
            If Me.Count > 0 Then
                For Each aChildItem As Object In Me
                    If Equals(aChildItem, vChild) Then Return True
                Next
            End If
            Return False
        End Function

        Default Public Overrides ReadOnly Property Item(ByVal vIndex As Integer) As Object
            Get
                Return MyBase.Item(vIndex)
            End Get
        End Property

        Public Overrides Property Items As Object()
            Get
                ' The getter enumerates into a new array, so changing the returned array does not
                ' change the collection.
                Dim aItmsList As New List(Of Object)
                For Each aItms As Object In Me
                    aItmsList.Add(aItms)
                Next
                Return aItmsList.ToArray
            End Get
            Set(value As Object())
                MyBase.Items = value
            End Set
        End Property

        ''' <summary>
        ''' Depth-first walk of the owner's whole descendant tree, each child followed by its own
        ''' descendants; owner A with children B and C, where B has child D, yields B, D, C.
        ''' </summary>
        Public ReadOnly Property GrandChilds As Object()
            Get
                Return GetGrandChilds(_vCorrespondenceBaseClass, New List(Of Object)).ToArray
            End Get
        End Property

        Private Function GetGrandChilds(vBaseClass As IBaseClass, vCollection As List(Of Object)) As List(Of Object)
            If vBaseClass.ClassChilds.Count > 0 Then
                For Each aChild As Object In vBaseClass.ClassChilds
                    ' The visited check keeps each object once and stops a cycle in the tree from
                    ' recursing without end.
                    If Not vCollection.Contains(aChild) Then
                        vCollection.Add(aChild)
                        If TypeOf aChild Is IBaseClass Then
                            vCollection = GetGrandChilds(CType(aChild, IBaseClass), vCollection)
                        ElseIf TypeOf aChild Is IBaseClassEx Then
                            vCollection = GetGrandChilds(CType(aChild, IBaseClassEx).BaseClass, vCollection)
                        End If
                    End If
                Next
            End If
            Return vCollection
        End Function

        Public Overrides Sub Remove(vChild As Object)
            If vChild IsNot Nothing AndAlso Contains(vChild) Then
                MyBase.Remove(vChild)
                Dim dCheck As IBaseClass = Basics.GetBaseClass(vChild)
                If dCheck Is Nothing Then
                    WriteLine(_vCorrespondenceBaseClass, String.Format("ChildRemoved TypeOf<{0}>", vChild.GetType().Name))
                    Return
                End If
                ' Unlinking applies only to base-class children whose parent resolves to a
                ' DALDATORBaseClass.
                Dim aParent As Object = dCheck.ClassParent
                Dim aParentIsError As DALDATORBaseClass = CType(Basics.GetBaseClass(dCheck.ClassParent), DALDATORBaseClass)
                If aParentIsError <> Nothing Then dCheck.SetClassParent(Nothing)
                If aParentIsError IsNot Nothing Then
                    ' Reverses the error passed up in Add: the parent clears its error only when
                    ' the recorded SourceError is the child being removed.
                    If aParentIsError.IsError Then If aParentIsError.SourceError.Equals(dCheck) Then aParentIsError.ClearLastError()
                End If
                ' The removal is repeated in the owner's derived collection, whose Remove calls
                ' back into ClassChilds.Remove; that call stops at the Contains check because the
                ' item is already gone.
                If TypeOf _vCorrespondenceBaseClass.DerivedClass Is DALDATORBaseCollectionClass Then CType(_vCorrespondenceBaseClass.DerivedClass, DALDATORBaseCollectionClass).Remove(vChild)
            End If
        End Sub

        Public Overrides Sub Clear()
            ' Only empties the list; children keep their parent links and errors.
            MyBase.Clear()
        End Sub

        Public Overrides Function ToString() As String
            Return "{DALDATORChildColloction; Count=" & Me.Count & "}"
        End Function
    End Class

    <DebuggerDisplay("{ToString}")>
    <Serializable()>
    <TypeConverter(GetType(ExpandableObjectConverter))>
    Public Class DALDATORBaseCollectionClass
        Inherits ObjectCollection
        Implements IBaseCollectionClass
        Implements IErrorEvents
        Implements IBaseSettingsEvent

        Public Event _EError(sender As Object, e As ErrorEventArgs) Implements IErrorEvents._EError
        Protected Overloads Sub OnError(e As ErrorEventArgs) Implements IErrorEvents.OnError
            RaiseEvent _EError(Me, e)
        End Sub

        Public Event _ESettingsLoaded(sender As Object, e As SettingsEventArgs) Implements IBaseSettingsEvent._ESettingsLoaded
        Protected Overridable Overloads Sub OnSettingsLoaded(e As SettingsEventArgs) Implements IBaseSettingsEvent.OnSettingsLoaded
            RaiseEvent _ESettingsLoaded(Me, e)
        End Sub

        Public Event _ESettingsSaving(sender As Object, e As SettingsEventArgs) Implements IBaseSettingsEvent._ESettingsSaving
        Protected Overridable Overloads Sub OnSettingsSaving(e As SettingsEventArgs) Implements IBaseSettingsEvent.OnSettingsSaving
            RaiseEvent _ESettingsSaving(Me, e)
        End Sub

        ''' <summary>
        ''' The value is checked with Basics.CheckIfNullOrEmpty before it is stored as the helper
        ''' every other member reads.
        ''' </summary>
        Private Sub SetBaseClassEx(value As IBaseClassEx) Implements IBaseClassEx.SetBaseClassEx
            Basics.CheckIfNullOrEmpty(value)
            _vBaseClassEx = value
        End Sub

        Private Sub SetBaseClass(value As DALDATORBaseClass) Implements IBaseClassEx.SetBaseClass
            ' The helper must already be set by SetBaseClassEx, which every constructor does.
            Basics.CheckIfNullOrEmpty(_vBaseClassEx)
            _vBaseClassEx.SetBaseClass(value)
        End Sub

        Friend Overridable Sub SetBaseCollectionClass(value As IBaseCollectionClass) Implements IBaseCollectionClass.SetBaseCollectionClass
            'DON'T TRY TO SET or use IT!
        End Sub

        ''' <summary>
        ''' Add and Remove repeat each change in the owner's ClassChilds, so parent links follow
        ''' this collection.
        ''' </summary>
        Public Overrides Sub Add(vItem As Object)
            MyBase.Add(vItem)
            BaseClass.ClassChilds.Add(vItem)
        End Sub

        Public Overrides Sub Remove(vItem As Object)
            MyBase.Remove(vItem)
            BaseClass.ClassChilds.Remove(vItem)
        End Sub

        Public Overrides Sub AddRange(collection As IEnumerable(Of Object))
            MyBase.AddRange(collection)
            ' The whole collection is passed on, not just the new items; ClassChilds' Add skips
            ' entries it already holds, so earlier items are not doubled.
            BaseClass.ClassChilds.AddRange(Me)
        End Sub

        Protected Friend Overridable ReadOnly Property BaseClassEx As IBaseClassEx Implements IBaseCollectionClass.BaseClassEx
            Get
                Return _vBaseClassEx
            End Get
        End Property

        Private WithEvents _vBaseClassEx As IBaseClassEx

        Public Overridable ReadOnly Property BaseClass As DALDATORBaseClass Implements IBaseClassEx.BaseClass
            Get
                Return If(_vBaseClassEx Is Nothing, Nothing, _vBaseClassEx.BaseClass)
            End Get
        End Property

        Public Overridable ReadOnly Property IsError As Boolean Implements IBaseClassEx.IsError
            Get
                Return If(_vBaseClassEx Is Nothing, False, _vBaseClassEx.IsError)
            End Get
        End Property

        ''' <summary>
        ''' With no helper the collection reports itself disposed, and IsError reports False.
        ''' </summary>
        Public Overridable Shadows ReadOnly Property IsDisposed As Boolean Implements IBaseClassEx.IsDisposed
            Get
                Return If(_vBaseClassEx Is Nothing, True, _vBaseClassEx.IsDisposed)
            End Get
        End Property

        Protected Overridable ReadOnly Property IsDisposing As Boolean
            Get
                Return If(_vBaseClassEx Is Nothing, False, BaseClassEx.IsDisposing)
            End Get
        End Property

        Public Overridable ReadOnly Property BaseCollectionClass As IBaseCollectionClass Implements IBaseCollectionClass.BaseCollectionClass
            Get
                Return Me
            End Get
        End Property

        Public Overrides ReadOnly Property IsEmpty As Boolean
            Get
                Return Basics.IsNullOrEmpty(Me) OrElse Me.Count = 0
            End Get
        End Property


        ''' <summary>
        ''' The parameterless constructors wrap this collection itself; the overloads that take an
        ''' IBaseClassEx wrap the given derived class, so base-class state belongs to that object.
        ''' </summary>
        Sub New()
            SetBaseClassEx(New DALDATORBaseClassEx(Me))
        End Sub

        Sub New(vToImplementedDerivedClass As IBaseClassEx) ' Base Class implementiert wurde
            SetBaseClassEx(New DALDATORBaseClassEx(vToImplementedDerivedClass))
        End Sub

        Sub New(Collection As ICollection(Of Object))
            MyBase.New(Collection)
            SetBaseClassEx(New DALDATORBaseClassEx(Me))
        End Sub

        Sub New(Collection As ICollection(Of Object), vToImplementedDerivedClass As IBaseClassEx) ' Base Class implementiert wurde
            MyBase.New(Collection)
            SetBaseClassEx(New DALDATORBaseClassEx(vToImplementedDerivedClass))
        End Sub

        Public Overrides Sub Dispose()

            ' Repeated Dispose calls return here; otherwise the contents are cleared before the
            ' helper and then the base are disposed.
            If IsDisposed Then Exit Sub

            Clear(True)

            _vBaseClassEx.Dispose()
            MyBase.Dispose()

        End Sub

        Public Overrides Function ToString() As String
            If BaseClass Is Nothing Then
                Return MyBase.ToString
            End If
            ' Debug.Enabled_BaseClass_DisplayBaseTYPE switches between the base class's own text
            ' and a compact name, disposal and count form.
            Return If(Debug.Enabled_BaseClass_DisplayBaseTYPE,
                   "DALDATORBaseCllection " & BaseClass.ToString(),
                   "{" & BaseClass.ClassName & If(IsDisposed, " <Is Disposed>", "") & "; Count=" & Me.Count & "}"
                   )
        End Function
#Region "Conversion"

        ''' <summary>
        ''' Lets the collection be passed where its DALDATORBaseClass or helper is expected; the
        ''' second conversion throws if the helper is another IBaseClassEx type.
        ''' </summary>
        Public Shared Widening Operator CType(obj As DALDATORBaseCollectionClass) As DALDATORBaseClass
            Return obj.BaseClass
        End Operator
        Public Shared Widening Operator CType(obj As DALDATORBaseCollectionClass) As DALDATORBaseClassEx
            Return CType(obj.BaseClassEx, DALDATORBaseClassEx)
        End Operator

#End Region
    End Class
End Namespace
