' Carries the reason a presentation must be refreshed, plus an optional inner EventArgs, to update
' handlers. There is one shared instance for each common reason, so callers need not allocate.
' Sete attaches the inner arguments and returns the same object, so the call can be chained.
Namespace DALDATOR.Devices.Forms

    <DebuggerNonUserCode>
    <DebuggerDisplay("{ToString}")>
    Public Class UpdatePresentationEventArgs
        Inherits EventArgs
        Private _reason As UpdatePresentationReason
        ''' <summary>
        ''' Inner event arguments set through Sete; Nothing until then.
        ''' </summary>
        Private _e As EventArgs

        ''' <summary>
        ''' These shared instances can be changed through Sete, so calling it on one changes the e
        ''' seen by every other holder of that instance.
        ''' </summary>
        Public Shared PresentationChanged As New UpdatePresentationEventArgs(UpdatePresentationReason.PresentationChanged)
        Public Shared ParentHandleCreated As New UpdatePresentationEventArgs(UpdatePresentationReason.ParentHandleCreated)
        Public Shared ParentChanged As New UpdatePresentationEventArgs(UpdatePresentationReason.ParentChanged)
        Public Shared SourceObjectChanged As New UpdatePresentationEventArgs(UpdatePresentationReason.SourceObjectChanged)
        Public Shared PresentedObjectChanged As New UpdatePresentationEventArgs(UpdatePresentationReason.PresentedObjectChanged)
        Public Shared PresentedParameterChanged As New UpdatePresentationEventArgs(UpdatePresentationReason.PresentedParameterChanged)
        Public Shared SettingChanged As New UpdatePresentationEventArgs(UpdatePresentationReason.SettingChanged)
        Public Shared SettingsChanged As New UpdatePresentationEventArgs(UpdatePresentationReason.SettingsChanged)

        Public Shared PresentedParameterPropertyChanged As New UpdatePresentationEventArgs(UpdatePresentationReason.PresentedParameterPropertyChanged)

        Public Overrides Function ToString() As String
            ' Also feeds DebuggerDisplay, for example "Reason: SettingChanged".
            Return $"Reason: {Reason.ToString}"
        End Function

        Public Sub New(reason As UpdatePresentationReason)
            _reason = reason
        End Sub

        Public ReadOnly Property Reason As UpdatePresentationReason
            <DebuggerNonUserCode> Get
                Return _reason
            End Get
        End Property

        Public ReadOnly Property e As EventArgs
            <DebuggerNonUserCode> Get
                Return _e
            End Get
        End Property
        ''' <summary>
        ''' Returns Me, so a call like SettingChanged.Sete(args) can be passed straight on.
        ''' </summary>
        Public Function Sete(e As EventArgs) As UpdatePresentationEventArgs
            _e = e
            Return Me
        End Function
    End Class
End Namespace
