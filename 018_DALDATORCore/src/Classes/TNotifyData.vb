' Describes one notification built from an enum value, its owner, a type, the influenced nodes and
' a flag saying whether a solution can be found; all of these are fixed by the constructor and
' exposed read-only. Language changes flow through SetLanguage or PerformLanguageChanged into
' OnLanguageChanged, which raises _LanguageChanged. NotifyEnabled always answers False, and
' FindSolution always throws, choosing the exception by CanFindSolution.
Namespace Classes
''' <summary>
''' Class represent a data Notification 
''' </summary>
<System.Diagnostics.DebuggerNonUserCode()> _
<System.Diagnostics.DebuggerDisplay("{ToString}")> _
Public Class TNotifyData : Inherits UserNotify : Implements INTERFACEs.ITNotifyData

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub PerformLanguageChanged() Implements INTERFACEs.ILanguageProperty.PerformLanguageChanged
        ' Raises the event with the language already stored, so listeners can refresh text without
        ' the language itself changing.
        OnLanguageChanged(New DALDATOR.Core.EventArgs.LanguageChangedEventArgs(Me.Language))
    End Sub
    ''' <summary>
    ''' To set the language and wire the element for updating Update Language
    ''' </summary>
    ''' <param name="value">The language to use</param>
    ''' <remarks>Do not Overrides this function</remarks>
    Public Sub SetLanguage(ByVal value As INTERFACEs.ILanguage) Implements INTERFACEs.ILanguageProperty.SetLanguage
        'if Language are already the same, do nothing
        If _language Is value Then Return
        'Set the new value
        _language = value
        'Launch The event 
        OnLanguageChanged(New DALDATOR.Core.EventArgs.LanguageChangedEventArgs(value))
    End Sub
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overridable Sub OnLanguageChanged(ByVal e As Core.EventArgs.LanguageChangedEventArgs)
        ' With no subscribers attached, RaiseEvent does nothing.
        RaiseEvent _LanguageChanged(Me, e)
    End Sub
    Public Event _LanguageChanged(ByVal sender As Object, ByVal e As Core.EventArgs.LanguageChangedEventArgs) Implements INTERFACEs.ILanguageProperty._LanguageChanged
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public ReadOnly Property Language() As INTERFACEs.ILanguage Implements INTERFACEs.ILanguageProperty.Language
        Get
            Return _language
        End Get
    End Property
    Public Overrides Function ToString() As String
        ' Delegates to the base text, which is also what the DebuggerDisplay attribute shows.
        Return MyBase.ToString
    End Function

    Public Sub New(ByVal type As Enums.TNotifyType, ByVal owner As Enums.TNotifyOwner, ByVal notify As Enums.TNotify, ByVal influencedNodeArray() As Enums.TNotifyOwner, ByVal canFindSolution As Boolean)
        _notify = notify
        _owner = owner
        _type = type
        _influencedNodeArray = influencedNodeArray
        _canFindSolution = canFindSolution
        ' No language has been set yet, so the event carries Nothing; a derived override of
        ' OnLanguageChanged still runs here during construction.
        PerformLanguageChanged()
    End Sub
    Public Overrides Function NotifyEnabled(ByVal sender As Object) As Boolean
        ' Records the result so _bGenericNotifyEnabled always matches what this method returns.
        _bGenericNotifyEnabled = False
        Return False
    End Function
    Public Overrides Sub FindSolution(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.NotifyFindSolutionEventArgs) Implements INTERFACEs.INotifyFindSolution.FindSolution
        ' Both branches throw: True reports the method as not implemented, False reports that
        ' finding a solution is not supported.
        Select Case CanFindSolution
            Case True : Common.DeviceManager.Functions.DeviceManger.ThrowNotImplementedException("FindSolution")
            Case False : Common.DeviceManager.Functions.DeviceManger.ThrowFindSolutionNotSupported()
        End Select
    End Sub
    Public Overrides Function Copy() As INTERFACEs.IUserNotify
        ' The array is passed by reference, so the copy shares the same influenced-node array; the
        ' language is not carried over, so the copy starts with none.
        Return New TNotifyData(Type, Owner, Notify, InfluencedNodeArray, CanFindSolution)
    End Function
    Public Overrides ReadOnly Property Owner() As Enums.TNotifyOwner
        Get
            Return _owner
        End Get
    End Property
    Public Overrides ReadOnly Property Type() As DALDATOR.Core.Enums.TNotifyType
        Get
            Return _type
        End Get
    End Property
    Public Overrides ReadOnly Property Message() As String
        Get
            ' The text is the enum member's name, so it does not change with Language.
            Return Notify.ToString
        End Get
    End Property

    Public Overrides ReadOnly Property CanFindSolution() As Boolean
        Get
            Return _canFindSolution
        End Get
    End Property
    Public Overrides ReadOnly Property InfluencedNodeArray() As Enums.TNotifyType()
        Get
            Return _influencedNodeArray
        End Get
    End Property
    Public ReadOnly Property Notify() As Core.Enums.TNotify Implements INTERFACEs.ITNotifyData.Notify
        Get
            Return _notify
        End Get
    End Property
    ''' <summary>
    ''' Changed only through SetLanguage, which skips the event when the same instance is passed
    ''' again.
    ''' </summary>
    Private _language As INTERFACEs.ILanguage
    ''' <summary>
    ''' The text of the notify in the current language, set by each notify's OnLanguageChanged.
    ''' </summary>
    Protected _message As String
    ''' <summary>
    ''' The last result of NotifyEnabled.
    ''' </summary>
    Protected _bGenericNotifyEnabled As Boolean
    Protected _owner As Enums.TNotifyOwner
    Protected _type As Enums.TNotifyType
    Protected _notify As Enums.TNotify
    Protected _canFindSolution As Boolean
    Protected _influencedNodeArray() As Enums.TNotifyType

    ''' <summary>
    ''' Both FindSolutionUses properties report False, consistent with FindSolution never
    ''' completing.
    ''' </summary>
    Public Overrides ReadOnly Property FindSolutionUses__singleInstallation() As Boolean
        Get
            Return False
        End Get
    End Property
    Public Overrides ReadOnly Property FindSolutionUses__coreInstallation() As Boolean
        Get
            Return False
        End Get
    End Property
End Class
End Namespace
