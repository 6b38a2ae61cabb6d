' Runs a device discover automatically through the presentation, both when the hosting form loads
' and whenever a new object is presented. When the form closes, the code asks for a pending
' discover to be cancelled and keeps the form open until DiscoverCompleted arrives. The string
' _form_tag records the close state, either handed to a DeviceControl or waiting to close.
Imports DALDATOR.Devices.Forms.Interfaces
Namespace DALDATOR.Devices.Forms
Public Class DeviceProgressBarDiscoverRun

    Inherits DeviceProgressBarDiscover
    Friend WithEvents _form As Form

    Private _form_tag As String

    Friend WithEvents _devices As DeviceCollection
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal py As Py)
        MyBase.New(py)

    End Sub

    Private Sub DeviceDiscover_ParentChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ParentChanged
        ' The top-level control is taken as the hosting form; this hooks its Load and closing
        ' events.
        _form = Me.TopLevelControl

    End Sub

    Private Sub _form_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles _form.Load
        DiscoverEx()
    End Sub
    Public Overrides Property PresentedObject As Object
        Get
            Return MyBase.PresentedObject
        End Get
        Set(value As Object)
            MyBase.PresentedObject = value
            ' Tracks the presented device collection so that its DiscoverCompleted event reaches
            ' the handler below.
            _devices = Presentation._presenteddevs
            DiscoverEx()
        End Set
    End Property

   
    Private Sub _form_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles _form.FormClosing
        ' Skips the cancel logic when another handler has already cancelled the close, or when
        ' closing was earlier handed to a DeviceControl.
        If Not (e.Cancel) AndAlso _form_tag <> "Controlled_By_DeviceControl" AndAlso Not (Presentation Is Nothing) Then

            If Not (Presentation.DeviceControl Is Nothing) Then
                _form_tag = "Controlled_By_DeviceControl"
                Return

            End If
            ' A True result keeps the form open until the cancelled discover reports completion.
            e.Cancel = DiscoverCancel()

            If e.Cancel Then
                _form_tag = "CloseTopLevelForm"
            End If

        End If


    End Sub


    Private Sub _devices_DiscoverCompleted(ByVal sender As Object, ByVal e As DiscoverCompletedEventArgs) Handles _devices.DiscoverCompleted

        If _form_tag = "CloseTopLevelForm" Then
            ' DiscoverCompleted can arrive off the UI thread, so Close is marshalled through
            ' Invoke.
            Me.Invoke(New System.Threading.ThreadStart(AddressOf _form.Close))
        End If


    End Sub

    Private Sub _form_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles _form.FormClosed
        _form = Nothing
    End Sub

    Private Sub DeviceDiscover_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        _form = Nothing
    End Sub

    Private Function DiscoverCancel()
        Return Presentation.DiscoverCancel
    End Function
    Private Sub DiscoverEx()
        Presentation.DiscoverAsync()

    End Sub

End Class
End Namespace
