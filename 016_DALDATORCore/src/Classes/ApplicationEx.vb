Imports System.ComponentModel
Imports DALDATOR.Core.INTERFACEs

Namespace Classes

  ''' <summary>
  ''' Shared-only holder of application state. Its flags change only through the Windows Forms
  ''' events attached in the shared constructor, and through Element_OnEVENT.
  ''' </summary>
  <DebuggerDisplay("{ToString}")> <TypeConverter(GetType(ExpandableObjectConverter))> Public NotInheritable Class ApplicationEx


#Region " -=< Class internal Specification >= "

    'A wrapper class secures to (public) properties, functions and methods.
    '
    'There are three possibility to secure more functions to a public class:
    '                 +-----------------+--------------------------------+------------------------------------+
    '                 !    Property     !   Incapsulation               !  Polymorphism                      !
    ' +---------------+-----------------+--------------------------------+------------------------------------+
    ' ! class only   ! 1. Inheritance,  ! a) Hide the new functionality  ! a) Implement an interface, which  !
    ' !               !    whereby you   !    in functions, which uses it !    can have more functions      !
    ' !               !    can add more  !    only. (Equal a)            !    functions than the base class !
    ' !               !    functions.    !                               !  b) Extent of the base class the !
    ' +----------------------------------------------------------------------------------------------------+
    ' ! class+control ! 2. Aggregation, ! The new one secured object can ! The new one can has the same     !
    ' !               !                 ! have more functions than the    ! public interface, but can be a  !
    ' !               !                 ! class it is wrapping otherwise. ! different one.                  !
    ' +---------------+-----------------+--------------------------------+------------------------------------+
    '
    'There is so called 'True polymorphism', which can be reached by at least 3
    'partners or objects.
    '
    'If there are only two partners, the only opportunity is to enlarge the assembly
    'with functions of the other one by inheritance,(thus making a slightly touched
    'extension of the base class) .
    '
    'But if there is a third member, 'True polymorphism' can be reached by an extra
    'interface for that third member (the interface will optional or obligatory added
    'to the other two members).
    '
    'Therefor the new interface only can called from the third member. If at least
    'the other two members are able to save a reference to the third member, the
    'process is going faster, otherwise the second class ('Container' by aggregation)
    'has to create a new instance first, which needs more time, because of filling
    'with initial values from possible further classes.
    '
    'The destination opertunity should take the most functional value of 'True polymorphism'.
    '
    '<==>

#End Region

#Region " -=< Properties - internal, private >= "

    Private Shared _vIsIdle As Boolean                                          'True  - if the Windows Okeeper is idle, else False
    Private Shared _vIsError As Boolean                                         'True  - if the error, if the application has got an error in the Windows Message Queue Loop, else False
    Private Shared _vIsLive As Boolean = True                                   'True  - if the application is living, else False (some thing is going wrong, if the variable is False and the application can not be closed)
    Private Shared _vIsThreadExit As Boolean                                    'True  - if the thread is destroing and exiting, else False
    ''' <summary>
    ''' Filled by ClassApp when it is constructed and emptied by ClassApp when it is disposed.
    ''' AddNewBaseClass keeps each instance in the list at most once.
    ''' </summary>
    Private Shared _vBaseClassCollection As New List(Of IBaseClass)             'List  - with only inserted active classes, which are not disposed before.

#End Region

#Region " -=< Constructor >= "

    ''' <summary>
    ''' Runs once, on first access to any shared member. Events raised before that access are not
    ''' seen, so the flags only reflect what happens afterwards.
    ''' </summary>
    Shared Sub New()

      'Add Events to the current Application
      AddHandler Windows.Forms.Application.ApplicationExit, AddressOf ApplicationEx_OnApplicationExit
      ' The Idle handler is attached only when DebugIdle is set. Without it, nothing in this class
      ' sets IsIdle.
      SetOnIdleEnabled(Debug.DebugIdle)
      AddHandler Windows.Forms.Application.ThreadException, AddressOf ApplicationEx_OnThreadException
      AddHandler Windows.Forms.Application.ThreadExit, AddressOf ApplicationEx_OnThreadExit

    End Sub

#End Region

#Region " -=< Event NEW BASE CLASS - Friend (place for the current application, so no public is right) >= "

    ''' <summary>
    ''' Duplicates are ignored, so the entry exists once and a single RemoveDisposedBaseClass
    ''' removes it.
    ''' </summary>
    Friend Shared Sub AddNewBaseClass(vBaseClass As IBaseClass)

      If _vBaseClassCollection.Contains(vBaseClass) Then _
        Exit Sub

      _vBaseClassCollection.Add(vBaseClass)

    End Sub

    Friend Shared Sub RemoveDisposedBaseClass(vBaseClass As IBaseClass)

      ' An empty or Nothing argument, or an instance not in the list, leaves the list unchanged.
      If Basics.IsNullOrEmpty(vBaseClass) Then Exit Sub

      If _vBaseClassCollection.Contains(vBaseClass) Then _
        _vBaseClassCollection.Remove(vBaseClass)

    End Sub

#End Region

#Region " -=< Methods - public >= "

    Public Shared Sub Restart(vTopLevelControl As Windows.Forms.Control)
      DoApplicationFunction(vTopLevelControl, "Restart")
    End Sub

    Public Shared Sub [Exit](vTopLevelControl As Windows.Forms.Control)
      DoApplicationFunction(vTopLevelControl, "Exit")
    End Sub

    Public Shared Sub ExitThread(vTopLevelControl As Windows.Forms.Control)
      DoApplicationFunction(vTopLevelControl, "ExitThread")
    End Sub

#End Region

#Region " -=< Methods - private >= "

    ''' <summary>
    ''' Shared path for Restart, Exit and ExitThread. vTopLevelControl must be a Form, or an
    ''' Exception naming the function is thrown.
    ''' </summary>
    Private Shared Sub DoApplicationFunction(vTopLevelControl As Windows.Forms.Control, vFunction As String)

      If Not TypeOf vTopLevelControl Is Windows.Forms.Form Then Throw New Exception("To %x1 is form required".Replace("%x1", vFunction))

      Dim vBaseClass As IBaseClass = Basics.GetBaseClass(vTopLevelControl)
      If Not (vBaseClass Is Nothing) Then
        ' The form is closed before the application call so that its base class can dispose.
        DirectCast(vTopLevelControl, Windows.Forms.Form).Close()
        ' If the base class is still not disposed after Close, nothing is restarted or exited. A
        ' form without a base class goes straight to the application call.
        If Not vBaseClass.IsDisposed Then Exit Sub
      End If

      ' vFunction must match one of these names exactly. Any other name does nothing after the
      ' form is closed.
      Select Case vFunction
        Case "Restart" : Windows.Forms.Application.Restart()
        Case "Exit" : Windows.Forms.Application.Exit()
        Case "ExitThread" : Windows.Forms.Application.ExitThread()
      End Select

    End Sub

#End Region

#Region " -=< Methods - internal >= "

    ''' <summary>
    ''' Any element event counts as activity. It also clears IsError, so IsError stays True only
    ''' until the next such event.
    ''' </summary>
    Friend Shared Sub Element_OnEVENT(sender As Object, e As Object)

      '*** Idle

      _vIsIdle = False
      _vIsError = False
    End Sub

    Friend Shared Sub ApplicationEx_OnApplicationExit(sender As Object, e As System.EventArgs)

      ' Nothing in this class sets IsLive back to True.
      _vIsLive = False
      Debug.WriteLine(sender, Reflection.MethodBase.GetCurrentMethod.Name)

    End Sub

#End Region

#Region " -=< Event IDLE =>"

    ''' <summary>
    ''' The value is stored in DebugIdle as well.
    ''' </summary>
    Friend Shared Sub SetOnIdleEnabled(value As Boolean)

      Debug.DebugIdle = value

      'Add Events to the current Application
      RemoveHandler Windows.Forms.Application.Idle, AddressOf ApplicationEx_OnIdle
      ' The handler is removed first, so repeated calls with True never attach it twice. A call
      ' with False leaves it detached.
      If value = False Then Exit Sub
      AddHandler Windows.Forms.Application.Idle, AddressOf ApplicationEx_OnIdle

    End Sub

    Friend Shared Sub ApplicationEx_OnIdle(sender As Object, e As System.EventArgs)

      ' Static locals keep their value between calls. It starts at Date.MinValue, so the first
      ' idle event is always logged.
      Static _vIdleTimeOut As Date

      ' Set before the throttle check, so every Idle event marks the application idle, even the
      ' ones not logged.
      _vIsIdle = True

      ' Logging is throttled: after a log at time t, further idle events stay silent until t +
      ' 1000 ms.
      If Now < _vIdleTimeOut Then Exit Sub
      _vIdleTimeOut = Now.AddMilliseconds(1000)
      Debug.WriteLine(sender, Reflection.MethodBase.GetCurrentMethod.Name & " @ " & Now.ToLongTimeString)

    End Sub

#End Region

#Region " -=< Event ON THREAD EXCEPTION =>"

    ''' <summary>
    ''' With a ThreadException handler attached, Windows Forms sends unhandled UI-thread exceptions
    ''' here instead of showing its default dialog. The flag is set and the exception is shown in a
    ''' ThreadExceptionDialog; choosing Quit exits the application.
    ''' </summary>
    Friend Shared Sub ApplicationEx_OnThreadException(sender As Object, e As Threading.ThreadExceptionEventArgs)

      _vIsError = True
      Debug.WriteLine(sender, Reflection.MethodBase.GetCurrentMethod.Name)
      Using vDialog As New Windows.Forms.ThreadExceptionDialog(e.Exception)
        If vDialog.ShowDialog() = Windows.Forms.DialogResult.Abort Then Windows.Forms.Application.Exit()
      End Using

    End Sub

#End Region

#Region " -=< Event ON THREAD EXIT =>"

    Friend Shared Sub ApplicationEx_OnThreadExit(sender As Object, e As System.EventArgs)

      ' Set once and never reset here.
      _vIsThreadExit = True
      Debug.WriteLine(sender, Reflection.MethodBase.GetCurrentMethod.Name)

    End Sub

#End Region

#Region " -=< Mapped Properties - public >= "

    Public Shared ReadOnly Property IsIdle As Boolean
      Get
        Return _vIsIdle
      End Get
    End Property

    Public Shared ReadOnly Property IsError As Boolean
      Get
        Return _vIsError
      End Get
    End Property

    ''' <summary>
    ''' Returns the live list, not a copy. Changes made by callers alter the registration directly.
    ''' </summary>
    Public Shared ReadOnly Property BaseClassCollection As List(Of IBaseClass)
      Get
        Return _vBaseClassCollection
      End Get
    End Property

    Public Shared ReadOnly Property IsLive As Boolean
      Get
        Return _vIsLive
      End Get
    End Property

    Public Shared ReadOnly Property IsThreadExit As Boolean
      Get
        Return _vIsThreadExit
      End Get
    End Property

    Public Shared ReadOnly Property OpenForms As Windows.Forms.FormCollection
      Get
        Return Windows.Forms.Application.OpenForms
      End Get
    End Property

#End Region


    Public Overrides Function ToString() As String
      Return MyBase.ToString
    End Function

  End Class

  ''' <summary>
  ''' Per-instance handle for a base class. It registers the base class in ApplicationEx when
  ''' constructed and unregisters it when disposed.
  ''' </summary>
  <DebuggerDisplay("{ToString}")> <TypeConverter(GetType(ExpandableObjectConverter))> Public Class ClassApp : Implements IDisposable

#Region " -=< Class internal Specification >= "

    'A wrapper class secures to (public) properties, functions and methods.
    '
    'There are three possibility to secure more functions to a public class:
    '                 +-----------------+--------------------------------+------------------------------------+
    '                 !    Property     !   Incapsulation               !  Polymorphism                      !
    ' +---------------+-----------------+--------------------------------+------------------------------------+
    ' ! class only   ! 1. Inheritance,  ! a) Hide the new functionality  ! a) Implement an interface, which  !
    ' !               !    whereby you   !    in functions, which uses it !    can have more functions      !
    ' !               !    can add more  !    only. (Equal a)            !    functions than the base class !
    ' !               !    functions.    !                               !  b) Extent of the base class the !
    ' +----------------------------------------------------------------------------------------------------+
    ' ! class+control ! 2. Aggregation, ! The new one secured object can ! The new one can has the same     !
    ' !               !                 ! have more functions than the    ! public interface, but can be a  !
    ' !               !                 ! class it is wrapping otherwise. ! different one.                  !
    ' +---------------+-----------------+--------------------------------+------------------------------------+
    '
    'There is so called 'True polymorphism', which can be reached by at least 3
    'partners or objects.
    '
    'If there are only two partners, the only opportunity is to enlarge the assembly
    'with functions of the other one by inheritance,(thus making a slightly touched
    'extension of the base class) .
    '
    'But if there is a third member, 'True polymorphism' can be reached by an extra
    'interface for that third member (the interface will optional or obligatory added
    'to the other two members).
    '
    'Therefor the new interface only can called from the third member. If at least
    'the other two members are able to save a reference to the third member, the
    'process is going faster, otherwise the second class ('Container' by aggregation)
    'has to create a new instance first, which needs more time, because of filling
    'with initial values from possible further classes.
    '
    'The destination opertunity should take the most functional value of 'True polymorphism'.
    '
    '<==>

#End Region

#Region " -=< Properties - private >= "

    Private _vBaseClass As IBaseClass

#End Region

#Region " -=< Constructor >= "

    ''' <summary>
    ''' Create instance for a new DALDATOR class.
    ''' </summary>
    ''' <param name="vBaseClass">The new DALDATOR class. No condition is result, if the base class has the same name.</param>
    ''' <remarks>If the object gets disposed, then the class also will removed from the classes collection.</remarks>
    Public Sub New(vBaseClass As IBaseClass)

      _vBaseClass = vBaseClass
      ' Two ClassApp instances for the same base class share one entry, so disposing either of
      ' them removes it.
      ApplicationEx.AddNewBaseClass(vBaseClass)

    End Sub

#End Region

#Region " -=< Methods - public >= "

    Public Sub Restart()
      ' ClassTopForm must be a Form, otherwise ApplicationEx throws.
      ApplicationEx.Restart(CType(BaseClass.ClassTopForm, Windows.Forms.Control))
    End Sub

    Public Sub [Exit]()
      ApplicationEx.Exit(CType(BaseClass.ClassTopForm, Windows.Forms.Control))
    End Sub

    Public Sub ExitThread()
      ApplicationEx.ExitThread(CType(BaseClass.ClassTopForm, Windows.Forms.Control))
    End Sub

#End Region

#Region " -=< Mapped Properties - public >= "

    'Returns the class base collection.
    Public ReadOnly Property BaseClassCollection As List(Of IBaseClass)
      Get
        Return ApplicationEx.BaseClassCollection
      End Get
    End Property

    'Returns the parent base class.
    Public ReadOnly Property BaseClass As IBaseClass
      Get
        Return _vBaseClass
      End Get
    End Property

    'Returns the application open forms.
    Public ReadOnly Property OpenForms As Windows.Forms.FormCollection
      Get
        Return ApplicationEx.OpenForms
      End Get
    End Property

#End Region

#Region " IDisposable Support "

    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)


      If Not Me.disposedValue Then
        If disposing Then
          ' Unregistration happens only on an explicit Dispose call.
          ApplicationEx.RemoveDisposedBaseClass(Me.BaseClass)
        End If
      End If
      Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
      ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
      Dispose(True)
      GC.SuppressFinalize(Me)
    End Sub

#End Region

#Region " -=< Operator Overload - CType >= "

    Public Overrides Function ToString() As String
      Return MyBase.ToString
    End Function

    Public Shared Widening Operator CType(vClassApp As ClassApp) As DALDATORBaseClass
      ' Throws InvalidCastException when BaseClass is an IBaseClass that is not a
      ' DALDATORBaseClass.
      Return DirectCast(vClassApp.BaseClass, DALDATORBaseClass)
    End Operator

#End Region

  End Class

End Namespace
