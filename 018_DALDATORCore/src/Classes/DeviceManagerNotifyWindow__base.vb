Imports System.ComponentModel
Imports DALDATOR.Core.EventArgs
Imports DALDATOR.Core.Enums
Imports System.Threading
Imports DALDATOR.Core.INTERFACEs

Namespace Classes
''' <summary>
''' provides an abstract base user control for creating a notify-window
''' </summary>
Partial Friend Class DeviceManagerNotifyWindow__base
    Inherits UserControl
    Public Sub New()
        Me.New(Nothing, Nothing)
    End Sub
    Public Sub New(ByVal parent As Windows.Forms.Control, ByVal deviceManager__lng As IDeviceManager)
        MyBase.New()

        InitializeComponent()

        Me.Parent = parent
        Me.DeviceManager__lng = deviceManager__lng
        setState()
    End Sub

    Private _isShown As CheckState = CheckState.Indeterminate
    ''' <summary>
    ''' Returns False when marshaling throws InvalidOperationException, as when no window handle
    ''' exists yet. Any other exception is rethrown.
    ''' </summary>
    Protected Function invokable() As Boolean
        Try
            If Not invoker.InvokeRequired Then Return True
            invoker.Invoke(New ThreadStart(AddressOf testInvoke))
            Return True
        Catch ex As Exception
            If TypeOf ex Is InvalidOperationException Then Return False Else Throw ex
        End Try
    End Function
    ''' <summary>
    ''' The control whose thread InvokeRequired and Invoke use, as .NET picks it: this control, or
    ''' while it has no window the nearest parent that has one. Mono asks only the control's own
    ''' window, so a panel first shown from a worker thread got its windows on that thread, which
    ''' runs no message loop: they never painted (Mono only; on .NET this changes nothing).
    ''' </summary>
    Private Function invoker() As Control
        invoker = Me
        Do Until invoker.IsHandleCreated OrElse invoker.Parent Is Nothing
            invoker = invoker.Parent
        Loop
    End Function
    Private Sub testInvoke()
    End Sub
    Protected Sub setState()
        If Not invokable() Then Return

        ' Invoke is synchronous, so a background caller returns only after the UI thread has
        ' applied the state.
        If invoker.InvokeRequired Then
            Try
                If Parent Is Nothing Then Exit Sub
                invoker.Invoke(New ThreadStart(AddressOf setState))
            Catch ex As Exception
                Basics.HandleException(Me, ex)
            End Try
            Exit Sub
        End If

        ' _isShown starts Indeterminate so the first call always applies. Repeated calls with an
        ' unchanged state do nothing.
        If Not Shown Then
            If _isShown = CheckState.Unchecked Then Exit Sub
            _isShown = CheckState.Unchecked
            Dock = DockStyle.None
            ' Mono gives back the undocked size without resizing the window or laying out the
            ' children, so anchored buttons kept the docked places and the next showing moved them
            ' out of the panel. UpdateBounds takes the size the window really has (Mono: still the
            ' docked one, which the children fit; .NET: the undocked one it has already).
            If IsHandleCreated Then UpdateBounds()
            ' When hidden, the control is undocked and moved far off screen as well as made
            ' invisible.
            Location = New Point(-100000, -100000)
            Visible = False
            OnHiding()
        Else
            If _isShown = CheckState.Checked Then Exit Sub
            _isShown = CheckState.Checked
            ' OnShowing runs before docking and showing, so subclasses fill in their content
            ' first.
            OnShowing()
            Dock = DockStyle.Fill
            BringToFront()
            Visible = True
            BringToFront()
            Focus()
        End If
    End Sub
    Public Overridable ReadOnly Property Shown() As Boolean
        Get
            Return False
        End Get
    End Property
    Public Overridable Sub OnShowing()
    End Sub
    Public Overridable Sub OnHiding()
    End Sub

    Friend WithEvents _deviceManager__lng As IDeviceManager
    Friend Property DeviceManager__lng() As IDeviceManager
        Get
            Return _deviceManager__lng
        End Get
        Set(ByVal value As IDeviceManager)
            ' The language hook runs only when the manager actually changes.
            If Not _deviceManager__lng Is value Then
                _deviceManager__lng = value
                setStateLanguage()
            End If
        End Set
    End Property
    Private Sub _deviceManager__lng__LanguageChanged(ByVal sender As Object, ByVal e As LanguageChangedEventArgs) Handles _deviceManager__lng._LanguageChanged
        setStateLanguage()
    End Sub
    Private Sub setStateLanguage()
        If _deviceManager__lng IsNot Nothing Then setStateLanguage(_deviceManager__lng.Language)
    End Sub
    Protected Overridable Sub setStateLanguage(ByVal language As ILanguage)
    End Sub
End Class
End Namespace
