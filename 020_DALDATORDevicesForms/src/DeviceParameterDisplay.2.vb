' Shows one parameter of a presented object through four labels (maximum, minimum, value, name)
' plus a label for the source object's name. Setting PresentedObject or PresentedParameter stores
' the value in the base class and then pushes it to the labels, and _pres_objec and _pres_param
' remember what was last pushed so repeats do nothing. The Presentation setter also keeps a typed
' reference whose setting events copy the DAQ, masking and info flags onto the labels. The value
' label's colours are copied to the other child controls, and a queued parameter task syncs the
' labels before asking for a read.
Namespace DALDATOR.Devices.Forms
Public Class DeviceParameterDisplay

    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        ' Resets the header's selection to zero.
        PresentedParameterHeader.SelectedNumber = 0
    End Sub

#Region "CTR"
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub
    Public Sub New(padt As ParameterData)
        MyBase.New(padt)
        InitializeComponent()
    End Sub
    Public Sub New(py As Py, presentedparameter As String)
        MyBase.New(py, presentedparameter)
        InitializeComponent()
    End Sub

    Protected Overrides Function CreateContextMenuStrip() As System.Windows.Forms.ContextMenuStrip
        ' The context menu is built around this display instance.
        Return New MenuStrip.DeviceParameterMenuStripContextDisplay(Me)
    End Function

    Public Overrides Property Presentation() As Devices.Forms.DevicePresentation
        Get
            Return MyBase.Presentation
        End Get
        Set(value As Devices.Forms.DevicePresentation)
            MyBase.Presentation = value
            ' DirectCast throws if the presentation is not a DeviceParameterPresentation. Because
            ' _presen is WithEvents, assigning it moves the ToolSettingChanged handler to the new
            ' presentation.
            _presen = DirectCast(value, DeviceParameterPresentation)
        End Set
    End Property

    Friend WithEvents _presen As DeviceParameterPresentation
    Private Sub _presen_ToolSettingChanged(ByVal sender As Object, ByVal e As Settings.DevicePresentationSettingChangedEventArgs) Handles _presen.ToolSettingChanged
        ' Each case copies this control's own setting onto the parameter labels. Other setting
        ' names are ignored.
        Select Case e.SettingName
            Case Forms.Settings.SettingName.ParamDaq
                lbl_presentedparameter_max.Settings.DAQ = Settings.DAQ
                lbl_presentedparameter_min.Settings.DAQ = Settings.DAQ
                lbl_presentedparameter_val.Settings.DAQ = Settings.DAQ
                lbl_presentedparameter_nam.Settings.DAQ = Settings.DAQ
            Case Forms.Settings.SettingName.ParamMasked
                lbl_presentedparameter_max.Settings.Masked = Settings.Masked
                lbl_presentedparameter_min.Settings.Masked = Settings.Masked
                lbl_presentedparameter_val.Settings.Masked = Settings.Masked
                lbl_presentedparameter_nam.Settings.Masked = Settings.Masked
            Case Forms.Settings.SettingName.ParamShowPresentedInfo
                lbl_presentedparameter_max.Settings.ShowPresentedInfo = Settings.ShowPresentedInfo
                lbl_presentedparameter_min.Settings.ShowPresentedInfo = Settings.ShowPresentedInfo
                lbl_presentedparameter_val.Settings.ShowPresentedInfo = Settings.ShowPresentedInfo
                lbl_presentedparameter_nam.Settings.ShowPresentedInfo = True ' sonst ist es nicht reihenumbennugbar
        End Select

    End Sub

    Public Overrides Property PresentedObject As Object
        Get
            Return MyBase.PresentedObject
        End Get
        Set(value As Object)
            ' This compares references, so assigning the same instance again does not resync the
            ' labels.
            If PresentedObject Is value Then Exit Property
            MyBase.PresentedObject = value
            SyncLabelsWithMyPresentedObject()
        End Set
    End Property

    Public Overrides Property PresentedParameter As String
        Get
            Return MyBase.PresentedParameter
        End Get
        Set(value As String)
            ' VB string equality treats Nothing and "" as equal, so switching between them does
            ' not resync the labels.
            If PresentedParameter = value Then Exit Property
            MyBase.PresentedParameter = value 'variable speichern 
            SyncLabelsWithMyPresentedParameter()
        End Set
    End Property

    Protected Overridable Sub SyncLabelsWithMyPresentedObject()
        ' This guard is needed because the queue handler calls this method directly, not only
        ' through the property setter.
        If _pres_objec Is PresentedObject Then Exit Sub
        _pres_objec = PresentedObject

        ' Every child is made visible, ComboBoxes included.
        For Each ctr As Control In Controls ' da sie anscheinend beim bei Objecteinfügen unsichtbar werden
            ctr.Visible = True
        Next
        lbl_presentedparameter_max.PresentedObject = _pres_objec
        lbl_presentedparameter_min.PresentedObject = _pres_objec
        lbl_presentedparameter_val.PresentedObject = _pres_objec
        lbl_presentedparameter_nam.PresentedObject = _pres_objec
        ' The source-name label receives only the object, never the parameter.
        lbl_sourceobject_name.PresentedObject = _pres_objec
    End Sub

    Protected Overridable Sub SyncLabelsWithMyPresentedParameter()
        If _pres_param = PresentedParameter Then Exit Sub

        _pres_param = PresentedParameter
        lbl_presentedparameter_max.PresentedParameter = _pres_param
        lbl_presentedparameter_min.PresentedParameter = _pres_param
        lbl_presentedparameter_val.PresentedParameter = _pres_param
        lbl_presentedparameter_nam.PresentedParameter = _pres_param
    End Sub


    Private Sub lbl_presentedparameter_val_BackColorChanged(sender As Object, e As EventArgs) Handles lbl_presentedparameter_val.BackColorChanged
        Dim myParameterDisplayCtrl As Control
        For Each myParameterDisplayCtrl In Controls
            ' ComboBoxes keep their own colours. The value label is also assigned its own colour,
            ' which leaves it unchanged.
            If TypeOf myParameterDisplayCtrl Is ComboBox Then
                Continue For
            Else
                myParameterDisplayCtrl.BackColor = lbl_presentedparameter_val.BackColor
            End If
        Next
    End Sub

    Private Sub lbl_presentedparameter_val_ForeColorChanged(sender As Object, e As EventArgs) Handles lbl_presentedparameter_val.ForeColorChanged
        Dim myParameterDisplayCtrl As Control
        For Each myParameterDisplayCtrl In Controls
            If TypeOf myParameterDisplayCtrl Is ComboBox Then
                Continue For
            Else
                myParameterDisplayCtrl.ForeColor = lbl_presentedparameter_val.ForeColor
            End If
        Next
    End Sub

    Private Sub DeviceParameterDisplay_HandleCreated(sender As Object, e As EventArgs) Handles Me.HandleCreated

    End Sub

    Private Sub _presentation_QueueParameterTaskRequired(e As RaiseEventArgs) Handles _presentation.QueueParameterTaskRequired
        ' Both syncs run first so that the queued read targets the current parameter and object.
        SyncLabelsWithMyPresentedParameter()
        SyncLabelsWithMyPresentedObject()
        lbl_presentedparameter_val.Presentation.Helper_QueueReadParameterProperty(lbl_presentedparameter_val, e)
    End Sub
#End Region

End Class
End Namespace
