Imports DALDATOR.Framework.Core.Classes
Imports DALDATOR.Framework.Core.INTERFACEs

Namespace Classes
    ''' <summary>
    ''' daldator base collection class, derived from collection base object 
    ''' </summary>
    ''' <remarks></remarks>
    <System.Serializable(), System.ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter)), System.Diagnostics.DebuggerDisplay("{ToString}")>
    Public Class DALDATORBaseCollectionClass
        Inherits CollectionBase
        Implements IBaseCollectionClass

        ''' <summary>
        ''' All state queries (BaseClass, IsError, IsDisposed, IsDisposing) go through this helper.
        ''' Every constructor sets it, so it is Nothing only if construction failed.
        ''' </summary>
        Private WithEvents _vBaseClassEx As IBaseClassEx

#Region " daldator events - implements ... code"

#Region "handle error event"

        ''' <summary>
        ''' Event RaiseError
        ''' </summary>
        ''' <remarks>Event RaiseError</remarks>
        Public Event _EError(ByVal sender As Object,
                             ByVal e As EventArgs.ErrorEventArgs) _
            Implements IErrorEvents._EError

        ''' <summary>
        ''' event general implement process
        ''' </summary>
        ''' <param name="e">event args</param>
        ''' <remarks></remarks>
        Protected Sub OnError(ByVal e As EventArgs.ErrorEventArgs)
            ' Derived classes raise the error event through this method. Outside callers can only
            ' reach it through the IErrorEvents interface.
            RaiseEvent _EError(Me, e)
        End Sub

        ''' <summary>
        ''' event general implement process
        ''' </summary>
        ''' <param name="e">event args</param>
        ''' <remarks></remarks>
        Private Sub IErrorEvents_OnError(ByVal e As EventArgs.ErrorEventArgs) _
            Implements IErrorEvents.OnError
            OnError(e)
        End Sub

#End Region

#Region "handle settings event"

        ''' <summary>
        ''' event SettingsLoadedEvent
        ''' </summary>
        ''' <remarks></remarks>
        Public Event _ESettingsLoaded As IBaseSettingsEvent._ESettingsLoadedEventHandler _
            Implements IBaseSettingsEvent._ESettingsLoaded

        ''' <summary>
        ''' settings loaded - overrideable
        ''' </summary>
        ''' <remarks></remarks>
        Protected Overridable Overloads Sub OnSettingsLoaded(ByVal e As EventArgs.SettingsEventArgs)
            ' Overrides should call this base method, or _ESettingsLoaded will not be raised.
            RaiseEvent _ESettingsLoaded(Me, e)
        End Sub

        ''' <summary>
        ''' settings loaded - implements interface
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub IBaseSettingsEvent_OnSettingsLoaded(ByVal e As EventArgs.SettingsEventArgs) _
            Implements IBaseSettingsEvent.OnSettingsLoaded
            OnSettingsLoaded(e)
        End Sub

        ''' <summary>
        ''' event SettingsSavingEvent
        ''' </summary>
        ''' <remarks></remarks>
        Public Event _ESettingsSaving As IBaseSettingsEvent._ESettingsSavingEventHandler _
            Implements IBaseSettingsEvent._ESettingsSaving

        ''' <summary>
        ''' event SettingsSavingEvent - overrideable
        ''' </summary>
        ''' <remarks></remarks>
        Protected Overridable Overloads Sub OnSettingsSaving(ByVal e As EventArgs.SettingsEventArgs)
            ' Overrides should call this base method, or _ESettingsSaving will not be raised.
            RaiseEvent _ESettingsSaving(Me, e)
        End Sub

        ''' <summary>
        ''' event SettingsSavingEvent - implements interface
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub IBaseSettingsEvent_OnSettingsSaving(ByVal e As EventArgs.SettingsEventArgs) _
            Implements IBaseSettingsEvent.OnSettingsSaving
            OnSettingsSaving(e)
        End Sub

#End Region

#End Region

#Region "daldator base class ex code"

        ''' <summary>
        ''' set the daldator base class ex - code
        ''' </summary>
        ''' <param name="value"></param>
        ''' <remarks></remarks>
        Private Overloads Sub SetBaseClassEx(ByVal value As IBaseClassEx) _
            Implements IBaseClassEx.SetBaseClassEx
            Basics.CheckIfNullOrEmpty(value)
            ' This replaces any earlier helper. BaseClass, IsError and IsDisposed then read from
            ' the new one.
            _vBaseClassEx = value
        End Sub

        ''' <summary>
        ''' set the daldator base class - code
        ''' </summary>
        ''' <param name="value"></param>
        ''' <remarks></remarks>
        Private Overloads Sub SetBaseClass(ByVal value As DALDATORBaseClass) _
            Implements IBaseClassEx.SetBaseClass
            ' The helper must already exist, which the constructors ensure. The base class is
            ' stored on the helper, not on this collection.
            Basics.CheckIfNullOrEmpty(_vBaseClassEx)
            _vBaseClassEx.SetBaseClass(value)
        End Sub

#End Region

#Region "daldator base collection class - code"

        ''' <summary>
        ''' set the daldator base collection class - code
        ''' </summary>
        ''' <param name="value"></param>
        ''' <remarks></remarks>
        Friend Overridable Sub SetBaseCollectionClass(ByVal value As IBaseCollectionClass)
        End Sub

        ''' <summary>
        ''' set the daldator base collection class - code
        ''' </summary>
        ''' <param name="value"></param>
        ''' <remarks></remarks>
        Private Sub IBaseCollectionClass_SetBaseCollectionClass(ByVal value As IBaseCollectionClass) _
            Implements IBaseCollectionClass.SetBaseCollectionClass
            ' The default target is empty. Classes in this assembly override
            ' SetBaseCollectionClass to take the value.
            SetBaseCollectionClass(value)
        End Sub

#End Region

#Region "daldator base class - code"

        ''' <summary>
        ''' add an item to the collection - overloaded
        ''' </summary>
        ''' <param name="vItem">the ITEM</param>
        ''' <remarks></remarks>
        Public Overrides Sub Add(ByVal vItem As Object)
            MyBase.Add(vItem)
            ' The list is updated first. If registering the child throws, the item stays in the
            ' list but not in ClassChilds.
            BaseClass.ClassChilds.Add(vItem)
        End Sub

        ''' <summary>
        ''' remove an item to the collection - overloaded
        ''' </summary>
        ''' <param name="vItem">the ITEM</param>
        ''' <remarks></remarks>
        Public Overrides Sub Remove(ByVal vItem As Object)
            MyBase.Remove(vItem)
            ' This mirrors Add in the same order, list first, then ClassChilds.
            BaseClass.ClassChilds.Remove(vItem)
        End Sub

        ''' <summary>
        ''' adding a range of items to the collection - overloaded
        ''' </summary>
        ''' <param name="collection"></param>
        ''' <remarks></remarks>
        Public Overrides Sub AddRange(ByVal collection As IEnumerable(Of Object))
            MyBase.AddRange(collection)
            ' ClassChilds.AddRange gets only the items passed in.
            BaseClass.ClassChilds.AddRange(collection)
        End Sub

#End Region


#Region "Properties"

        ''' <summary>
        ''' get the class base ex - code
        ''' </summary>
        ''' <value>the base daldator base class ex</value>
        ''' <returns>the daldator base class ex</returns>
        ''' <remarks></remarks>
        Protected Friend Overridable ReadOnly Property BaseClassEx As IBaseClassEx
            Get
                Return _vBaseClassEx
            End Get
        End Property

        ''' <summary>
        ''' get the classes base class - code
        ''' </summary>
        ''' <value>the base daldator base class</value>
        ''' <returns>the daldator base class class</returns>
        ''' <remarks></remarks>
        Public Overridable ReadOnly Property BaseClass As DALDATORBaseClass
            Get
                ' These properties return fixed defaults when there is no helper: Nothing here,
                ' False for IsError, True for IsDisposed.
                If _vBaseClassEx Is Nothing Then
                    Return Nothing
                Else
                    Return _vBaseClassEx.BaseClass
                End If
            End Get
        End Property

        ''' <summary>
        ''' get if the original class is in errorFunctions state - code
        ''' </summary>
        ''' <returns>is in error state true/false</returns>
        ''' <remarks></remarks>
        Public Overridable ReadOnly Property IsError As Boolean
            Get
                If _vBaseClassEx Is Nothing Then
                    Return False
                Else
                    Return _vBaseClassEx.IsError
                End If
            End Get
        End Property

        ''' <summary>
        ''' disposed - Checks if the current object is disposed
        ''' </summary>
        ''' <remarks></remarks>
        Public Overridable ReadOnly Property IsDisposed As Boolean
            Get
                ' With no helper the collection counts as disposed, so Dispose exits at once.
                If _vBaseClassEx Is Nothing Then
                    Return True
                Else
                    Return _vBaseClassEx.IsDisposed
                End If
            End Get
        End Property

        Protected Overridable ReadOnly Property IsDisposing As Boolean
            Get
                If _vBaseClassEx Is Nothing Then
                    Return False
                Else
                    ' This reads through the overridable BaseClassEx property, so an override
                    ' applies. The null check above reads the field directly.
                    Return BaseClassEx.IsDisposing
                End If
            End Get
        End Property

        Public Overridable ReadOnly Property BaseCollectionClass As IBaseCollectionClass Implements IBaseCollectionClass.BaseCollectionClass
            Get
                ' The collection is its own IBaseCollectionClass.
                Return Me
            End Get
        End Property

        Public Overrides ReadOnly Property IsEmpty As Boolean
            Get
                ' Count = 0 is checked only when Basics.IsNullOrEmpty returns False.
                Return Basics.IsNullOrEmpty(Me) OrElse Count = 0
            End Get
        End Property

#End Region

#Region "New"

        ''' <summary>
        ''' new - code
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
            ' The helper wraps this collection. The overloads that take vToImplementedDerivedClass
            ' wrap that object instead.
            SetBaseClassEx(New DALDATORBaseClassEx(Me))
        End Sub

        ''' <summary>
        ''' new- code
        ''' </summary>
        ''' <param name="vToImplementedDerivedClass">the implementing derived class ~me~</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal vToImplementedDerivedClass As IBaseClassEx)
            SetBaseClassEx(New DALDATORBaseClassEx(vToImplementedDerivedClass))
        End Sub

        ''' <summary>
        ''' new - code
        ''' </summary>
        ''' <param name="Collection">a collection that implements ICollection(of Object)</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal Collection As ICollection(Of Object))
            ' The base list is built before the helper exists. BaseClass is Nothing until the next
            ' line runs.
            MyBase.New(Collection)
            SetBaseClassEx(New DALDATORBaseClassEx(Me))
        End Sub

        ''' <summary>
        ''' new - code
        ''' </summary>
        ''' <param name="Collection">a collection that implements ICollection(of Object)</param>
        ''' <param name="vToImplementedDerivedClass">the implementing derived class ~me~</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal Collection As ICollection(Of Object),
                       ByVal vToImplementedDerivedClass As IBaseClassEx)
            MyBase.New(Collection)
            SetBaseClassEx(New DALDATORBaseClassEx(vToImplementedDerivedClass))
        End Sub

#End Region

#Region "disposing"

        ''' <summary>
        ''' dispose -  code
        ''' </summary>
        ''' <remarks></remarks>
        Public Overrides Sub Dispose()
            ' A second Dispose does nothing once the helper reports that it is disposed.
            If IsDisposed Then
                Exit Sub
            End If
            ' Items are cleared while the helper is still live, then the helper is disposed, then
            ' the base.
            Clear(True)
            Me._vBaseClassEx.Dispose()
            MyBase.Dispose()
        End Sub

#End Region

#Region " operators - code "

        ''' <summary>
        ''' definition to show in ToString
        ''' </summary>
        ''' <returns>the string to display</returns>
        ''' <remarks></remarks>
        Public Overrides Function ToString() As String
            ' Without a base class, the text falls back to the default type name.
            If BaseClass Is Nothing Then
                Return MyBase.ToString
            End If

            If Debug.Enabled_BaseClass_DisplayBaseTYPE Then
                Return "DALDATORBaseCllection " & BaseClass.ToString
            Else
                ' For a ClassName of Orders with 3 items, the result is "{Orders; Count=3}". After
                ' disposal it is "{Orders <Is Disposed>; Count=3}".
                Return "{" & BaseClass.ClassName & IIf(IsDisposed, " <Is Disposed>", "") & "; Count=" & Count & "}"
            End If
        End Function

        ''' <summary>
        ''' definition implicit convert operator daldator base class, code
        ''' </summary>
        ''' <param name="obj">the to convert daldator base collection class</param>
        ''' <returns>the base daldator base class</returns>
        ''' <remarks></remarks>
        Public Shared Widening Operator CType(ByVal obj As DALDATORBaseCollectionClass) As DALDATORBaseClass
            ' This returns Nothing when there is no helper. A Nothing operand throws
            ' NullReferenceException.
            Return obj.BaseClass
        End Operator

        ''' <summary>
        ''' definition implicit convert operator daldator base class ex, code
        ''' </summary>
        ''' <param name="obj">the to convert daldator base collection class</param>
        ''' <returns>the base daldator base class ex</returns>
        ''' <remarks></remarks>
        Public Shared Widening Operator CType(ByVal obj As DALDATORBaseCollectionClass) As DALDATORBaseClassEx
            ' This throws InvalidCastException if the helper was replaced through SetBaseClassEx
            ' with another IBaseClassEx type.
            Return CType(obj.BaseClassEx, DALDATORBaseClassEx)
        End Operator

#End Region

    End Class

End Namespace
