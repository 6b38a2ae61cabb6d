' A progress bar that follows bulk removal and disposal of a presented device object. Setting
' Presentation copies it into a second WithEvents field, so that field's SourceObjectRaisingEvent
' reaches the handler here, while the base event overrides are left empty. Progress data flows
' into UpdatePresentation, which moves to the UI thread before copying the range and value.
' Visibility depends on design mode, the common visibility check, a running remove-all, or the
' presented object reporting that it is disposing.
Imports DALDATOR.Devices
Imports DALDATOR.Devices.Forms.Settings
Imports System.Threading

Namespace DALDATOR.Devices.Forms

    Public Class DeviceProgressBarDispose
        Inherits DeviceProgressBar

        Public Sub New()
            MyBase.New
        End Sub

        Public Sub New(ByVal py As Py)
            MyBase.New(py)
        End Sub

        Public Sub New(ByVal devs As DALDATOR.Devices.DeviceCollection)
            MyBase.new
            PresentedObject = devs
        End Sub

        ''' <summary>
        ''' Overridden with an empty body, so the base reaction to source events does nothing here
        ''' and events are handled through _presentation_2 instead.
        ''' </summary>
        Protected Overrides Sub _presentation_SourceObjectRaisingEvent(ByVal e As RaiseEventArgs)

        End Sub

        Protected Overrides Sub _presentation__sourceobjectraisingEvent(ByVal e As RaiseEventArgs)

        End Sub


        Public Overrides Property Presentation As DevicePresentation
            Get
                Return MyBase.Presentation
            End Get
            Set(value As DevicePresentation)
                MyBase.Presentation = value
                ' Reading back through Presentation stores whatever the base kept, and assigning a
                ' WithEvents field moves the event hook from the old presentation to this one.
                _presentation_2 = Presentation
            End Set
        End Property

        Private WithEvents _presentation_2 As DevicePresentation

        Friend WithEvents _form As Form

        Private Sub DeviceProgressBarDispose_ParentChanged(sender As Object, e As EventArgs) Handles Me.ParentChanged
            ' TopLevelControl is Nothing until the bar sits on a form, and reassigning the
            ' WithEvents field moves the FormClosing hook to the new top-level control.
            _form = TopLevelControl
        End Sub

        Private Sub _form_FormClosing(sender As Object, e As FormClosingEventArgs) Handles _form.FormClosing


        End Sub


        ''' <summary>
        ''' Only RemoveAllProgressed carries values; RemoveAllBegin and Disposed pass Nothing, which leaves the
        ''' bar as it is.
        ''' </summary>
        Private Sub _presentation_2_SourceObjectRaisingEvent(e As RaiseEventArgs) Handles _presentation_2.SourceObjectRaisingEvent
            Select Case e.EventName
                Case Enums.EventName.RemoveAllBegin, Enums.EventName.RemoveAllProgressed, Enums.EventName.Disposed
                    Select Case e.EventName
                        Case Enums.EventName.Disposed
                            UpdatePresentation(Nothing)
                        Case Enums.EventName.RemoveAllBegin
                            UpdatePresentation(Nothing)
                        Case Enums.EventName.RemoveAllProgressed
                            UpdatePresentation(e.e)

                            Dim isgooddpth As Boolean = Thread.CurrentThread.IsBackground


                    End Select
            End Select
        End Sub

        Protected Overloads Overrides Function ProgressText() As String
            ' Joins the presented object's text with the current Value, so an object shown as Pump
            ' with Value 40 gives "Pump 40%".
            Return String.Format("{0} {1}%", PresentedObject.ToString, Value)
        End Function

        Protected Overrides Sub UpdatePresentation(e As DALDATOR.Devices.ProgressedEventArgs)
            ' Progress events can arrive on a worker thread, so Invoke runs this method again on
            ' the control's thread with the same argument, and the Return stops a second run off
            ' that thread.
            If InvokeRequired Then
                Invoke(New WaitCallback(Sub(a) UpdatePresentation(DirectCast(a, DALDATOR.Devices.ProgressedEventArgs))), e)
                Return
            End If

            If e IsNot Nothing Then
                ' The range is set before Value because a ProgressBar throws when Value is outside
                ' Minimum to Maximum.
                Maximum = e.ProgressMaximum
                Minimum = e.ProgressMinimum
                Value = e.ProgressValue
            End If
        End Sub

        Protected Overrides ReadOnly Property IsVisible As Boolean
            Get
                Return IsVisible4Dispose
            End Get
        End Property

        ''' <summary>
        ''' The checks run in order, and the first one that matches decides the result, so design
        ''' mode and a running remove-all show the bar even if the object is not disposing.
        ''' </summary>
        Protected ReadOnly Property IsVisible4Dispose As Boolean
            Get
                If Presentation(DesignMode) Then
                    Return True
                ElseIf Not IsVisibleCommon Then
                    Return False
                ElseIf Presentation.RemoveAllRunning Then
                    Return True
                ElseIf TypeOf PresentedObject Is DALDATOR.Devices.Interfaces.IDisposable Then
                    ' Any presented object that does not implement this interface falls through to
                    ' False.
                    Return (CType(PresentedObject, DALDATOR.Devices.Interfaces.IDisposable)).IsDisposing
                Else
                    Return False
                End If
            End Get
        End Property

    End Class

End Namespace
