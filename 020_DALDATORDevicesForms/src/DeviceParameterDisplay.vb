' A composite control that shows one parameter of a presented object through four parameter labels
' plus a source-name label. Setting PresentedObject or PresentedParameter stores the value in the
' base host and then pushes it down to the labels, and protected cache fields stop repeated pushes
' of an unchanged value. Once a DeviceParameterPresentation is assigned, its setting changes are
' copied to the labels. A queued parameter task resyncs the labels before the value label queues
' the read, and colour changes on the value label spread to the other child controls.
Imports System.ComponentModel
Imports DALDATOR.API.Parameter
Imports DALDATOR.API.PeripheralDevice
Imports DALDATOR.Framework.Core

Namespace DALDATOR.Devices.Forms

    ''' <remarks>
    ''' ver 1.2
    '''   Control created in designer it's ok
    '''   Control created at rutime binding ok.
    '''   Control usage in parametergrid ok.
    ''' </remarks>
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1010")> _
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", "CA1726")> _
    Partial Public Class DeviceParameterDisplay
        Inherits DeviceParameterHost

        ''' <summary>
        ''' Creates new control for bindable cararchteristik to py
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
        End Sub


        ''' <summary>
        ''' Creates new control for bindable cararchteristik to py
        ''' </summary>
        ''' <param name="padt">Caracteristick pointer to be bound on control instance</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal padt As ParameterData)
            MyBase.New(padt)
        End Sub


        ''' <summary>
        ''' NOT CREAT NEW INSTANCE OF CONTROL!!!NOT CREAT NEW INSTANCE OF CONTROL!!!NOT CREAT NEW INSTANCE OF CONTROL!!!NOT CREAT NEW INSTANCE OF CONTROL!!!NOT CREAT NEW INSTANCE OF CONTROL!!!
        ''' </summary>
        ''' <param name="py"></param>
        ''' <param name="presentedparameter"></param>
        ''' <remarks> 
        ''' NOT CREAT NEW INSTANCE OF CONTROL!!!NOT CREAT NEW INSTANCE OF CONTROL!!!NOT CREAT NEW INSTANCE OF CONTROL!!!NOT CREAT NEW INSTANCE OF CONTROL!!!NOT CREAT NEW INSTANCE OF CONTROL!!!
        ''' </remarks>
        Public Sub New(ByVal py As Py, ByVal presentedparameter As String)
            MyBase.New(py, presentedparameter)
        End Sub


        ''' <summary>The display's own designer part adds its labels before the host marks them as its children.</summary>
        Protected Overrides Sub ctr()
            Me.InitializeComponent()
            MyBase.ctr()
        End Sub

        Protected Overrides Function CreateContextMenuStrip() As System.Windows.Forms.ContextMenuStrip
            ' The display supplies its own context menu type, built around this instance.
            Return New MenuStrip.DeviceParameterMenuStripContextDisplay(Me)
        End Function


        Public Overrides Property Presentation() As DevicePresentation
            Get
                Return MyBase.Presentation
            End Get
            Set(ByVal value As DevicePresentation)

                MyBase.Presentation = value
                ' Keeps a typed WithEvents reference so that ToolSettingChanged gets handled. A
                ' presentation that is not a DeviceParameterPresentation makes CType throw
                ' InvalidCastException after the base has already stored it. Nothing simply
                ' detaches the handler.
                _presen = CType(value, DeviceParameterPresentation)
            End Set
        End Property


        Friend WithEvents _presen As DeviceParameterPresentation
        Private Sub _presen_ToolSettingChanged(ByVal sender As Object, ByVal e As Settings.DevicePresentationSettingChangedEventArgs) Handles _presen.ToolSettingChanged
            ' Copies only the setting that changed, from this display's Settings to the four
            ' parameter labels; the source-name label is not touched.
            Select Case e.SettingName
                Case DALDATOR.Devices.Forms.Settings.SettingName.ParamDaq
                    Me.lbl_presentedparameter_max.Settings.DAQ = Me.Settings.DAQ
                    Me.lbl_presentedparameter_min.Settings.DAQ = Me.Settings.DAQ
                    Me.lbl_presentedparameter_val.Settings.DAQ = Me.Settings.DAQ
                    Me.lbl_presentedparameter_nam.Settings.DAQ = Me.Settings.DAQ

                Case DALDATOR.Devices.Forms.Settings.SettingName.ParamMasked
                    Me.lbl_presentedparameter_max.Settings.Masked = Me.Settings.Masked
                    Me.lbl_presentedparameter_min.Settings.Masked = Me.Settings.Masked
                    Me.lbl_presentedparameter_val.Settings.Masked = Me.Settings.Masked
                    Me.lbl_presentedparameter_nam.Settings.Masked = Me.Settings.Masked

                Case DALDATOR.Devices.Forms.Settings.SettingName.ParamShowPresentedInfo
                    Me.lbl_presentedparameter_max.Settings.ShowPresentedInfo = Me.Settings.ShowPresentedInfo
                    Me.lbl_presentedparameter_min.Settings.ShowPresentedInfo = Me.Settings.ShowPresentedInfo
                    Me.lbl_presentedparameter_val.Settings.ShowPresentedInfo = Me.Settings.ShowPresentedInfo
                    ' The name label always shows its presented info, whatever the display's own
                    ' ShowPresentedInfo value is.
                    Me.lbl_presentedparameter_nam.Settings.ShowPresentedInfo = True
                Case Else
            End Select

        End Sub


        Public Overrides Property PresentedObject() As Object
            Set(ByVal value As Object)

                ' This is a reference comparison, so assigning the same object again skips both
                ' the base setter and the label resync.
                If MyBase.PresentedObject IsNot value Then
                    MyBase.PresentedObject = value
                    Me.SyncLabelsWithMyPresentedObject()
                End If

            End Set

            Get
                Return MyBase.PresentedObject
            End Get
        End Property

        Public Overrides Property PresentedParameter() As String
            Set(ByVal value As String)
                ' VB string comparison treats Nothing and an empty string as equal, so switching
                ' between those two does nothing.
                If MyBase.PresentedParameter <> value Then
                    MyBase.PresentedParameter = value
                    Me.SyncLabelsWithMyPresentedParameter()
                End If
            End Set

            Get
                Return MyBase.PresentedParameter
            End Get
        End Property

        Protected Overridable Sub SyncLabelsWithMyPresentedObject()
            ' Compares against the cached object rather than the base property, so a direct call,
            ' as from QueueParameterTaskRequired, only pushes when the object differs from what
            ' the labels last received.
            If _pres_objec IsNot Me.PresentedObject Then
                _pres_objec = Me.PresentedObject
                For Each adisp As Control In Me.Controls
                    ' Whenever a new object is presented, every child control is made visible,
                    ' including any that were hidden earlier.
                    adisp.Visible = True
                Next
                Me.lbl_presentedparameter_max.PresentedObject = _pres_objec
                Me.lbl_presentedparameter_min.PresentedObject = _pres_objec
                Me.lbl_presentedparameter_val.PresentedObject = _pres_objec
                Me.lbl_presentedparameter_nam.PresentedObject = _pres_objec
                ' Unlike the parameter sync, this also gives the object to the source-name label.
                Me.lbl_sourceobject_name.PresentedObject = _pres_objec
            End If
        End Sub

        Protected _pres_objec As Object
        Protected _pres_param As String
        Protected Overridable Sub SyncLabelsWithMyPresentedParameter()
            ' Uses the same caching as the object sync, but only the four parameter labels receive
            ' the parameter.
            If _pres_param <> Me.PresentedParameter Then
                _pres_param = Me.PresentedParameter
                Me.lbl_presentedparameter_max.PresentedParameter = _pres_param
                Me.lbl_presentedparameter_min.PresentedParameter = _pres_param
                Me.lbl_presentedparameter_val.PresentedParameter = _pres_param
                Me.lbl_presentedparameter_nam.PresentedParameter = _pres_param
            End If
        End Sub


        Private Sub lbl_presentedparameter_val_BackColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbl_presentedparameter_val.BackColorChanged
            For Each adisp As Control In Me.Controls
                ' Every child except combo boxes takes the value label's background colour; the
                ' value label itself is part of the loop.
                If Not TypeOf adisp Is ComboBox Then adisp.BackColor = Me.lbl_presentedparameter_val.BackColor
            Next
        End Sub

        Private Sub lbl_presentedparameter_val_ForeColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbl_presentedparameter_val.ForeColorChanged
            For Each adisp As Control In Me.Controls
                ' The text colour is spread the same way.
                If Not TypeOf adisp Is ComboBox Then adisp.ForeColor = Me.lbl_presentedparameter_val.ForeColor
            Next

        End Sub

        Private Sub DeviceParameterDisplay_HandleCreated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.HandleCreated

        End Sub


        Private Sub _presentation_QueueParameterTaskRequired(ByVal e As RaiseEventArgs) Handles _presentation.QueueParameterTaskRequired
            ' Both syncs run before the read is queued, parameter first and then object, so the
            ' value label reads with the current pair.
            Me.SyncLabelsWithMyPresentedParameter()
            Me.SyncLabelsWithMyPresentedObject()
            ' The read request goes through the value label's own presentation, passing along the
            ' original event arguments.
            Me.lbl_presentedparameter_val.Presentation.Helper_QueueReadParameterProperty(Me.lbl_presentedparameter_val, e)
        End Sub

        Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
            ' Resets the parameter header's selected number to zero.
            Me.PresentedParameterHeader.SelectedNumber = 0
        End Sub

    End Class

End Namespace
