' A composite control that pairs a parameter-name label with an inner DeviceParameterComboBox1 and
' keeps both in step with the control's presented object and parameter. A change to either
' presented value points the inner combo box at the new values and rebuilds the label text and
' tooltip. Alarm-configuration events from the source object refresh only the label and tooltip,
' and add min/max text taken from the event data. UpdatePresentationPart2 moves itself onto the UI
' thread, so it may be called from any thread.
Imports DALDATOR.API.Parameter
Imports DALDATOR.Framework.Core

Namespace DALDATOR.Devices.Forms
<System.ComponentModel.ToolboxItem(False)> _
Public Class DeviceParameterParametrizingComboBoxV1

    Public Sub New()
        MyBase.New()

    End Sub

    Public Sub New(ByVal padt As ParameterData)
        MyBase.New(padt)

    End Sub
    Public Sub New(ByVal py As Py, ByVal presentedparameter As String)
        MyBase.New(py, presentedparameter)

    End Sub

    ''' <summary>
    ''' InitializeComponent must run before LabelParameterName and UpdatePresentation are used,
    ''' because both touch the child controls it creates.
    ''' </summary>
    Protected Overloads Overrides Sub ctr()
        MyBase.ctr()
        InitializeComponent()
        LabelParameterName.BorderStyle = BorderStyle.None
        UpdatePresentation()
    End Sub

    Private Sub DeviceParameterParametrizingComboBoxV1_PresentationSourceObjectRaiseEvent(ByVal sender As Object, e As RaiseEventArgs) Handles Me.PresentationSourceObjectRaiseEvent
        Select Case e.EventName
            Case EventName.Ealarmconfigchanged

                ' Drops alarm-configuration events that do not concern this control's parameter
                ' and property under the masked setting.
                If Helper_eValidForMyPresentedParameter(e, PresentedParameter, PresentedParameterProperty _
                                         , Settings.Masked) = False Then Return

                UpdatePresentationPart2(CType(e.e, PresentingDataEventArgs))

        End Select
    End Sub

    Private Sub Me_PresentedObjectChanged(sender As Object, e As System.EventArgs) _
        Handles Me.PresentedObjectChanged
        UpdatePresentation()
    End Sub

    Private Sub Me_PresentedParameterChanged(sender As Object, e As System.EventArgs) _
        Handles Me.PresentedParameterChanged
        UpdatePresentation()
    End Sub


    Protected Overridable Sub UpdatePresentation()
        DeviceParameterComboBox1.PresentedObject = PresentedObject
        DeviceParameterComboBox1.PresentedParameter = PresentedParameter

        ' Passing Nothing yields a tooltip with name and value only, because min/max text needs
        ' event data.
        UpdatePresentationPart2(Nothing)

    End Sub
    Protected Overridable Sub UpdatePresentationPart2(e As PresentingDataEventArgs)
        If Me.InvokeRequired Then
            ' Re-enters itself on the UI thread through Invoke, which blocks the calling thread
            ' until that call finishes.
            Invoke(New Threading.WaitCallback(AddressOf UpdatePresentationPart2), New Object() {e})
        Else
            ' Without a header, the label is blanked and the tooltip is left as it was.
            If PresentedParameterHeader Is Nothing Then
                LabelParameterName.Text = ""
                Return
            End If

            LabelParameterName.Text = PresentedParameterHeader.FullName

            'name & value tooltip
            Dim pvtext As String = Helper_GetToolTipParameterNameValueText(PresentedParameterHeader)

            'min max tooltip
            If e IsNot Nothing Then
                Dim minmctext As String = Helper_GetToolTipParameterMinMaxText(e)
                ' An empty min/max string adds no extra line. Otherwise the tooltip becomes the
                ' name/value text, a newline, and then the min/max text.
                If minmctext <> "" Then pvtext &= vbNewLine & minmctext
            End If

            ToolTip1.SetToolTip(Me, pvtext)
            ToolTip1.SetToolTip(LabelParameterName, pvtext)
        End If

    End Sub

End Class
End Namespace
