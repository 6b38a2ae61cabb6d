' Progress bar tied to a WebClientEx. When a client is set and busy, the bar reports a 0 to 100
' range with the client's download percentage as its value. Otherwise it falls back to the
' underlying ProgressBar values. Each download progress event updates the tooltip with the
' percentage and is marshalled to the UI thread when needed. The client is held in a WithEvents
' field, so replacing or clearing it also moves or removes the event hookup.
Imports System.ComponentModel
Imports System.Net
Imports System.Threading

Namespace Classes

''' <summary>
''' Gets or sets a value indicating the progress of an operation.
''' </summary>
''' <seealso cref="System.Windows.Forms.ProgressBar"/>
Public Class ToolWebClientExProgressBar : Inherits ToolProgressBarBase

    ''' <summary>
    ''' Because of WithEvents, assigning a new client unhooks the old client's
    ''' DownloadProgressChanged handler and hooks the new one, and assigning Nothing only unhooks.
    ''' </summary>
    Friend WithEvents _WebClientEx As WebClientEx

    '##################################################################################################################################################################################################################################################################
#Region "Constructor"

    ''' <summary>
    ''' Initializes a new instance of the <see cref="ToolWebClientExProgressBar" /> class.
    ''' </summary>
    Public Sub New()
        MyBase.New(210)
    End Sub

#End Region
    '##################################################################################################################################################################################################################################################################
#Region "Methodes"

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Clears the client before the base dispose, which detaches the progress handler so no
        ' further events reach a disposed control.
        If IsDisposed = True Then Exit Sub
        _WebClientEx = Nothing
        MyBase.Dispose(disposing)
    End Sub

#End Region
    '##################################################################################################################################################################################################################################################################
#Region "WebClientEx"

    ''' <summary>
    ''' Takes effect at once for Maximum, Value and Minimum, which read this field on every access.
    ''' </summary>
    Public Sub SetWebClientEx(ByVal value As WebClientEx)
        _WebClientEx = value
    End Sub

    Private Sub _WebClientEx_DownloadProgressChanged(ByVal sender As Object, ByVal e As System.Net.DownloadProgressChangedEventArgs) Handles _WebClientEx.DownloadProgressChanged
        SetToolTipTextinner()
    End Sub

    Friend Sub SetToolTipTextinner()
        ' Progress events can arrive off the UI thread. In that case this method re-invokes itself
        ' on the control's thread. A failing Invoke, for example on a control without a handle, is
        ' reported and not rethrown.
        If InvokeRequired Then
            Try
                Invoke(New ThreadStart(AddressOf SetToolTipTextinner))
            Catch ex As Exception
                Call Basics.HandleException(Me, ex)
            End Try
        Else
            ' Leaves the tooltip unchanged when no client is set or the client is idle; for
            ' example, the last percentage stays visible after a download finishes.
            If _WebClientEx Is Nothing Then Exit Sub
            If _WebClientEx.IsBusy = False Then Exit Sub
            ' A ProgressPercentage of 42 gives the tooltip "42%".
            SetToolTipText(String.Format("{0}%", _WebClientEx.ProgressPercentage))
        End If
    End Sub

#End Region
    '##################################################################################################################################################################################################################################################################
#Region "Base"

    ''' <summary>
    ''' Gets the maximum value of the progress bar.
    ''' </summary>
    ''' <value>The maximum value.</value>
    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overrides ReadOnly Property Maximum() As Integer
        Get
            ' Casting to ProgressBar reads the control's own stored value rather than this
            ' override. While the client is busy, the maximum is always 100, to match the
            ' percentage returned by Value.
            If _WebClientEx Is Nothing Then Return DirectCast(Me, System.Windows.Forms.ProgressBar).Maximum
            If _WebClientEx.IsBusy = False Then Return DirectCast(Me, System.Windows.Forms.ProgressBar).Maximum
            If Name = "ToolWebClientExProgressBar2" Then Return 100
            Return 100
        End Get
    End Property

    ''' <summary>
    ''' Gets the current progress value.
    ''' </summary>
    ''' <value>The current value.</value>
    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overrides ReadOnly Property Value() As Integer
        Get
            If _WebClientEx Is Nothing Then Return DirectCast(Me, System.Windows.Forms.ProgressBar).Value
            If _WebClientEx.IsBusy = False Then Return DirectCast(Me, System.Windows.Forms.ProgressBar).Value
            ' Uses the client's percentage directly while busy, which fits the fixed 0 to 100
            ' range.
            Return _WebClientEx.ProgressPercentage
        End Get
    End Property

    ''' <summary>
    ''' Gets the minimum value of the progress bar.
    ''' </summary>
    ''' <value>The minimum value.</value>
    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overrides ReadOnly Property Minimum() As Integer
        Get
            If _WebClientEx Is Nothing Then Return DirectCast(Me, System.Windows.Forms.ProgressBar).Minimum
            ' Once a client is set, the minimum is 0 even when the client is idle.
            Return 0
        End Get
    End Property

#End Region

End Class

End Namespace
