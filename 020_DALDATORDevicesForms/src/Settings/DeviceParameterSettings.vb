Namespace DALDATOR.Devices.Forms.Settings

    ''' <summary>
    ''' The debugger shows this object through its ToString result.
    ''' </summary>
    <Diagnostics.DebuggerDisplay("{ToString}")>
    <ComponentModel.TypeConverter(GetType(ComponentModel.ExpandableObjectConverter))>
    Public Class DeviceParameterSettings
        Inherits DevicePresentationSettings

#Region "Streaming"

        ''' <summary>
        ''' Load Stream From BIFile
        ''' </summary>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Public Overrides Sub LoadFromStream(e As FileStreamLoadingEventArgs)
            ' When CanStream is False nothing is read, including the base settings.
            If CanStream = False Then Exit Sub
            MyBase.LoadFromStream(e)
            ' Keys are StreamingKey plus a suffix and must match those written in SaveToStream.
            ' The current value is the fallback passed to Load.
            Masked = e.Load(String.Format("{0}_Masked", StreamingKey), Masked)
            DAQ = e.Load(String.Format("{0}_DAQ", StreamingKey), DAQ)
            ' The property is stored by its enum name and read back with Enum.Parse, so renaming
            ' an enum member breaks saved files. Reordering members does not. A stored name that
            ' matches no member throws. The current value's name is passed as the fallback for
            ' Load.
            PresentedParameterProperty = [Enum].Parse(GetType(API.Parameter.Parameter.ParameterProperty), e.Load(String.Format("{0}_PresentedParameterProperty", StreamingKey), PresentedParameterProperty.ToString))
        End Sub

        ''' <summary>
        ''' Save Stream In BIFile
        ''' </summary>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Public Overrides Sub SaveToStream(e As FileStreamSaveEventArgs)
            ' When CanStream is False nothing is written, including the base settings.
            If CanStream = False Then Exit Sub
            MyBase.SaveToStream(e)
            e.Save(String.Format("{0}_Masked", StreamingKey), Masked)
            e.Save(String.Format("{0}_DAQ", StreamingKey), DAQ)
            e.Save(String.Format("{0}_PresentedParameterProperty", StreamingKey), PresentedParameterProperty.ToString)
        End Sub

#End Region

        ''' <summary>
        ''' Fields keep their defaults: Nothing, the enum's zero value and False. No change events
        ''' are raised.
        ''' </summary>
        Public Sub New()

        End Sub

        ''' <summary>
        ''' Creates New Instance of device parameter settings with settings given
        ''' </summary>
        ''' <param name="presentedparameter">The name of presented parameter</param>
        ''' <param name="presentedparameterproperty">The property of presented parameter</param>
        ''' <param name="daq">Specifies if this parameter takes part in DAQ process</param>
        ''' <param name="masked">Specifies the masked state of this parameter</param>
        ''' <param name="showpresentedinfo">Specifies the visibility of information</param>
        ''' <remarks></remarks>
        Public Sub New(presentedparameter As String, presentedparameterproperty As API.Parameter.Parameter.ParameterProperty, daq As Boolean, masked As Boolean, showpresentedinfo As Boolean)
            ' Each assignment goes through the setter, so a change event is raised only for values
            ' that differ from the field defaults. For example, daq = False raises none.
            Me.PresentedParameter = presentedparameter
            Me.PresentedParameterProperty = presentedparameterproperty
            Me.DAQ = daq
            Me.Masked = masked
            Me.ShowPresentedInfo = showpresentedinfo
        End Sub

        Private _presentedparameter As String
        ''' <summary>
        ''' Gets or sets the name of presented parameter
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overridable Property PresentedParameter As String
            Get
                Return _presentedparameter
            End Get
            Set(ByVal value As String)
                ' VB string comparison treats Nothing and "" as equal, so switching between them
                ' raises no event.
                If _presentedparameter <> value Then
                    _presentedparameter = value
                    RaiseSettingChanged(SettingName.ParamPresentedParameter, value, False)
                End If
            End Set
        End Property

        Private _presentedparameterproperty As API.Parameter.Parameter.ParameterProperty
        ''' <summary>
        ''' Gets or sets the propery of presented parameter
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overridable Property PresentedParameterProperty As API.Parameter.Parameter.ParameterProperty
            Get
                Return _presentedparameterproperty
            End Get
            Set(ByVal value As API.Parameter.Parameter.ParameterProperty)
                ' Setting the same value again raises no SettingChanged. This holds for every
                ' setter here.
                If _presentedparameterproperty <> value Then
                    _presentedparameterproperty = value
                    RaiseSettingChanged(SettingName.ParamPresentedParameterProperty, value, False)
                End If
            End Set
        End Property

        Private _daq As Boolean
        ''' <summary>
        ''' Gets or sets the value that specifies if this parameter takes part in DAQ process
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overridable Property DAQ As Boolean
            Get
                Return _daq
            End Get
            Set(ByVal value As Boolean)
                If _daq <> value Then
                    _daq = value
                    RaiseSettingChanged(SettingName.ParamDaq, value, False)
                End If
            End Set
        End Property

        Private _masked As Boolean
        ''' <summary>
        ''' Gets or sets the value that specifies the masked state of this parameter
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overridable Property Masked As Boolean
            Get
                Return _masked
            End Get
            Set(ByVal value As Boolean)
                If _masked <> value Then
                    _masked = value
                    RaiseSettingChanged(SettingName.ParamMasked, value, False)
                End If
            End Set
        End Property

        Private _showpresentedinfo As Boolean
        ''' <summary>
        ''' Gets or sets the value
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overridable Property ShowPresentedInfo As Boolean
            Get
                Return _showpresentedinfo
            End Get
            Set(ByVal value As Boolean)
                If _showpresentedinfo <> value Then
                    _showpresentedinfo = value
                    RaiseSettingChanged(SettingName.ParamShowPresentedInfo, value, False)
                End If
            End Set
        End Property

    End Class

End Namespace
