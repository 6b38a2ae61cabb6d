' Event-argument types for the UI layer. EventBeginEventArgs carries a cancel flag that starts
' False and that handlers change through SetCancel. GuiUpdatingEventArgs fixes the causer, its
' event argument and a sync/async flag at construction, and receives the element being updated
' later through SetUpdatingElement.
Imports DALDATOR.Core.Classes.Basics

Namespace EventArgs
#Region "Event Start"
<System.Diagnostics.DebuggerNonUserCode()> _
Public Class EventBeginEventArgs
    Inherits System.EventArgs

    Private _vCancel As Boolean
    Sub New()
        SetCancel(False)
    End Sub
    Public Sub SetCancel(ByVal value As Boolean)
        _vCancel = value
    End Sub
    Public ReadOnly Property Cancel() As Boolean
        Get
            Return _vCancel
        End Get
    End Property

End Class
#End Region

#Region "GUI Update"
<System.Diagnostics.DebuggerNonUserCode()> _
<System.Diagnostics.DebuggerDisplay("{ToString}")> _
Public Class GuiUpdatingEventArgs
    Inherits System.EventArgs

    Private _vUpdatingElement As Object
    Private _vCauser As Object
    Private _ve As Object
    Private _vAsync As Boolean
    Public Sub New(ByVal vCauser As Object, ByVal e As Object, ByVal vAsync As Boolean)
        _vCauser = vCauser
        _ve = e
        _vAsync = vAsync
    End Sub

    Public Sub SetUpdatingElement(ByVal value As Object)
        _vUpdatingElement = value
    End Sub

    Public ReadOnly Property Element() As Object
        Get
            Return _vUpdatingElement
        End Get
    End Property
    ''' <summary>
    ''' Both emptiness checks look at the updating element only, not at Causer or e, so they reflect
    ''' whatever SetUpdatingElement last stored.
    ''' </summary>
    Public ReadOnly Property IsNullOrEmpty() As Boolean
        Get
            Return IsNullOrEmptyObject(_vUpdatingElement)
        End Get
    End Property
    Public ReadOnly Property IsNotNullOrEmpty() As Boolean
        Get
            Return IsNotNullOrEmptyObject(_vUpdatingElement)
        End Get
    End Property

    Public ReadOnly Property Causer() As Object
        Get
            Return _vCauser
        End Get
    End Property
    Public ReadOnly Property e() As Object
        Get
            Return _ve
        End Get
    End Property

    ''' <summary>
    ''' Friend, so only this assembly can read the flag, although ToString exposes it as text.
    ''' </summary>
    Friend ReadOnly Property Async() As Boolean
        Get
            Return _vAsync
        End Get
    End Property

    ''' <summary>
    ''' Nothing values print as null, and only the causer is quoted. For example, Causer "btn", e
    ''' Nothing and Async False give: Sync {Causer="btn"; e=null}.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim vCauser As String = "null"
        If Not Causer Is Nothing Then vCauser = Me.Causer.ToString
        Dim ve As String = "null"
        If Not e Is Nothing Then ve = Me.e.ToString
        Dim vType As String = "Sync" : If Me.Async Then vType = "Async"
        Return vType & " {" & String.Format("Causer=""{0}""; e={1}", vCauser, ve) & "}"
    End Function

End Class
#End Region


End Namespace
