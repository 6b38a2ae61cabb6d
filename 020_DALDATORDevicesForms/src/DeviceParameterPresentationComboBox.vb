Namespace DALDATOR.Devices.Forms
    ''' <summary>
    ''' Presentation of one parameter in a list or edit control (combo box, numeric box, text box):
    ''' it tells the control when new data is asked for (PresentingParameterDataPreparing) and when
    ''' the data of the presented parameter arrived (PresentingDataComboBox).
    ''' </summary>
    <DebuggerDisplay("{ToString}")>
    Public Class DeviceParameterPresentationComboBox
        Inherits DeviceParameterPresentation

        ''' <summary>
        ''' While the source object connects, or when there is none, the control stays visible.
        ''' </summary>
        Public Class BlockVisibleFalse
            Public Const IsVisibleTrue As Boolean = True
        End Class

        Public Event PresentingParameterDataPreparing(e As EventArgs)
        Public Event PresentingDataComboBox(e As PresentingDataEventArgs)

        Public Sub New(parent As Control)
            MyBase.New(parent, Nothing, Nothing, API.Parameter.Parameter.ParameterProperty.ItemValu)
        End Sub
        Public Sub New(parent As Control, py As Py, presentedparameter As String)
            MyBase.New(parent, py, presentedparameter, API.Parameter.Parameter.ParameterProperty.ItemValu)
        End Sub

        ''' <summary>
        ''' Writes the value the control took to the presented parameter; the write is queued, so the
        ''' loop of the collection sends it.
        ''' </summary>
        Public Sub Accept(value As String)
            If PresentedSourceObject Is Nothing OrElse String.IsNullOrEmpty(PresentedParameter) Then Exit Sub
            PresentedSourceObject.QueueWriteParameter(PresentedParameter, value)
        End Sub

        ''' <summary>
        ''' A new presented object, parameter or setting asks the source for the parameter's data
        ''' (value list and text); the events of the source's own work ask for nothing.
        ''' </summary>
        Private Sub Me_QueueParameterTaskRequired(e As RaiseEventArgs) Handles Me.QueueParameterTaskRequired
            If e.EventName <> Enums.EventName.UpdatePresentation Then Exit Sub
            RaiseEvent PresentingParameterDataPreparing(EventArgs.Empty)
            If PresentedSourceObject Is Nothing OrElse String.IsNullOrEmpty(PresentedParameter) Then Exit Sub
            PresentedSourceObject.QueuePresentParameter(PresentedParameter)
        End Sub
        Private Sub Me_PresentingData(e As RaiseEventArgs) Handles Me.PresentingData
            RaiseEvent PresentingDataComboBox(DirectCast(e.e, PresentingDataEventArgs))
        End Sub
    End Class
End Namespace
