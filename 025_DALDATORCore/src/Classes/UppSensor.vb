' Declares the parameter objects for switch-point state, source, reference and mode, and for the
' emissivity and transmission values, together with the UPP data classes that build each command
' string and parse each reply. Each parameter class passes a data object to its base constructor
' and reads it back through a typed cast property. An unindexed parameter (index 0) covers a
' device with one switch point on ANALOG1 or KONVBOX hardware. Indexed subclasses for 1 to 8,
' created by the list classes, cover ANALOG8 hardware. A successful mode upload on the same port
' reloads the state and asks the source and reference masks to refresh.
Option Strict Off
Imports System.ComponentModel
Imports DALDATOR.Core.Classes
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.UPP
Imports DALDATOR.Core.EventArgs

Namespace Classes
#Region "Param_Sp1State"

    ''' <summary>
    ''' Read-only switch-point state parameter backed by shData. It reacts to mode uploads so that
    ''' the state shown matches the current mode.
    ''' </summary>
    Public Class DaldatorParam_sh_Sp1State
        Inherits DaldatorParam__commonUpLoad

#Region "New"
        ''' <summary>
        ''' Index 0 selects the unsuffixed "sh" command in shData.
        ''' </summary>
        Public Sub New(ByVal device As DaldatorDevice)
            Me.New(device, 0)
        End Sub
        ''' <summary>
        ''' The same index goes to shData, for the command suffix, and to __nOUTPUT, for the
        ''' mask-enabled lookup, so the two always refer to the same switch point.
        ''' </summary>
        Public Sub New(ByVal device As DaldatorDevice, ByVal nSP1 As Integer)
            MyBase.New(device, New shData(nSP1))
            __nOUTPUT = nSP1
            ParamText = "SP1 /STATE"
        End Sub
#End Region

        ''' <summary>
        ''' Handler for another parameter's upload. It reloads this state only when a mode parameter
        ''' on the same port uploaded successfully and this parameter is supported on the device.
        ''' </summary>
        Protected Overrides Sub OnDeviceParamUploaded(ByVal sender As Object, ByVal e As ParamLoadEventArgs)
            ' Comparing port display texts keeps uploads from other devices, on other ports, from
            ' triggering a reload here.
            If Device.PORT.DisplayText <> e.Param.Device.PORT.DisplayText Then Exit Sub
            ' TemperatureUnit passes this filter but is dropped by the check below, so in effect
            ' only Sp1Mode and the indexed mode parameters lead to a reload.
            If e.Param Is DaldatorDevice.TemperatureUnit _
            OrElse e.Param Is DaldatorDevice.Sp1Mode _
            OrElse TypeOf e.Param Is DaldatorParam_t1sn_Sp1Mode _
            Then
                ' A failed or rejected mode upload leaves the stored state untouched.
                If e.Response.Result <> PortRequestResult.SUCCESS Then
                    Exit Sub
                End If
                ' Unsupported instances, such as indexed ones beyond Sp1Cnt, skip the device round
                ' trip.
                If Not ParamSupported Then Exit Sub
                ' The reload result replaces e.Response, so anything that reads the event
                ' afterwards sees the state load's response rather than the mode upload's.
                If e.Param Is DaldatorDevice.TemperatureUnit Then Exit Sub
                ' sh data destends on sp1 mode
                e.Response = LoadParam()
            End If
        End Sub

        ''' <summary>
        ''' Only device 95 is queried, and it passes False as the second argument. Every other
        ''' device gets the shared not-supported response without any port traffic.
        ''' </summary>
        Protected Overrides Function doLoadParam(ByVal e As ParamLoadData) As PortResponse
            Select Case DeviceID
                Case DeviceIDS.Number_95_IGA_AF_Adjustable_Spot_Flame
                    Return doLoadParam(e, False)
            End Select
            Return Const_PortResponse_notSupported
        End Function
        ''' <summary>
        ''' The state can only be read, so uploads are routed to ThrowNotSupportedException.
        ''' </summary>
        Public Overrides Function doUploadParam(ByVal e As ParamUploadData) As PortResponse
            Return ThrowNotSupportedException(Nothing)

        End Function
        ''' <summary>
        ''' Val then CInt turns a reply or mask value such as "1" into the integer 1. A non-numeric
        ''' text becomes 0.
        ''' </summary>
        Protected Overrides Function GetValueMaskObject(ByVal value As Object) As Object
            Return CInt(Val(value))
        End Function
        ''' <summary>
        ''' The value is cast to ParamSp1State so the enum member name is shown. A value with no
        ''' matching member shows as its number.
        ''' </summary>
        Protected Overrides Function GetValueDisplayText(ByVal value As Object) As String
            Dim x = CType(GetValueMaskObject(value), ParamSp1State)
            Return x.ToString()
        End Function

        ''' <summary>
        ''' A label is used because the state is measured and never edited.
        ''' </summary>
        Protected Overrides Function CreateParamMask() As Control
            Return CreateParamMask_Label()
        End Function

#Region "Properties"

        ''' <summary>
        ''' The unindexed state is supported only on device 95 with sensor number 0, on ANALOG1 or
        ''' KONVBOX hardware that reports exactly one switch point. ANALOG8 hardware falls through
        ''' to False and relies on the indexed subclass.
        ''' </summary>
        Public Overrides ReadOnly Property ParamSupported() As Boolean
            Get
                Select Case DeviceID
                    Case DeviceIDS.Number_95_IGA_AF_Adjustable_Spot_Flame
                        If Sensornumber = 0 Then
                            ' The empty branch makes ANALOG8 take precedence: even if an ANALOG1
                            ' flag were also set, the result stays False.
                            If DaldatorDevice.DeviceHwSate.uppData_sc.HwVariant_ANALOG8 Then
                            ElseIf DaldatorDevice.DeviceHwSate.uppData_sc.HwVariant_ANALOG1 _
                            OrElse DaldatorDevice.DeviceHwSate.uppData_sc.HwVariant = scData.Hardware_Variant.KONVBOX Then
                                ' With Sp1Cnt of 2 or more, this unindexed instance reports
                                ' unsupported.
                                If DaldatorDevice.DeviceHwSate.uppData_sc.Sp1Cnt = 1 Then Return True
                            End If
                        End If
                End Select
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property ParamValueIsReadOnly() As Boolean
            Get
                Return ParamValueIsReadOnly_SP1
            End Get
        End Property
        ''' <summary>
        ''' The mask is enabled according to the default indexer's value for this instance's own
        ''' output index.
        ''' </summary>
        Public Overrides ReadOnly Property ParamMaskEnabled() As Boolean
            Get
                Return Me(__nOUTPUT)
            End Get
        End Property

        Public Overrides ReadOnly Property ParamValueIsMeasurable() As Boolean
            Get
                Return True
            End Get
        End Property
        Public Overrides ReadOnly Property ParamUnit() As String
            Get
                Return ""
            End Get
        End Property
        ''' <summary>
        ''' Fixed display range of -2 to 2 for the measured state value.
        ''' </summary>
        Public Overrides ReadOnly Property ParamRangeF() As Structures.RangeF
            Get
                Return New RangeF(-2, 2)
            End Get
        End Property

        ''' <summary>
        ''' Typed view of the data object passed in the constructor. The cast holds because the
        ''' constructor always supplies an shData.
        ''' </summary>
        Public ReadOnly Property UppData_sh() As shData
            Get
                Return DirectCast(Me.UppData, DALDATOR.Core.UPP.shData)
            End Get
        End Property

        ''' <summary>
        ''' Converts the generic stored value to and from ParamSp1State.
        ''' </summary>
        Public Property SP1_STATE() As ParamSp1State
            Get
                Return CType(Me.ParamValueToObject, ParamSp1State)

            End Get
            Set(ByVal value As ParamSp1State)
                Me.ParamValueToObject = value

            End Set
        End Property

#End Region
    End Class
#End Region
End Namespace

Namespace UPP
#Region "Param_Sp1State"
    ''' <summary>
    ''' Holds one indexed state parameter for each of switch points 1 to 8. Each item decides for
    ''' itself whether it is supported, based on Sp1Cnt.
    ''' </summary>
    Public Class daldatorParam_shsn_Sp1State_List
        Inherits List(Of DaldatorParam_shsn_Sp1State)

        Public Sub New(ByVal device As DaldatorDevice)
            For n As Integer = 1 To 8
                Add(New DaldatorParam_shsn_Sp1State(device, n))
            Next
        End Sub
    End Class
    ''' <summary>
    ''' Indexed state parameter whose command and caption carry the switch-point number.
    ''' </summary>
    Public Class DaldatorParam_shsn_Sp1State
        Inherits DaldatorParam_sh_Sp1State
#Region "New"
        ''' <summary>
        ''' The base constructor already sets __nOUTPUT and a "SP1" caption. Those are reassigned
        ''' here so the caption shows the real index, for example "SP3 /STATE" when nSP is 3.
        ''' </summary>
        Public Sub New(ByVal device As DaldatorDevice, ByVal nSP As Integer)
            MyBase.New(device, nSP)
            __nOUTPUT = nSP
            ParamText = String.Format("SP{0} /STATE", __nOUTPUT)
        End Sub
#End Region
#Region "Properties"

        ''' <summary>
        ''' Supported on device 95 with sensor number 0 and ANALOG8 hardware, when the index is
        ''' within Sp1Cnt. For example, with Sp1Cnt 3, items 1 to 3 are supported and 4 to 8 are
        ''' not.
        ''' </summary>
        Public Overrides ReadOnly Property ParamSupported() As Boolean
            Get
                Select Case DeviceID
                    Case DeviceIDS.Number_95_IGA_AF_Adjustable_Spot_Flame
                        If Sensornumber = 0 Then
                            If DaldatorDevice.DeviceHwSate.uppData_sc.HwVariant_ANALOG8 _
                            AndAlso DaldatorDevice.DeviceHwSate.uppData_sc.Sp1Cnt >= __nOUTPUT Then Return True
                        End If
                End Select
                Return False
            End Get
        End Property
#End Region
    End Class
#End Region

#Region "Param_Sp1Source"
    ''' <summary>
    ''' One-character decimal reply holding the switch-point source selection.
    ''' </summary>
    Public Class ssData
        Inherits uppData_nCharsValue
        ''' <summary>
        ''' Last parsed source. It is overwritten by every doParse call.
        ''' </summary>
        Public Source As SwitchPointSource
        ''' <summary>
        ''' Output index. When it is 0 the command has no suffix.
        ''' </summary>
        Public __nOUT As Integer = 0
        Public Sub New()
            Me.New(0)
        End Sub
        ''' <summary>
        ''' Passes a length of 1 with decimal range coding to the base reply parser.
        ''' </summary>
        Public Sub New(ByVal nOUT As Integer)
            MyBase.New(1, UppRangeCoding.DecRange)
            __nOUT = nOUT
        End Sub
        ''' <summary>
        ''' Val reads the leading number from the reply, for example "1" gives 1, which is stored as
        ''' a SwitchPointSource. Non-numeric text gives 0.
        ''' </summary>
        Protected Friend Overrides Function doParse(ByVal answer As String, ByVal sLength As Integer) As Object
            Source = Val(answer)
            Return Source
        End Function
        ''' <summary>
        ''' Index 2 gives "sss2" and index 0 gives "ss".
        ''' </summary>
        Public Overrides ReadOnly Property CMD() As String
            Get
                If __nOUT > 0 Then
                    Return "sss" & __nOUT
                Else
                    Return "ss"
                End If
            End Get
        End Property

    End Class
#End Region
End Namespace

Namespace Classes
#Region "Param_Sp1Source"
    ''' <summary>
    ''' Switch-point source parameter built on the output-reference base with an ssData object.
    ''' After a mode upload it asks for a mask state refresh instead of reloading.
    ''' </summary>
    Public Class DaldatorParam_ss_Sp1Source
        Inherits DaldatorParam_ax_OUTref
#Region "New"
        Public Sub New(ByVal device As DaldatorDevice)
            Me.New(device, 0)
        End Sub
        ''' <summary>
        ''' Unlike the state and reference classes, this constructor does not assign __nOUTPUT. The
        ''' indexed subclass sets it.
        ''' </summary>
        Public Sub New(ByVal device As DaldatorDevice, ByVal nOUT As Integer)
            MyBase.New(device, New ssData(nOUT))
            ParamText = "SP1 /SOURCE"
        End Sub
#End Region

        ''' <summary>
        ''' Uses the same port, parameter and success filter as the state parameter, but only raises
        ''' a mask-state request and makes no device request.
        ''' </summary>
        Protected Overrides Sub OnDeviceParamUploaded(ByVal sender As Object, ByVal e As ParamLoadEventArgs)
            If Device.PORT.DisplayText <> e.Param.Device.PORT.DisplayText Then Exit Sub
            If e.Param Is DaldatorDevice.TemperatureUnit _
            OrElse e.Param Is DaldatorDevice.Sp1Mode _
            OrElse TypeOf e.Param Is DaldatorParam_t1sn_Sp1Mode _
            Then

                If e.Response.Result <> PortRequestResult.SUCCESS Then
                    Exit Sub
                End If
                If Not ParamSupported Then Exit Sub
                If e.Param Is DaldatorDevice.TemperatureUnit Then Exit Sub
                ' Lets the view re-evaluate ParamMaskEnabled and ParamValueIsReadOnly after the
                ' switch-point mode changes.
                RaisMaskSetSateRequired()
            End If
        End Sub

        ''' <summary>
        ''' Maps the numeric source to a caption: 0 and 1 get their text, and anything else,
        ''' including values that do not parse, falls back to "??".
        ''' </summary>
        Protected Overrides Function GetValueDisplayText(ByVal value As Object) As String
            Dim val = GetValueMaskObject(value)
            If val = 0 Then
                Return "Temperature of reference Sensor"
            ElseIf val = 1 Then
                Return "Ambient temperature of reference Sensor"
            End If
            Return "??"
        End Function


#Region "Properties"

        Public ReadOnly Property uppData_ss() As ssData
            Get
                Return DirectCast(Me.UppData, DALDATOR.Core.UPP.ssData)
            End Get
        End Property
        ''' <summary>
        ''' Converts the generic stored value to and from SwitchPointSource.
        ''' </summary>
        Public Property SP1_SOURCE() As SwitchPointSource
            Get
                Return CType(Me.ParamValueToObject, DALDATOR.Core.Enums.SwitchPointSource)

            End Get
            Set(ByVal value As SwitchPointSource)
                Me.ParamValueToObject = value
            End Set
        End Property

        ''' <summary>
        ''' On device 95 the mask is enabled only when the indexer allows this output and
        ''' DeviceSensors1 lists at least one sensor. Every other device gets a disabled mask.
        ''' </summary>
        Public Overrides ReadOnly Property ParamMaskEnabled() As Boolean
            Get
                Select Case DeviceID
                    Case DeviceIDS.Number_95_IGA_AF_Adjustable_Spot_Flame
                        Return Me(__nOUTPUT) AndAlso DaldatorDevice.DeviceSensors1.SensorCount > 0
                End Select
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property ParamValueIsReadOnly() As Boolean
            Get
                Return ParamValueIsReadOnly_SP1
            End Get
        End Property
        ''' <summary>
        ''' The attributes hide this inherited member from the property grid, designer serialization
        ''' and IntelliSense. The getter just forwards to the base.
        ''' </summary>
        <Browsable(False)> _
        <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
        <EditorBrowsable(EditorBrowsableState.Never)> _
        Public Overrides ReadOnly Property uppData_ax() As DALDATOR.Core.UPP.axData
            Get
                Return MyBase.uppData_ax
            End Get
        End Property

        ''' <summary>
        ''' Hidden in the same way as uppData_ax. Both get and set forward unchanged to the base.
        ''' </summary>
        <Browsable(False)> _
        <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
        <EditorBrowsable(EditorBrowsableState.Never)> _
        Public Overrides Property IOUT_Sensornumber() As Integer
            Get
                Return MyBase.IOUT_Sensornumber
            End Get
            Set(ByVal value As Integer)
                MyBase.IOUT_Sensornumber = value
            End Set
        End Property

#End Region
    End Class
#End Region
End Namespace

Namespace UPP
#Region "Param_Sp1Source"
    ''' <summary>
    ''' Holds one indexed source parameter for each of switch points 1 to 8, built in index order.
    ''' </summary>
    Public Class daldatorParam_sssn_Sp1Source_List
        Inherits List(Of DaldatorParam_sssn_Sp1Source)

        Public Sub New(ByVal device As DaldatorDevice)
            For n As Integer = 1 To 8
                Add(New DaldatorParam_sssn_Sp1Source(device, n))
            Next
        End Sub
    End Class
    ''' <summary>
    ''' Indexed source parameter. Its constructor is the one that sets __nOUTPUT, which
    ''' ParamMaskEnabled and ParamSupported read.
    ''' </summary>
    Public Class DaldatorParam_sssn_Sp1Source
        Inherits DaldatorParam_ss_Sp1Source

#Region "New"
        ''' <summary>
        ''' The index goes both to ssData, for the "sssN" command, and to __nOUTPUT. The caption
        ''' becomes, for example, "SP5 /SOURCE".
        ''' </summary>
        Public Sub New(ByVal device As DaldatorDevice, ByVal nSP1 As Integer)
            MyBase.New(device, nSP1)
            __nOUTPUT = nSP1
            ParamText = String.Format("SP{0} /SOURCE", __nOUTPUT)
        End Sub
#End Region


#Region "Properties"

        ''' <summary>
        ''' Same ANALOG8 rule as the indexed state: supported only when the index does not exceed
        ''' Sp1Cnt.
        ''' </summary>
        Public Overrides ReadOnly Property ParamSupported() As Boolean
            Get
                Select Case DeviceID
                    Case DeviceIDS.Number_95_IGA_AF_Adjustable_Spot_Flame
                        If Sensornumber = 0 Then
                            If DaldatorDevice.DeviceHwSate.uppData_sc.HwVariant_ANALOG8 _
                            AndAlso DaldatorDevice.DeviceHwSate.uppData_sc.Sp1Cnt >= __nOUTPUT Then Return True
                        End If
                End Select
                Return False
            End Get
        End Property
#End Region
    End Class
#End Region
End Namespace

Namespace Classes
#Region "Param_Sp1Ref"
    ''' <summary>
    ''' Switch-point reference parameter built on the output-reference base with an sxData object.
    ''' It behaves like the source parameter but uses a plain integer value.
    ''' </summary>
    Public Class DaldatorParam_sx_Sp1Ref
        Inherits DaldatorParam_ax_OUTref
#Region "New"
        Public Sub New(ByVal device As DaldatorDevice)
            Me.New(device, 0)
        End Sub
        Public Sub New(ByVal device As DaldatorDevice, ByVal nSP1 As Integer)
            ' sxData only changes the command name of axData, so the base class handles its parse
            ' and send logic as it would for an axData.
            MyBase.New(device, New DALDATOR.Core.UPP.sxData(nSP1))
            __nOUTPUT = nSP1
            ParamText = "SP1 /REF"
        End Sub
#End Region

        ''' <summary>
        ''' Identical filter chain to the source parameter. A successful mode upload on this port
        ''' triggers a mask refresh.
        ''' </summary>
        Protected Overrides Sub OnDeviceParamUploaded(ByVal sender As Object, ByVal e As ParamLoadEventArgs)
            If Device.PORT.DisplayText <> e.Param.Device.PORT.DisplayText Then Exit Sub
            If e.Param Is DaldatorDevice.TemperatureUnit _
            OrElse e.Param Is DaldatorDevice.Sp1Mode _
            OrElse TypeOf e.Param Is DaldatorParam_t1sn_Sp1Mode _
            Then

                If e.Response.Result <> PortRequestResult.SUCCESS Then
                    Exit Sub
                End If
                If Not ParamSupported Then Exit Sub
                If e.Param Is DaldatorDevice.TemperatureUnit Then Exit Sub
                RaisMaskSetSateRequired()
            End If
        End Sub


#Region "Properties"

        ''' <summary>
        ''' Returned as axData because sxData derives from it. The cast holds for the object
        ''' supplied in the constructor.
        ''' </summary>
        Public ReadOnly Property uppData_sx() As axData
            Get
                Return DirectCast(Me.UppData, DALDATOR.Core.UPP.axData)
            End Get
        End Property

        ''' <summary>
        ''' CInt converts the generic stored value into the referenced number.
        ''' </summary>
        Public Property SP1_Sensornumber() As Integer
            Get
                Return CInt(Me.ParamValueToObject)

            End Get
            Set(ByVal value As Integer)
                Me.ParamValueToObject = value
            End Set
        End Property
        Public Overrides ReadOnly Property ParamValueIsReadOnly() As Boolean
            Get
                Return ParamValueIsReadOnly_SP1
            End Get
        End Property

        ''' <summary>
        ''' Enabled according to the indexer for this output only. Unlike the source parameter, the
        ''' sensor count is not checked.
        ''' </summary>
        Public Overrides ReadOnly Property ParamMaskEnabled() As Boolean
            Get
                Return Me(__nOUTPUT)
            End Get
        End Property

        ''' <summary>
        ''' Hidden from the designer and editors. It forwards to the base unchanged.
        ''' </summary>
        <Browsable(False)> _
         <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
       <EditorBrowsable(EditorBrowsableState.Never)> _
        Public Overrides ReadOnly Property uppData_ax() As DALDATOR.Core.UPP.axData
            Get
                Return MyBase.uppData_ax
            End Get
        End Property


        ''' <summary>
        ''' Hidden in the same way. Get and set both pass through to the base.
        ''' </summary>
        <Browsable(False)> _
                  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
                           <EditorBrowsable(EditorBrowsableState.Never)> _
        Public Overrides Property IOUT_Sensornumber() As Integer
            Get
                Return MyBase.IOUT_Sensornumber
            End Get
            Set(ByVal value As Integer)
                MyBase.IOUT_Sensornumber = value
            End Set
        End Property

#End Region
    End Class
#End Region
End Namespace

Namespace UPP
#Region "Param_Sp1Ref"
    ''' <summary>
    ''' Holds one indexed reference parameter for each of switch points 1 to 8.
    ''' </summary>
    Public Class daldatorParam_sxsn_Sp1Ref_List
        Inherits List(Of DaldatorParam_sxsn_Sp1Ref)

        Public Sub New(ByVal device As DaldatorDevice)
            For n As Integer = 1 To 8
                Add(New DaldatorParam_sxsn_Sp1Ref(device, n))
            Next
        End Sub
    End Class
    ''' <summary>
    ''' Indexed reference parameter. The caption uses "Ref" in mixed case, unlike the other indexed
    ''' captions.
    ''' </summary>
    Public Class DaldatorParam_sxsn_Sp1Ref
        Inherits DaldatorParam_sx_Sp1Ref

#Region "New"
        Public Sub New(ByVal device As DaldatorDevice, ByVal nSP1 As Integer)
            MyBase.New(device, nSP1)
            __nOUTPUT = nSP1
            ParamText = String.Format("SP{0} /Ref", __nOUTPUT)
        End Sub
#End Region

#Region "Properties"

        ''' <summary>
        ''' Supported only on device 95, sensor number 0, with ANALOG8 hardware and an index within
        ''' Sp1Cnt.
        ''' </summary>
        Public Overrides ReadOnly Property ParamSupported() As Boolean
            Get
                Select Case DeviceID
                    Case DeviceIDS.Number_95_IGA_AF_Adjustable_Spot_Flame
                        If Sensornumber = 0 Then
                            If DaldatorDevice.DeviceHwSate.uppData_sc.HwVariant_ANALOG8 _
                            AndAlso DaldatorDevice.DeviceHwSate.uppData_sc.Sp1Cnt >= __nOUTPUT Then Return True
                        End If
                End Select
                Return False
            End Get
        End Property
#End Region
    End Class
#End Region
End Namespace

Namespace Classes
#Region "Param_Sp1Mode"
    ''' <summary>
    ''' Editable switch-point mode parameter backed by t1Data. Its uploads are what trigger the
    ''' state reload and the source and reference mask refreshes.
    ''' </summary>
    Public Class DaldatorParam_t1_Sp1Mode
        Inherits DaldatorParam__commonUpLoad
#Region "New"
        Public Sub New(ByVal device As DaldatorDevice)
            Me.New(device, 0)
        End Sub
        Public Sub New(ByVal device As DaldatorDevice, ByVal nSP1 As Integer)
            MyBase.New(device, New DALDATOR.Core.UPP.t1Data(nSP1))
            __nOUTPUT = nSP1
            ParamText = "SP1 /Mode"
        End Sub
#End Region

        ''' <summary>
        ''' Only device 95 reaches the base load. Every other device gets the not-supported response
        ''' without any port traffic.
        ''' </summary>
        Protected Overrides Function doLoadParam(ByVal e As ParamLoadData) As PortResponse
            Select Case DeviceID
                Case DeviceIDS.Number_95_IGA_AF_Adjustable_Spot_Flame
                    Return MyBase.doLoadParam(e)
            End Select
            Return Const_PortResponse_notSupported
        End Function

        ''' <summary>
        ''' Uploads are forwarded to the base only for device 95. Any other device is answered with
        ''' the not-supported response.
        ''' </summary>
        Public Overrides Function doUploadParam(ByVal e As ParamUploadData) As PortResponse
            Select Case DeviceID
                Case DeviceIDS.Number_95_IGA_AF_Adjustable_Spot_Flame
                    Return MyBase.doUploadParam(e)
            End Select
            Return Const_PortResponse_notSupported
        End Function

        ''' <summary>
        ''' Returns the Double from Val without rounding, so a text such as "2" becomes 2.0 for the
        ''' mask.
        ''' </summary>
        Protected Overrides Function GetValueMaskObject(ByVal value As Object) As Object
            Return Val(value)
        End Function

        ''' <summary>
        ''' The Double is cast to ParamSp1OpMode, so 1 displays as the ABOVE member name.
        ''' </summary>
        Protected Overrides Function GetValueDisplayText(ByVal value As Object) As String
            Dim val = CType(GetValueMaskObject(value), ParamSp1OpMode)
            Return val.ToString()
        End Function

        ''' <summary>
        ''' A combo box lets the user choose between the mode values.
        ''' </summary>
        Protected Overrides Function CreateParamMask() As Control
            Return CreateParamMask_ComboBox()
        End Function

#Region "Properties"

        ''' <summary>
        ''' Same rule as the unindexed state: device 95, sensor number 0, ANALOG1 or KONVBOX
        ''' hardware, and exactly one switch point. ANALOG8 hardware reports False here.
        ''' </summary>
        Public Overrides ReadOnly Property ParamSupported() As Boolean
            Get

                Select Case DeviceID
                    Case DeviceIDS.Number_95_IGA_AF_Adjustable_Spot_Flame
                        If Sensornumber = 0 Then
                            If DaldatorDevice.DeviceHwSate.uppData_sc.HwVariant_ANALOG8 Then
                            ElseIf DaldatorDevice.DeviceHwSate.uppData_sc.HwVariant_ANALOG1 _
                            OrElse DaldatorDevice.DeviceHwSate.uppData_sc.HwVariant = scData.Hardware_Variant.KONVBOX Then
                                If DaldatorDevice.DeviceHwSate.uppData_sc.Sp1Cnt = 1 Then Return True
                            End If
                        End If
                End Select
                Return False
            End Get
        End Property
        ''' <summary>
        ''' Writable only on device 95. Any other device gets a read-only value.
        ''' </summary>
        Public Overrides ReadOnly Property ParamValueIsReadOnly() As Boolean
            Get
                Select Case DeviceID
                    Case DeviceIDS.Number_95_IGA_AF_Adjustable_Spot_Flame
                        Return False
                End Select
                Return True
            End Get
        End Property
        ''' <summary>
        ''' On device 95 the mask is enabled whenever DeviceSensors1 has at least one sensor. No
        ''' per-output indexer check is made.
        ''' </summary>
        Public Overrides ReadOnly Property ParamMaskEnabled() As Boolean
            Get
                Select Case DeviceID
                    Case DeviceIDS.Number_95_IGA_AF_Adjustable_Spot_Flame
                        Return DaldatorDevice.DeviceSensors1.SensorCount > 0
                End Select
                Return False
            End Get
        End Property
        ''' <summary>
        ''' The mode is a setting, not a measured value, which is unlike the state parameter.
        ''' </summary>
        Public Overrides ReadOnly Property ParamValueIsMeasurable() As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property ParamUnit() As String
            Get
                Return ""
            End Get
        End Property

        Public ReadOnly Property uppData_t1() As DALDATOR.Core.UPP.t1Data
            Get
                Return DirectCast(Me.UppData, DALDATOR.Core.UPP.t1Data)
            End Get
        End Property
        ''' <summary>
        ''' Converts the generic stored value to and from ParamSp1OpMode.
        ''' </summary>
        Public Property SP1_OpMode() As ParamSp1OpMode
            Get
                Return CType(Me.ParamValueToObject, ParamSp1OpMode)

            End Get
            Set(ByVal value As ParamSp1OpMode)
                Me.ParamValueToObject = value

            End Set
        End Property

#End Region
    End Class
#End Region
End Namespace

Namespace UPP
#Region "Param_Sp1Mode"
    ''' <summary>
    ''' Holds one indexed mode parameter for each of switch points 1 to 8. Their uploads match the
    ''' TypeOf test in the other parameters' upload handlers.
    ''' </summary>
    Public Class daldatorParam_t1sn_Sp1Mode_List
        Inherits List(Of DaldatorParam_t1sn_Sp1Mode)
        Public Sub New(ByVal device As DaldatorDevice)
            For n = 1 To 8
                Add(New DaldatorParam_t1sn_Sp1Mode(device, n))
            Next
        End Sub
    End Class
    ''' <summary>
    ''' Indexed mode parameter. Its type is what the state, source and reference handlers recognise.
    ''' </summary>
    Public Class DaldatorParam_t1sn_Sp1Mode
        Inherits DaldatorParam_t1_Sp1Mode
#Region "New"
        ''' <summary>
        ''' The caption becomes, for example, "SP4 /MODE", replacing the "SP1 /Mode" set by the base
        ''' constructor.
        ''' </summary>
        Public Sub New(ByVal device As DaldatorDevice, ByVal nSP1 As Integer)
            MyBase.New(device, nSP1)
            __nOUTPUT = nSP1
            ParamText = String.Format("SP{0} /MODE", __nOUTPUT)
        End Sub
#End Region


        ''' <summary>
        ''' Supported with ANALOG8 hardware when the index is within Sp1Cnt, as for the other
        ''' indexed classes.
        ''' </summary>
        Public Overrides ReadOnly Property ParamSupported() As Boolean
            Get
                Select Case DeviceID
                    Case DeviceIDS.Number_95_IGA_AF_Adjustable_Spot_Flame
                        If Sensornumber = 0 Then
                            If DaldatorDevice.DeviceHwSate.uppData_sc.HwVariant_ANALOG8 _
                            AndAlso DaldatorDevice.DeviceHwSate.uppData_sc.Sp1Cnt >= __nOUTPUT Then Return True
                        End If
                End Select
                Return False
            End Get
        End Property

    End Class

#End Region

#Region "Device Param classes"

    ''' <summary>
    ''' Four-character hexadecimal reply, read as an integer switch-point temperature value.
    ''' </summary>
    Public Class s1Data
        Inherits uppData_nCharsValue

        ''' <summary>
        ''' Last parsed value. It is overwritten on each parse.
        ''' </summary>
        Public SP1_TEMP As Integer
        Public __nSP1 As Integer = 0
        Public Sub New()
            Me.New(0)
        End Sub
        Public Sub New(ByVal nSP1 As Integer)
            ' Length 4 with hex range coding tells the base parser how wide the reply field is.
            MyBase.New(4, UppRangeCoding.HexRange)
            __nSP1 = nSP1

        End Sub
        ''' <summary>
        ''' Prefixing "&amp;H" makes Val read the reply as hex. For example "00FF" gives 255, and
        ''' "0010" gives 16.
        ''' </summary>
        Protected Friend Overrides Function doParse(ByVal answer As String, ByVal sLength As Integer) As Object
            SP1_TEMP = Val(("&H" & answer))
            Return SP1_TEMP
        End Function
        ''' <summary>
        ''' Index 6 gives "s1s6" and index 0 gives "s1".
        ''' </summary>
        Public Overrides ReadOnly Property CMD() As String
            Get
                If __nSP1 > 0 Then
                    Return "s1s" + __nSP1.ToString()
                Else
                    Return "s1"
                End If
            End Get
        End Property
    End Class

#Region "param class"
    ''' <summary>
    ''' One-digit decimal reply holding the switch-point state.
    ''' </summary>
    Public Class shData
        Inherits uppData_nCharsValue

        Public SP1_STATE As ParamSp1State
        Public __nSP1 As Integer = 0


        Public Sub New()
            Me.New(0)
        End Sub
        ''' <summary>
        ''' Stores the index used to build the command suffix.
        ''' </summary>
        Public Sub New(ByVal nSP1 As Integer)
            MyBase.New(1, UppRangeCoding.DecRange)
            __nSP1 = nSP1

        End Sub

        ''' <summary>
        ''' Integer.Parse throws on text that is not an integer, so a malformed reply raises an
        ''' error instead of defaulting. A valid reply such as "1" is stored as ParamSp1State 1.
        ''' </summary>
        Protected Friend Overrides Function doParse(ByVal answer As String, ByVal sLength As Integer) As Object
            SP1_STATE = Integer.Parse(answer)
            Return SP1_STATE
        End Function

        ''' <summary>
        ''' Index 1 gives "shs1" and index 0 gives "sh".
        ''' </summary>
        Public Overrides ReadOnly Property CMD() As String
            Get
                If __nSP1 > 0 Then
                    Return "shs" + __nSP1.ToString()
                Else : Return "sh"
                End If


            End Get
        End Property
    End Class
#End Region


#Region "Param Changed bei auf 12.10.10"
    ''' <summary>
    ''' Reuses the axData parsing and only changes the command name.
    ''' </summary>
    Public Class sxData
        Inherits axData
        Public Sub New()
        End Sub
        Public Sub New(ByVal nOUT As Integer)
            MyBase.New(nOUT)
        End Sub
        ''' <summary>
        ''' Reads the inherited __nOUT: index 7 gives "sxs7" and index 0 gives "sx".
        ''' </summary>
        Public Overrides ReadOnly Property CMD() As String
            Get
                If __nOUT > 0 Then
                    Return "sxs" & __nOUT
                Else
                    Return "sx"
                End If
            End Get
        End Property
    End Class
#End Region

    ''' <summary>
    ''' One-digit decimal reply holding the switch-point operating mode.
    ''' </summary>
    Public Class t1Data
        Inherits uppData_nCharsValue

        Public Sp1OpMode As ParamSp1OpMode
        Public __nSP1 As Integer = 0
        Public Sub New()
            Me.New(0)
        End Sub
        Public Sub New(ByVal nSP1 As Integer)
            MyBase.New(1, UppRangeCoding.DecRange)
            __nSP1 = nSP1

        End Sub
        ''' <summary>
        ''' Only the first character is checked: a reply starting with "0", "1" or "2" maps to OFF,
        ''' ABOVE or UNDER, even if more text follows.
        ''' </summary>
        Protected Friend Overrides Function doParse(ByVal answer As String, ByVal sLength As Integer) As Object
            If answer.StartsWith("0") Then
                Sp1OpMode = ParamSp1OpMode.OFF
            ElseIf answer.StartsWith("1") Then
                Sp1OpMode = ParamSp1OpMode.ABOVE
            ElseIf answer.StartsWith("2") Then
                Sp1OpMode = ParamSp1OpMode.UNDER
            Else
                ' Any other reply is cast numerically. Non-numeric text gives 0.
                Sp1OpMode = CInt(Val(answer))
            End If
            Return Sp1OpMode
        End Function
        ''' <summary>
        ''' Index 2 gives "t1s2" and index 0 gives "t1".
        ''' </summary>
        Public Overrides ReadOnly Property CMD() As String
            Get
                If __nSP1 > 0 Then
                    Return "t1s" + __nSP1.ToString()
                Else
                    Return "t1"
                End If
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Four-digit decimal field holding the emissivity in tenths.
    ''' </summary>
    Public Class emData
        Inherits uppData_nCharsValue

        Public Emisivity As Single
        Public Sub New()
            MyBase.New(4, UppRangeCoding.DecRange)
        End Sub
        ''' <summary>
        ''' The raw reply is divided by 10, so "0095" gives 9.5.
        ''' </summary>
        Protected Friend Overrides Function doParse(ByVal answer As String, ByVal sLength As Integer) As Object
            Emisivity = Val(answer) / 10
            Return Emisivity
        End Function
        Public Overrides ReadOnly Property CMD() As String
            Get
                Return "em"
            End Get
        End Property
        ''' <summary>
        ''' Reverses the parse scaling: 9.5 becomes 95 and is left-padded to "0095".
        ''' </summary>
        Public Overrides Function ToSend(ByVal newValue As Object) As String
            Dim val As Single = 0
            ' With Option Strict Off, newValue is converted to a string implicitly before parsing.
            If Single.TryParse(newValue, val) Then
                val *= 10
                Dim sVal = val.ToString()
                ' Zero padding keeps the field exactly four characters wide for short values.
                While sVal.Length < 4
                    sVal = "0" + sVal
                End While
                Return sVal
            End If
            ' Input that cannot be parsed is passed to the base encoder unscaled.
            Return MyBase.ToSend(newValue)
        End Function
    End Class
    ''' <summary>
    ''' Same four-digit tenths coding as emData, used for the transmission value.
    ''' </summary>
    Public Class etData
        Inherits uppData_nCharsValue

        Public trans As Single
        Public Sub New()
            MyBase.New(4, UppRangeCoding.DecRange)
        End Sub
        ''' <summary>
        ''' The raw reply is divided by 10, so "0800" gives 80.
        ''' </summary>
        Protected Friend Overrides Function doParse(ByVal answer As String, ByVal sLength As Integer) As Object
            trans = Val(answer) / 10
            Return trans
        End Function
        Public Overrides ReadOnly Property CMD() As String
            Get
                Return "et"
            End Get
        End Property
        ''' <summary>
        ''' Multiplies by 10 and pads to four characters, so 80 is sent as "0800". Input that cannot
        ''' be parsed is passed to the base encoder.
        ''' </summary>
        Public Overrides Function ToSend(ByVal newValue As Object) As String
            Dim val As Single = 0
            If Single.TryParse(newValue, val) Then
                val *= 10
                Dim sVal = val.ToString()
                While sVal.Length < 4
                    sVal = "0" + sVal
                End While
                Return sVal
            End If
            Return MyBase.ToSend(newValue)
        End Function


    End Class
    ''' <summary>
    ''' One-digit decimal reply read as an integer.
    ''' </summary>
    Public Class ofData
        Inherits uppData_nCharsValue

        Public OnFaulty As Integer
        Public Sub New()
            MyBase.New(1, UppRangeCoding.DecRange)
        End Sub
        ''' <summary>
        ''' Resetting to 0 first means a reply that does not parse yields 0 and never keeps the
        ''' previous value.
        ''' </summary>
        Protected Friend Overrides Function doParse(ByVal answer As String, ByVal sLength As Integer) As Object
            OnFaulty = 0
            [Integer].TryParse(answer, OnFaulty)

            Return OnFaulty
        End Function
        Public Overrides ReadOnly Property CMD() As String
            Get
                Return "of"
            End Get
        End Property
    End Class

#End Region
End Namespace

Namespace Classes

#Region "Param_em"

    ''' <summary>
    ''' Editable emissivity parameter backed by emData. It stores values in tenths on the device and
    ''' shows them divided by 10.
    ''' </summary>
    Public Class DaldatorParam_em_Emisivity
        Inherits DaldatorParam__commonUpLoad


#Region "New"
        Public Sub New(ByVal device As DaldatorDevice)
            MyBase.New(device, New DALDATOR.Core.UPP.emData)
            ParamText = "Emisivity"
        End Sub

#End Region

        ''' <summary>
        ''' Loads with True as the second argument. On success, the range bounds in RangeUpp are
        ''' divided by 10 so they use the same scale as the value doParse returns. For example,
        ''' bounds of 10 and 1000 become 1 and 100.
        ''' </summary>
        Protected Overrides Function doLoadParam(ByVal e As ParamLoadData) As PortResponse
            Dim resp = doLoadParam(e, True)
            If resp.Result = PortRequestResult.SUCCESS Then
                UppData_em.RangeUpp.RangeF.Min /= 10
                UppData_em.RangeUpp.RangeF.Max /= 10
            End If
            Return resp


        End Function

        Public Overrides Function doUploadParam(ByVal e As ParamUploadData) As PortResponse
            Return MyBase.doUploadParam(e)
        End Function
        ''' <summary>
        ''' Nothing becomes an empty string, which fails TryParse, so the result is 0. Any other
        ''' text that does not parse also gives 0.
        ''' </summary>
        Protected Overrides Function GetValueMaskObject(ByVal value As Object) As Object
            If value Is Nothing Then value = ""
            Dim val As Single = 0
            [Single].TryParse(CStr(value), val)
            Return val
        End Function

        ''' <summary>
        ''' Shows the parsed Single, converted to text implicitly under Option Strict Off.
        ''' </summary>
        Protected Overrides Function GetValueDisplayText(ByVal value As Object) As String
            Return GetValueMaskObject(value)
        End Function
        Protected Overrides Function CreateParamMask() As Control
            ' The text box arguments 1 and True are passed through to the base mask factory.
            Return CreateParamMask_InputTextBoxValue(1, True)
        End Function

#Region "Properties"

        ''' <summary>
        ''' Supported on device 95 only for a sensor number above 0, the opposite of the
        ''' switch-point parameters, which require 0.
        ''' </summary>
        Public Overrides ReadOnly Property ParamSupported() As Boolean
            Get
                Select Case DeviceID
                    Case DeviceIDS.Number_95_IGA_AF_Adjustable_Spot_Flame
                        Return Sensornumber > 0
                End Select
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property ParamValueIsReadOnly() As Boolean
            Get

                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property ParamValueIsMeasurable() As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property ParamUnit() As String
            Get
                Return ""
            End Get
        End Property


        Public ReadOnly Property UppData_em() As DALDATOR.Core.UPP.emData
            Get
                Return DirectCast(Me.UppData, DALDATOR.Core.UPP.emData)
            End Get
        End Property

        ''' <summary>
        ''' Returns the stored value, converted implicitly to Single.
        ''' </summary>
        Public ReadOnly Property Emisivity() As Single
            Get
                Return Me.ParamValueToObject

            End Get
        End Property

#End Region


    End Class
#End Region

#Region "Param_et"


    ''' <summary>
    ''' Editable transmission parameter backed by etData, using the same tenths scaling, range
    ''' handling and mask as the emissivity parameter.
    ''' </summary>
    Public Class DaldatorParam_et_trans
        Inherits DaldatorParam__commonUpLoad


#Region "New"
        Public Sub New(ByVal device As DaldatorDevice)
            MyBase.New(device, New DALDATOR.Core.UPP.etData)
            ParamText = "Trans"

        End Sub

#End Region


        ''' <summary>
        ''' On a successful load, the range bounds are scaled by one tenth, as for emissivity, so a
        ''' 10 to 1000 range becomes 1 to 100.
        ''' </summary>
        Protected Overrides Function doLoadParam(ByVal e As ParamLoadData) As PortResponse
            Dim resp = doLoadParam(e, True)
            If resp.Result = PortRequestResult.SUCCESS Then
                UppData_et.RangeUpp.RangeF.Min /= 10
                UppData_et.RangeUpp.RangeF.Max /= 10
            End If
            Return resp
        End Function
        Public Overrides Function doUploadParam(ByVal e As ParamUploadData) As PortResponse
            Return MyBase.doUploadParam(e)
        End Function
        ''' <summary>
        ''' Nothing or text that does not parse yields 0, so the mask always receives a number.
        ''' </summary>
        Protected Overrides Function GetValueMaskObject(ByVal value As Object) As Object
            If value Is Nothing Then value = ""
            Dim val As Single = 0
            [Single].TryParse(CStr(value), val)
            Return val
        End Function

        Protected Overrides Function GetValueDisplayText(ByVal value As Object) As String
            Return GetValueMaskObject(value)
        End Function
        Protected Overrides Function CreateParamMask() As Control
            Return CreateParamMask_InputTextBoxValue(1, True)
        End Function


#Region "Properties"

        ''' <summary>
        ''' Supported on device 95 only when a sensor number above 0 is set.
        ''' </summary>
        Public Overrides ReadOnly Property ParamSupported() As Boolean
            Get
                Select Case DeviceID
                    Case DeviceIDS.Number_95_IGA_AF_Adjustable_Spot_Flame
                        Return Sensornumber > 0
                End Select
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property ParamValueIsReadOnly() As Boolean
            Get

                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property ParamValueIsMeasurable() As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property ParamUnit() As String
            Get
                Return ""
            End Get
        End Property


        Public ReadOnly Property UppData_et() As DALDATOR.Core.UPP.etData
            Get
                Return DirectCast(Me.UppData, DALDATOR.Core.UPP.etData)
            End Get
        End Property

        ''' <summary>
        ''' Returns the stored transmission value, converted implicitly to Single.
        ''' </summary>
        Public ReadOnly Property Emisivity() As Single
            Get
                Return Me.ParamValueToObject

            End Get
        End Property

#End Region


    End Class


#End Region

End Namespace
