Imports DALDATOR.Core.INTERFACEs

Namespace Classes

  ''' <summary>
  ''' Wraps its own DALDATORBaseClass and exposes that object's error state, disposal and settings
  ''' notifications as its own.
  ''' </summary>
  <Serializable()> _
  <System.Diagnostics.DebuggerDisplay("{ToString}")> _
  <System.ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))> _
  Public Class DALDATORBaseClassEx

    Implements IErrorEvents
    Implements IBaseSettingsEvent
    Implements IBaseClassEx

    'IBaseClass
    Private WithEvents _vBaseClass As DALDATORBaseClass
    Protected Friend Sub SetBaseClassEx(ByVal value As IBaseClassEx) Implements IBaseClassEx.SetBaseClassEx
    End Sub

    Protected Friend Overridable Sub SetBaseClass(ByVal value As DALDATORBaseClass) Implements IBaseClassEx.SetBaseClass
      Me._vBaseClass = value
    End Sub

    'IDaldatorBaseClassEx

    Public Sub New(ByVal vInheriting As Boolean)

      ' Every instance creates its own base class. With vInheriting True it registers itself as
      ' DerivedClass, which is where settings loaded and saving notifications are routed.
      Call Me.SetBaseClass(New DALDATORBaseClass(False))

      If vInheriting = True Then
        'Set Derived Class
        With Me
          Call Me.BaseClass.SetDerivedClass(Me)
        End With
      End If

    End Sub

    ''' <summary>
    ''' Here the given object, not this one, is handed to the new base class.
    ''' </summary>
    Public Sub New(ByVal vToImplementedDerivedClass As IBaseClassEx)

      Call Me.SetBaseClass(New DALDATORBaseClass(vToImplementedDerivedClass))

    End Sub

    Private Sub _vBaseClass__EError(ByVal sender As Object, ByVal e As EventArgs.ErrorEventArgs) Handles _vBaseClass._EError

    End Sub

    Public Event _EError(ByVal sender As Object, ByVal e As Core.EventArgs.ErrorEventArgs) Implements IErrorEvents._EError

    Protected Friend Sub OnError(ByVal e As EventArgs.ErrorEventArgs) Implements IErrorEvents.OnError
      RaiseEvent _EError(Me, e)
    End Sub

    '''<Note>This property must be supported by each inheriting class! </Note>
    ''' <summary>
    ''' Records an error on the wrapped base class (see DALDATORErrorClass.SetError).
    ''' </summary>
    Protected Friend Sub SetError(ByVal exception As Exception, Optional ByVal vThrowException As Boolean = True)
      Me.BaseClass.SetError(exception, vThrowException)
    End Sub

    ''' <summary>
    ''' Gives the wrapped base class the type it stands for.
    ''' </summary>
    Protected Friend Sub SetClassType(ByVal value As System.Type)
      Me.BaseClass.SetClassType(value)
    End Sub

    Protected Friend ReadOnly Property BaseClassEx As IBaseClassEx Implements IBaseClassEx.BaseClassEx
      Get
        ' Always this object itself.
        Return Me
      End Get
    End Property

    Public Overridable ReadOnly Property BaseClass As DALDATORBaseClass Implements IBaseClassEx.BaseClass
      Get
        Return Me._vBaseClass
      End Get
    End Property

    '''<note>
    '''This property should be implemented by inheriting class!
    '''Except base class can overriden properties isn't overriden, else Me.IsError has to be implemented in inheriting class!
    '''</note>
    Public Overridable ReadOnly Property IsError As Boolean Implements IBaseClassEx.IsError
      Get
        ' Without a base class this reports no error, while IsDisposed and IsDisposing report
        ' True.
        If Me._vBaseClass Is Nothing Then
          Return False
        Else
          Return Me.BaseClass.IsError
        End If
      End Get
    End Property

    '''<note>
    '''This property should be implemented by inheriting class!
    '''Except base class can overriden properties isn't overriden, else Me.IsDisposed has to be implemented in inheriting class!
    '''</note>
    Public Overridable ReadOnly Property IsDisposed As Boolean Implements IBaseClassEx.IsDisposed
      Get
        If Me._vBaseClass Is Nothing Then
          Return True
        Else
          Return Me.BaseClass.IsDisposed
        End If
      End Get
    End Property

    ''' <summary>
    ''' Reads the base class's IsDisposed state.
    ''' </summary>
    Protected Overridable ReadOnly Property IsDisposing As Boolean Implements IBaseClassEx.IsDisposing
      Get
        If Me._vBaseClass Is Nothing Then
          Return True
        Else
          Return Me.BaseClass.IsDisposed
        End If
      End Get
    End Property

    Public Event _ESettingsLoaded(ByVal sender As Object, ByVal e As Core.EventArgs.SettingsEventArgs) Implements IBaseSettingsEvent._ESettingsLoaded

    Protected Overridable Sub OnSettingsLoaded(ByVal e As EventArgs.SettingsEventArgs) Implements IBaseSettingsEvent.OnSettingsLoaded
      ' The sender is always this wrapper, not the base class.
      RaiseEvent _ESettingsLoaded(Me, e)
    End Sub

    Public Event _ESettingsSaving(ByVal sender As Object, ByVal e As Core.EventArgs.SettingsEventArgs) Implements IBaseSettingsEvent._ESettingsSaving

    Protected Overridable Sub OnSettingsSaving(ByVal e As EventArgs.SettingsEventArgs) Implements IBaseSettingsEvent.OnSettingsSaving
      RaiseEvent _ESettingsSaving(Me, e)
    End Sub

    Private disposedValue As Boolean

    '''<note>
    '''This sub must be overriden by each inheriting class! (Me.MyBase.Dispose(disposing) because Me.BaseClass.Dispose is necessary!)
    '''</note>
    Protected Friend Overridable Sub Dispose(ByVal disposing As Boolean)
      ' The base class is disposed at most once, and only when disposing is True. The flag is set
      ' even for disposing False, so a later Dispose(True) no longer reaches the base class.
      If Not Me.disposedValue Then
        If disposing Then

          If Me.BaseClass Is Nothing Then
          Else
            Me.BaseClass.Dispose()
          End If

        End If
      End If
      Me.disposedValue = True
    End Sub

    Public Overridable Sub Dispose() Implements IDisposable.Dispose
      Call Dispose(True)
      ' Finalization is suppressed only after the base class has been disposed.
      System.GC.SuppressFinalize(Me)
    End Sub

    Public Overrides Function ToString() As String
      If Me.BaseClass Is Nothing Then
        ' Without a base class this returns the exception's message instead of throwing.
        Return (New ExNullBaseClassException).Message
      Else
        If Debug.Enabled_BaseClass_DisplayBaseTYPE Then
          Return String.Concat(Me.GetType.Name, " ", Me.BaseClass.ToString)
        Else
          Return Me.BaseClass.ToString
        End If
      End If
    End Function

    ''' <summary>
    ''' Converting Nothing throws a NullReferenceException.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal vBaseClassEx As DALDATORBaseClassEx) As DALDATORBaseClass
      Return vBaseClassEx.BaseClass
    End Operator

  End Class
End Namespace
