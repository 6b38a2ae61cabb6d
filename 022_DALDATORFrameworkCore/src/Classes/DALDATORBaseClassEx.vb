' Wraps a DALDATORBaseClass created in the constructor and forwards error and dispose state to it,
' adding its own error and settings events. A missing inner object counts as not in error but
' already disposed, and ToString reports it through an exception message. Disposing the wrapper
' disposes the inner object once. The widening conversion lets the wrapper stand in wherever the
' inner type is expected.
Imports DALDATOR.Framework.Core.EventArgs
Imports DALDATOR.Framework.Core.INTERFACEs

Namespace Classes
''' <summary>
''' Forwards error and dispose state to an inner DALDATORBaseClass that this object owns.
''' </summary>
<System.Serializable(), System.ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter)), System.Diagnostics.DebuggerDisplay("{ToString}")>
Public Class DALDATORBaseClassEx
    Implements IBaseClassEx

#Region "Create"

    ''' <summary>
    ''' The inner object is built with False and linked back to Me only when vInheriting is True.
    ''' SetBaseClass is overridable, so a derived override runs here, before the derived constructor
    ''' body.
    ''' </summary>
    Public Sub New(ByVal vInheriting As Boolean)
        SetBaseClass(New DALDATORBaseClass(False))
        If (vInheriting) Then BaseClass.SetDerivedClass(Me)
    End Sub

    ''' <summary>
    ''' Hands vToImplementedDerivedClass to the inner constructor instead of linking Me afterwards.
    ''' </summary>
    Public Sub New(ByVal vToImplementedDerivedClass As IBaseClassEx)
        SetBaseClass(New DALDATORBaseClass(vToImplementedDerivedClass))
    End Sub

#End Region

#Region "Set"

    Protected Friend Sub SetBaseClassEx(ByVal value As IBaseClassEx) Implements IBaseClassEx.SetBaseClassEx

    End Sub

    Protected Friend Overridable Sub SetBaseClass(ByVal value As DALDATORBaseClass) Implements IBaseClassEx.SetBaseClass
        _vBaseClass = value
    End Sub

#End Region

#Region "Get"

    Protected Friend ReadOnly Property BaseClassEx() As IBaseClassEx Implements IBaseClassEx.BaseClassEx
        Get
            Return Me
        End Get
    End Property

    ''' <summary>
    ''' Declared WithEvents, so each assignment through SetBaseClass detaches the _EError handler
    ''' from the previous inner object and attaches it to the new one.
    ''' </summary>
    Private WithEvents _vBaseClass As DALDATORBaseClass

    Public Overridable ReadOnly Property BaseClass() As DALDATORBaseClass Implements IBaseClassEx.BaseClass
        Get
            Return _vBaseClass
        End Get
    End Property

#End Region

#Region "Is"

#Region "IsError"

    Public Overridable ReadOnly Property IsError() As Boolean Implements IBaseClassEx.IsError
        Get
            If BaseClass Is Nothing Then Return False
            Return BaseClass.IsError
        End Get
    End Property

#End Region

#Region "IsDisposed"

    Public Overridable ReadOnly Property IsDisposed() As Boolean Implements IBaseClassEx.IsDisposed
        Get
            ' IsError falls back to False without an inner object and this property falls back to
            ' True, so a wrapper with no inner object reads as disposed; IsDisposing uses the same
            ' rule.
            If BaseClass Is Nothing Then Return True
            Return BaseClass.IsDisposed
        End Get
    End Property

    Protected Overridable ReadOnly Property IsDisposing() As Boolean
        Get
            If BaseClass Is Nothing Then Return True
            Return BaseClass.IsDisposed
        End Get
    End Property

#End Region

#End Region

#Region "Event"

#Region "Error"

    Private Sub _vBaseClass__EError(ByVal sender As Object, ByVal e As ErrorEventArgs) _
            Handles _vBaseClass._EError
    End Sub

    Public Event _EError(ByVal sender As Object, _
                         ByVal e As ErrorEventArgs) Implements IBaseClassEx._EError

    ''' <summary>
    ''' Raises with Me as sender, so handlers see the wrapper rather than the inner object.
    ''' </summary>
    Protected Friend Sub OnError(ByVal e As ErrorEventArgs) Implements IBaseClassEx.OnError
        RaiseEvent _EError(Me, e)
    End Sub

#End Region

#Region "Settings"

#Region "Loaded"

    Public Event _ESettingsLoaded(ByVal sender As Object, ByVal e As SettingsEventArgs) Implements _
            IBaseSettingsEvent._ESettingsLoaded
    Protected Overridable Sub OnSettingsLoaded(ByVal e As SettingsEventArgs)
        RaiseEvent _ESettingsLoaded(Me, e)
    End Sub

    ''' <summary>
    ''' Interface calls are routed to the overridable OnSettingsLoaded, so a derived override also
    ''' covers calls made through IBaseSettingsEvent; saving follows the same pattern.
    ''' </summary>
    Private Sub IBaseSettingsEvent_OnSettingsLoaded(ByVal e As SettingsEventArgs) Implements IBaseSettingsEvent.OnSettingsLoaded
        OnSettingsLoaded(e)
    End Sub

#End Region

#Region "Saving"

    Public Event _ESettingsSaving(ByVal sender As Object, ByVal e As SettingsEventArgs) _
            Implements IBaseSettingsEvent._ESettingsSaving
    Protected Overridable Sub OnSettingsSaving(ByVal e As SettingsEventArgs)
        RaiseEvent _ESettingsSaving(Me, e)
    End Sub

    Private Sub IBaseSettingsEvent_OnSettingsSaving(ByVal e As SettingsEventArgs) _
            Implements IBaseSettingsEvent.OnSettingsSaving
        OnSettingsSaving(e)
    End Sub

#End Region

#End Region

#End Region

#Region "Destroy"

    Private disposedValue As Boolean ' To detect redundant calls

    ''' <summary>
    ''' Only the first call with disposing True disposes the inner object. The flag is set on every
    ''' call, so once any call has run, including one with disposing False, later calls do nothing.
    ''' </summary>
    Protected Friend Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                If BaseClass IsNot Nothing Then BaseClass.Dispose()
            End If
        End If
        Me.disposedValue = True
    End Sub

#Region "IDisposable Support"

    Public Overridable Sub Dispose() _
        Implements IBaseClassEx.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

#End Region

#Region "toString"

    Public Overrides Function ToString() As String
        If BaseClass Is Nothing Then
            Return (New ExNullBaseClassException()).Message
        Else
            If Debug.Enabled_BaseClass_DisplayBaseTYPE Then
                Return "DALDATORBaseClassEx " & BaseClass.ToString
            Else
                Return BaseClass.ToString
            End If
        End If
    End Function

#End Region

#Region "Operator"

    ''' <summary>
    ''' The conversion is implicit, and its result is the inner object reference itself, not a copy.
    ''' </summary>
    Public Shared Widening Operator CType(vBaseClassEx As DALDATORBaseClassEx) As DALDATORBaseClass
        Return vBaseClassEx.BaseClass
    End Operator

#End Region

End Class
End Namespace
