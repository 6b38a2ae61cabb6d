' Hosts an inner DeviceParameterComboBox1 beside a name label and keeps both in step with the
' presented object and parameter. Construction, and any change to the object or parameter, run
' UpdatePresentation. That method forwards both to the combo box and then refreshes the label and
' tooltip without range data. A ParameterHeader event from the source object that matches this
' control refreshes them again with the event's data, which can add min/max text to the tooltip.
Imports DALDATOR.API.Parameter

Namespace DALDATOR.Devices.Forms
<System.ComponentModel.ToolboxItem(False)> _
Public Class DeviceParameterParametrizingComboBoxV1
    Inherits DeviceParameterHost

    Sub New()
        MyBase.New()
    End Sub

    Sub New(ByVal padt As ParameterData)
        MyBase.New(padt)


    End Sub

    Public Sub New(ByVal py As Py, ByVal presentedparameter As String)

        MyBase.New(py, presentedparameter)

    End Sub
    Protected Overrides Sub ctr()

        MyBase.ctr()

        InitializeComponent()


        Me.LabelParameterName.BorderStyle = Windows.Forms.BorderStyle.None
        ' Runs after InitializeComponent so the label and combo box exist before the first
        ' refresh.
        Me.UpdatePresentation()
    End Sub


    Private Sub DeviceParameterParametrizingComboBoxV1_PresentationSourceObjectRaiseEvent(ByVal sender As Object, _
                                                                                        ByVal e As DALDATOR.Devices.RaiseEventArgs) Handles Me.PresentationSourceObjectRaiseEvent
        Select Case e.EventName
            Case Enums.EventName.ParameterHeader
                ' Only events the helper accepts for this control's parameter, property and mask
                ' setting update the display; all others are ignored.
                If Presentation.Helper_eValidForMyPresentedParameter(e, Me.PresentedParameter, Me.PresentedParameterProperty, Me.Settings.Masked) Then
                    Me.UpdatePresentationPart2(e.e)
                End If
        End Select

    End Sub

    Private Sub Me_PresentedObjectChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.PresentedObjectChanged
        Me.UpdatePresentation()
    End Sub

    Private Sub Me_PresentedParameterChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.PresentedParameterChanged
        Me.UpdatePresentation()
    End Sub


    Protected Overridable Sub UpdatePresentation()

        Me.DeviceParameterComboBox1.PresentedObject = Me.PresentedObject
        Me.DeviceParameterComboBox1.PresentedParameter = Me.PresentedParameter

        Me.UpdatePresentationPart2(Nothing)
    End Sub

    Protected Overridable Sub UpdatePresentationPart2(ByVal e As PresentingDataEventArgs)
        ' Events can arrive off the UI thread. The method then re-runs itself synchronously on the
        ' control's thread through a WaitCallback delegate, and this call returns.
        If Me.InvokeRequired Then Me.Invoke(New Threading.WaitCallback(AddressOf UpdatePresentationPart2), e) : Return

        ' With no header, the name is cleared and the tooltips keep whatever text they had before.
        If Me.PresentedParameterHeader Is Nothing Then Me.LabelParameterName.Text = "" : Return
        Me.LabelParameterName.Text = Me.PresentedParameterHeader.FullName
        Dim sToolTip As String = Presentation.Helper_GetToolTipParameterNameValueText(Me.PresentedParameterHeader)

        ' Only header events pass e, so min/max text is added only then. A later
        ' UpdatePresentation call passes Nothing and resets the tooltip to name and value alone.
        If e IsNot Nothing Then

            Dim sToolTip2 As String = Presentation.Helper_GetToolTipParameterMinMaxText(e)
            If sToolTip2 <> "" Then
                sToolTip &= vbCrLf & sToolTip2
            End If

        End If

        ' The same text is set on the control and on the label, so hovering over either shows it.
        Me.ToolTip1.SetToolTip(Me, sToolTip)
        Me.ToolTip1.SetToolTip(Me.LabelParameterName, sToolTip)

    End Sub
End Class
End Namespace
