' Shows the download progress of a WebClientEx on a progress bar. Once a client is attached with
' SetWebClientEx and is busy, the read-only Value, Minimum and Maximum report its percentage on a
' 0 to 100 scale. Otherwise they fall back to the values seen through the ProgressBar type. Each
' DownloadProgressChanged event refreshes the tooltip to the same percentage, after marshalling
' onto the control's thread.
Namespace Classes
Public Class ToolWebClientExProgressBar

    Inherits ToolProgressBarBase

#Region " Constructors "

    Public Sub New()
        MyBase.New(210)
    End Sub

#End Region ' Constructors

#Region " Overrides "

    ''' <summary>
    ''' Releases the system resources used by this object when disposing is true.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)

        Do
            If Me.IsDisposed Then Exit Do

            ' Clearing the WithEvents field detaches the DownloadProgressChanged handler, so a
            ' disposed bar no longer receives progress events. An already disposed bar skips the
            ' whole body, including the base Dispose.
            _WebClientEx = Nothing


            MyBase.Dispose(disposing)

            Exit Do
        Loop

    End Sub
#End Region ' Overrides

#Region " WebClientEx "


    ''' <summary>
    ''' Declared WithEvents so that assigning a client through SetWebClientEx hooks the handler
    ''' below, and replacing or clearing it unhooks the previous one.
    ''' </summary>
    Friend WithEvents _WebClientEx As WebClientEx


    ''' <summary>
    '''  SetWebClientEx()
    ''' </summary>
    Public Sub SetWebClientEx(ByVal value As WebClientEx)
        _WebClientEx = value
    End Sub

    Private Sub _WebClientEx_DownloadProgressChanged(ByVal sender As Object, ByVal e As System.Net.DownloadProgressChangedEventArgs) Handles _WebClientEx.DownloadProgressChanged

        SetToolTipTextinner()

    End Sub


#End Region ' WebClientEx

#Region " ToolTipText "
    Friend Sub SetToolTipTextinner()

        ' Progress events may be raised on a thread other than the one owning the control, so the
        ' call re-enters itself through Invoke. An exception from Invoke is passed to
        ' Basics.HandleException instead of propagating.
        If Me.InvokeRequired Then
            Try
                Me.Invoke(New Threading.ThreadStart(AddressOf SetToolTipTextinner))
            Catch ex1 As Exception
                Basics.HandleException(Me, ex1)
            End Try
            Return
        End If

        Do
            If _WebClientEx Is Nothing Then Exit Do
            If Not _WebClientEx.IsBusy Then Exit Do

            ' With no client, or a client that is not busy, the tooltip is left as it was.
            ' Otherwise a ProgressPercentage of 42 becomes the text 42%.
            SetToolTipText(String.Format("{0}%", _WebClientEx.ProgressPercentage))
            Return
        Loop

    End Sub
#End Region ' ToolTipText

#Region " ProgressBar "

    ''' <summary>
    ''' Maximum
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    <System.ComponentModel.Browsable(False)> _
    Public Overrides ReadOnly Property Maximum() As Integer
        Get
            Do
                ' Without a busy client the value comes from the ProgressBar type. While a
                ' download runs, the maximum is 100 for any control name, matching the percentage
                ' returned by Value.
                If _WebClientEx Is Nothing Then Return DirectCast(Me, ProgressBar).Maximum
                If Not _WebClientEx.IsBusy Then Return DirectCast(Me, ProgressBar).Maximum

                Select Case Me.Name
                    Case "ToolWebClientExProgressBar2"
                        Return 100

                End Select

                Return 100
            Loop
        End Get
    End Property

    ''' <summary>
    ''' Value
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Overrides ReadOnly Property Value() As Integer
        Get
            Do
                If _WebClientEx Is Nothing Then Return DirectCast(Me, ProgressBar).Value
                If Not _WebClientEx.IsBusy Then Return DirectCast(Me, ProgressBar).Value

                Return _WebClientEx.ProgressPercentage

            Loop

        End Get
    End Property


    ''' <summary>
    ''' Minimum
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Overrides ReadOnly Property Minimum() As Integer
        Get
            ' Minimum is 0 whenever a client is attached, busy or not, since a percentage starts
            ' at 0.
            If _WebClientEx Is Nothing Then Return DirectCast(Me, ProgressBar).Minimum
            Return 0
        End Get
    End Property


#End Region ' ProgressBar


End Class
End Namespace
