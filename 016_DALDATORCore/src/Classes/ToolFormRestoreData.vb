' Tracks a form's bounds while in Normal state and its last non-minimized window state, so they
' can be saved to settings and applied again. Many size, location, focus and lifecycle events of
' the form call setState, which updates the recorded values. RestoreForm and LoadFromSettings
' write values back to the form. While RestoreForm runs, the _resorting flag stops those events
' from overwriting the recorded values mid-restore. The form is required at construction and is
' released by Dispose.
Option Explicit On
Option Strict On

Imports DALDATOR.Core.Helper

Namespace Classes

  <System.Diagnostics.DebuggerNonUserCode()> _
  Partial Public Class ToolFormRestoreData
    Implements System.IDisposable

    Friend WithEvents _form As Windows.Forms.Form
    Friend _restoreBounds As Rectangle
    Friend _restoreWindowState As FormWindowState
    Friend _resorting As Boolean
    Friend _isDisposed As Boolean

    Sub New(form As Windows.Forms.Form)
      If form Is Nothing OrElse form.IsDisposed Then
        Throw New ExNullParamException("form")
      End If
      Me._form = form
      ' -1 is not a FormWindowState member and marks the state as not yet recorded;
      ' RestoreWindowState checks for it.
      Me._restoreWindowState = CType(-1, FormWindowState)
      ' Bounds equal to Constants.EmptyRectangle mean not yet recorded; RestoreBounds then falls
      ' back to the form's own values.
      Me._restoreBounds = Constants.EmptyRectangle
      ' Records the form immediately, so values are known even if no event fires before saving.
      setState()

    End Sub

    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
      If Not Me._isDisposed Then
        If disposing Then
          ' Clearing the WithEvents field unhooks all the form handlers, so setState is no longer
          ' called.
          Me._form = Nothing
        End If
      End If
      Me._isDisposed = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
      Me.Dispose(True)
      GC.SuppressFinalize(Me)
    End Sub

#Region "EventHandler Control"

    Private Sub _form_FormClosing(sender As System.Object, e As System.Windows.Forms.FormClosingEventArgs) Handles _form.FormClosing

    End Sub

    ''' <summary>
    ''' Each of these handlers only refreshes the recorded state. Covering many events means the
    ''' latest Normal bounds are caught whichever one the form raises.
    ''' </summary>
    Friend Sub _form_Resize(
    ByVal sender As System.Object,
    ByVal e As System.EventArgs) Handles _form.Resize
      Me.setState()
    End Sub

    Friend Sub _form_ResizeBegin(
    ByVal sender As System.Object,
    ByVal e As System.EventArgs) Handles _form.ResizeBegin
      Me.setState()
    End Sub

    Friend Sub _form_ResizeEnd(
    ByVal sender As System.Object,
    ByVal e As System.EventArgs) Handles _form.ResizeEnd
      Me.setState()
    End Sub

    Friend Sub _form_SizeChanged(
    ByVal sender As System.Object,
    ByVal e As System.EventArgs) Handles _form.SizeChanged
      Me.setState()
    End Sub

    Private Sub _form_Load(
    ByVal sender As System.Object,
    ByVal e As System.EventArgs) Handles _form.Load
      Me.setState()
    End Sub

    Private Sub _form_Shown(
    ByVal sender As System.Object,
    ByVal e As System.EventArgs) Handles _form.Shown
      Me.setState()
    End Sub

    Private Sub _form_GotFocus(
    ByVal sender As System.Object,
    ByVal e As System.EventArgs) Handles _form.GotFocus
      Me.setState()

    End Sub

    Private Sub _form_LostFocus(
    ByVal sender As System.Object,
    ByVal e As System.EventArgs) Handles _form.LostFocus
      Me.setState()
    End Sub

    Private Sub _form_LocationChanged(
    ByVal sender As System.Object,
    ByVal e As System.EventArgs) Handles _form.LocationChanged
      Me.setState()
    End Sub

    Private Sub _form_Activated(
    ByVal sender As System.Object,
    ByVal e As System.EventArgs) Handles _form.Activated
      Me.setState()
    End Sub

#End Region

    Public Sub LoadFromSettings(
    MySettings_formLocation As Point, MySettings_formSize As Size,
    MySettings_formWindowState As FormWindowState)
      Me.LoadFromSettings(New Rectangle(MySettings_formLocation.X,
                                        MySettings_formLocation.Y,
                                        MySettings_formSize.Width,
                                        MySettings_formSize.Height),
                          MySettings_formWindowState)
    End Sub

    Public Sub LoadFromSettings(
    MySettings_formBounds As Rectangle,
    MySettings_formWindowState As FormWindowState)

      ' A value equal to the not-recorded marker counts as missing and is rejected.
      If MySettings_formBounds = Constants.EmptyRectangle Then _
          Throw New ExNullParamException("formBounds")
      If Me.Form Is Nothing Then _
           Throw New ExNullParamException("Form")

      ' Manual start position keeps the form from replacing Location with a computed position when
      ' it is shown. The window state is applied last, after the Normal size and location.
      Me.Form.StartPosition = FormStartPosition.Manual
      Me.Form.Size = MySettings_formBounds.Size
      Me.Form.Location = MySettings_formBounds.Location
      Me.Form.WindowState = MySettings_formWindowState
    End Sub


    Public Sub SaveToSettings(
    ByRef MySettings_formLocation As Point, ByRef MySettings_formSize As Size,
    ByRef MySettings_formWindowState As FormWindowState)
      If Me.Form Is Nothing Then _
           Throw New ExNullParamException("Form")

      ' Example: a form at (100, 50) sized 800 x 600 that is then maximized keeps those bounds,
      ' because setState records Maximized but returns before updating the bounds. This call then
      ' writes (100, 50), 800 x 600 and Maximized.
      MySettings_formLocation = Me.RestoreBounds.Location
      MySettings_formSize = Me.RestoreBounds.Size
      MySettings_formWindowState = Me.RestoreWindowState

    End Sub

    ''' <summary>
    ''' Records the form's window state and, in Normal state, its bounds; ignored while RestoreForm
    ''' runs. Minimized is never recorded, so a restored form never reopens minimized.
    ''' </summary>
    Friend Sub setState()
      If Me._resorting Then Return
      If Me._form Is Nothing Then
        Throw New ExNullParamException("form")
      End If
      If Me._form.WindowState = FormWindowState.Minimized Then Exit Sub

      Me._restoreWindowState = Me._form.WindowState
      If Not Me._form.WindowState = FormWindowState.Normal Then Exit Sub

      Me._restoreBounds = New Rectangle(Me._form.Location.X, Me._form.Location.Y, Me._form.Width, Me._form.Height)
    End Sub

    Public Sub RestoreForm()
      Try
        Me._resorting = True

        ' The window state is set first, then the Normal size and location. The Finally block
        ' resets the flag even if a setter throws, so later events are recorded again.
        Me._form.WindowState = Me.RestoreWindowState
        Me._form.Size = Me.RestoreBounds.Size
        Me._form.StartPosition = FormStartPosition.Manual
        Me._form.Location = Me.RestoreBounds.Location

      Finally
        Me._resorting = False
      End Try
    End Sub

    ReadOnly Property Form() As Windows.Forms.Form
      Get
        Return Me._form
      End Get
    End Property

    ReadOnly Property RestoreWindowState() As FormWindowState
      Get
        ' Nothing recorded yet: a minimized form reports Normal, so a saved state never reopens it
        ' minimized; otherwise the form's current state is used.
        If Me._restoreWindowState = CType(-1, FormWindowState) Then
          Select Case Me._form.WindowState
            Case FormWindowState.Minimized
              Return FormWindowState.Normal
            Case Else
              Return Me._form.WindowState
          End Select
        End If

        Return Me._restoreWindowState
      End Get
    End Property

    ReadOnly Property RestoreBounds() As Rectangle
      Get
        ' Nothing recorded yet: the form's own RestoreBounds gives its Normal-state bounds when it
        ' is minimized or maximized, and Bounds is used when it is Normal.
        If Me._restoreBounds = Constants.EmptyRectangle Then
          Select Case Me._form.WindowState
            Case FormWindowState.Minimized, FormWindowState.Maximized
              Return Me._form.RestoreBounds
            Case FormWindowState.Normal
              Return Me._form.Bounds
          End Select
        End If

        Return Me._restoreBounds
      End Get
    End Property

  End Class

End Namespace
