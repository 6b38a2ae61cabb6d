' Defines the parameter objects for a Series600 sensor device, in four kinds. Calibration and
' reset commands appear as buttons and reach the device only when ParamValue is set. Raw signal
' readouts appear as labels and are filled by measuring. IX and FR register fields are edited
' through combo boxes, and after a successful upload each copies its UPP's n into every sibling of
' its group on the device. A computed fADC value in Hz is derived locally from the AF, SF, CHOPEN
' and RAVG2 values held by the FR parameters, with no port exchange. Every class reaches sibling
' parameters by casting Device to Series600SensorDevice.
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Classes.LanguageEx
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.Classes
Imports DALDATOR.Core.MeasureValueConverter


Namespace Classes

#Region "FCParam"
    ''' <summary>
    ''' Full-calibration command. It reuses the send-on-set behaviour of Series600Sensor_OCParam
    ''' with its own UPP and button caption. The "--&gt;" caption is the idle text, which display_Ok
    ''' or display_No later replaces with "Success" or "FAILED".
    ''' </summary>
    Public Class Series600Sensor_FCParam
        Inherits Series600Sensor_OCParam

        Public Sub New(ByVal device As DaldatorDevice)
            MyBase.New(device, New UPP.Series600Sensor_FCUpp)
            ParamText = "-->"
        End Sub

        Protected Overrides Function CreateParamMask() As System.Windows.Forms.Control
            Return CreateParamMask_Button("Full Calibration", ContentAlignment.MiddleCenter)
        End Function

    End Class
#End Region

#Region "GCParam"

    ''' <summary>
    ''' Gain-calibration command. It works exactly like the full-calibration command, with
    ''' Series600Sensor_GCUpp as the UPP and its own button caption.
    ''' </summary>
    Public Class Series600Sensor_GCParam
        Inherits Series600Sensor_OCParam

        Public Sub New(ByVal device As DaldatorDevice)
            MyBase.New(device, New UPP.Series600Sensor_GCUpp)
            ParamText = "-->"
        End Sub

        Protected Overrides Function CreateParamMask() As System.Windows.Forms.Control
            Return CreateParamMask_Button("GAIN Calibration", ContentAlignment.MiddleCenter)
        End Function
    End Class
#End Region

#Region "OCParam"

    ''' <summary>
    ''' Base for the command-style parameters, whose value is read-only and not measurable. The
    ''' command goes to the port only while _bLoad is True, and only the ParamValue setter sets it.
    ''' An ordinary panel load therefore does not fire a calibration.
    ''' </summary>
    Public Class Series600Sensor_OCParam
        Inherits DaldatorParam__commonUpLoad

        Public Sub New(ByVal device As DaldatorDevice)
            MyBase.New(device, New UPP.Series600Sensor_OCUpp)
            ParamText = "-->"
        End Sub
        ''' <summary>
        ''' Lets FC, GC, ZC and re substitute their own UPP while keeping the command behaviour.
        ''' This overload leaves ParamText as it is, so each subclass sets its own caption.
        ''' </summary>
        Public Sub New(ByVal device As DaldatorDevice, ByVal upp As UPP.UppData)
            MyBase.New(device, upp)
        End Sub

        ''' <summary>
        ''' True only while the ParamValue setter's LoadParam call runs. doLoadParam reads it to
        ''' tell a deliberate command from a routine load.
        ''' </summary>
        Friend _bLoad As Boolean

        Public Overrides Property ParamValue() As Object
            Get
                Return MyBase.ParamValue
            End Get
            Set(ByVal value As Object)
                ' The assigned value is ignored. The act of setting ParamValue, such as a button
                ' press, is what triggers the exchange.
                Dim r As PortResponse
                Try
                    ' The flag must be set before LoadParam so that doLoadParam forwards to the
                    ' base. Finally clears it even if LoadParam throws, and the exception then
                    ' propagates without any result being shown.
                    _bLoad = True
                    r = LoadParam()
                Finally
                    _bLoad = False
                End Try

                ' Any result other than FAILED is shown as success. Invoke runs the label update
                ' on the thread that owns the mask control and waits until it has finished.
                If r.Result = PortRequestResult.FAILED Then
                    ParamMask.Invoke(New System.Threading.ThreadStart(AddressOf display_No))
                Else
                    ParamMask.Invoke(New System.Threading.ThreadStart(AddressOf display_Ok))
                End If

            End Set
        End Property

        Private Sub display_Ok()
            ' Assumes ParamMask is a DaldatorParamMaskContainer; any other mask type makes the
            ' cast throw.
            With CType(ParamMask, DaldatorParamMaskContainer)

                .Label_paramText.ForeColor = Color.Green
                Me.ParamText = "Success"
            End With
        End Sub
        ''' <summary>
        ''' Counterpart of display_Ok: red text and "FAILED", drawn on the mask's thread through the
        ''' Invoke in the ParamValue setter.
        ''' </summary>
        Private Sub display_No()
            With CType(Me.ParamMask, DaldatorParamMaskContainer)
                .Label_paramText.ForeColor = Color.Red
                Me.ParamText = "FAILED"
            End With
        End Sub

        ''' <summary>
        ''' Without the flag, it stores an empty loaded value and reports SUCCESS without contacting
        ''' the port, so a bulk reload passes harmlessly over command parameters. With the flag set,
        ''' the base class performs the real request.
        ''' </summary>
        Protected Overrides Function doLoadParam(ByVal e As ParamLoadData) As PortResponse

            If _bLoad = False Then
                e.SetLoadedParam(String.Empty)
                Return New PortResponse("", PortRequestResult.SUCCESS)
            End If

            Return MyBase.doLoadParam(e)

        End Function
        Public Overrides Function doUploadParam(ByVal e As ParamUploadData) As PortResponse

            Return MyBase.doUploadParam(e)
        End Function
        Protected Overrides Function GetValueMaskObject(ByVal value As Object) As Object
            Return value
        End Function

        Protected Overrides Function GetValueDisplayText(ByVal value As Object) As String
            Return CStr(value)
        End Function
        Protected Overrides Function CreateParamMask() As System.Windows.Forms.Control
            Return CreateParamMask_Button("Offset Calibration", ContentAlignment.MiddleCenter)
        End Function
        Public Overrides Sub Measure(ByVal e As EventArgs.ParamMeasureEventArgs)
            MyBase.Measure(e)
        End Sub

        Public Overrides ReadOnly Property ParamSupported() As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property ParamValueIsReadOnly() As Boolean
            Get
                Return True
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

        Public Overrides ReadOnly Property ParamRangeF() As Structures.RangeF
            Get
                Return New Structures.RangeF(0, 0)
            End Get
        End Property

        ''' <summary>
        ''' Always reports False whatever was assigned, while the setter still hands the value to
        ''' the base class so its state is kept.
        ''' </summary>
        Public Overrides Property LoadRequired() As Boolean
            Get
                Return False
            End Get
            Set(ByVal value As Boolean)
                MyBase.LoadRequired = value
            End Set
        End Property

        Public ReadOnly Property UppData_R0() As UPP.Series600Sensor_R0Upp
            Get
                Return CType(UppData, UPP.Series600Sensor_R0Upp)
            End Get
        End Property

        ''' <summary>
        ''' Follows the same selection as Series600Sensor_R0Param.RawValue0, reading through
        ''' UppData_R0 when ADC0CODE is 0.
        ''' </summary>
        Public Property RawValue0 As Int64
            Get
                If Me.Series600SensorDevice.C0Param__ADC0CODE IsNot Nothing AndAlso Me.Series600SensorDevice.C0Param__ADC0CODE.ADC0CODE = 0 Then
                    Return UppData_R0.RawValue2erCompl
                Else
                    Return CType(Me.ParamValueToObject, Int64)
                End If
            End Get
            Set(ByVal value As Int64)
                Me.ParamValueToObject = value
            End Set
        End Property
        ''' <summary>
        ''' A direct cast, so a Device that is not a Series600SensorDevice raises
        ''' InvalidCastException here.
        ''' </summary>
        Public ReadOnly Property Series600SensorDevice() As Series600SensorDevice
            Get
                Return CType(Me.Device, Series600SensorDevice)
            End Get
        End Property
    End Class
#End Region

#Region "R0Param"

    ''' <summary>
    ''' Read-only raw measurement shown in a label. Unlike the command parameters it is measurable,
    ''' and the measured answer is converted by Measure__Answer2MeasuredValue_OnSuccess.
    ''' </summary>
    Public Class Series600Sensor_R0Param
        Inherits DaldatorParam__commonUpLoad

        Public Sub New(ByVal device As DaldatorDevice)
            MyBase.New(device, New UPP.Series600Sensor_R0Upp)
            ParamText = "Raw Signal 0"
        End Sub
        ''' <summary>
        ''' Used by Series600Sensor_R1Param to plug in its own UPP, while the caption is set by the
        ''' caller.
        ''' </summary>
        Public Sub New(ByVal device As DaldatorDevice, ByVal upp As UPP.UppData)
            MyBase.New(device, upp)
        End Sub

        Protected Overrides Function doLoadParam(ByVal e As ParamLoadData) As PortResponse
            Return MyBase.doLoadParam(e)
        End Function
        Public Overrides Function doUploadParam(ByVal e As ParamUploadData) As PortResponse
            Return MyBase.doUploadParam(e)
        End Function
        Protected Overrides Function GetValueMaskObject(ByVal value As Object) As Object
            Return value
        End Function

        Protected Overrides Function GetValueDisplayText(ByVal value As Object) As String
            Return CStr(value)
        End Function
        Protected Overrides Function CreateParamMask() As System.Windows.Forms.Control
            Return CreateParamMask_Label
        End Function
        Public Overrides Sub Measure(ByVal e As EventArgs.ParamMeasureEventArgs)
            MyBase.Measure(e)
        End Sub
        ''' <summary>
        ''' If TryParse fails, MeasuredValue keeps whatever it held on entry and that value is
        ''' returned. On success, a CurValue of 123456 becomes 123456.0.
        ''' </summary>
        Protected Overrides Function Measure__Answer2MeasuredValue_OnSuccess(ByVal e As EventArgs.ParamMeasureEventArgs) As Single
            ' The hex answer is parsed as the load parses it.
            If UppData.TryParse(e.PortResponse.Answer) Then e.MeasuredValue = CSng(UppData.CurValue)
            Return e.MeasuredValue
        End Function

        Public Overrides ReadOnly Property ParamSupported() As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property ParamValueIsReadOnly() As Boolean
            Get
                Return True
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
        ''' Every integer up to 1500000 is below 2^24 (16777216), so values in this range convert
        ''' exactly to the Single used for MeasuredValue.
        ''' </summary>
        Public Overrides ReadOnly Property ParamRangeF() As Structures.RangeF
            Get
                Return New Structures.RangeF(0, 1500000)
            End Get
        End Property

        ''' <summary>
        ''' A direct cast that requires UppData to be a Series600Sensor_R0Upp or a derived type, and
        ''' throws InvalidCastException otherwise.
        ''' </summary>
        Public ReadOnly Property UppData_R0() As UPP.Series600Sensor_R0Upp
            Get
                Return CType(UppData, UPP.Series600Sensor_R0Upp)
            End Get
        End Property

        ''' <summary>
        ''' If the device exposes C0Param__ADC0CODE and its ADC0CODE is 0, the value comes from
        ''' RawValue2erCompl of the R0 UPP. Otherwise, including when that parameter is Nothing, it
        ''' is the stored parameter value cast to Int64. Setting always writes the stored value,
        ''' whatever the ADC0CODE.
        ''' </summary>
        Public Property RawValue0 As Int64
            Get
                If Me.Series600SensorDevice.C0Param__ADC0CODE IsNot Nothing AndAlso Me.Series600SensorDevice.C0Param__ADC0CODE.ADC0CODE = 0 Then
                    Return UppData_R0.RawValue2erCompl
                Else
                    Return CType(Me.ParamValueToObject, Int64)
                End If
            End Get
            Set(ByVal value As Int64)
                Me.ParamValueToObject = value
            End Set
        End Property
        Public ReadOnly Property Series600SensorDevice() As Series600SensorDevice
            Get
                Return CType(Me.Device, Series600SensorDevice)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Second raw channel. It inherits the label mask, the answer parsing and the 0..1500000 range
    ''' from Series600Sensor_R0Param, changing only the UPP and caption.
    ''' </summary>
    Public Class Series600Sensor_R1Param
        Inherits Series600Sensor_R0Param

        Public Sub New(ByVal device As DaldatorDevice)
            MyBase.New(device, New UPP.Series600Sensor_R1Upp)
            ParamText = "Raw Signal 1"
        End Sub

        Public ReadOnly Property UppData_R1() As UPP.Series600Sensor_R1Upp
            Get
                Return CType(UppData, UPP.Series600Sensor_R1Upp)
            End Get
        End Property

        ''' <summary>
        ''' CUInt raises OverflowException when the stored value is negative or above
        ''' UInteger.MaxValue.
        ''' </summary>
        Public Property RawValue1 As UInteger
            Get
                Return CUInt(Me.ParamValueToObject)
            End Get
            Set(ByVal value As UInteger)
                Me.ParamValueToObject = value
            End Set
        End Property
    End Class
#End Region

#Region "reParam"

    ''' <summary>
    ''' Reset command, sent through the same flag-guarded path as the calibration commands.
    ''' </summary>
    Public Class Series600Sensor_reParam
        Inherits Series600Sensor_OCParam

        Public Sub New(ByVal device As DaldatorDevice)
            MyBase.New(device, New UPP.Series600Sensor_reUpp)
            ParamText = "-->"
        End Sub

        Protected Overrides Function CreateParamMask() As System.Windows.Forms.Control
            Return CreateParamMask_Button("Reset", System.Drawing.ContentAlignment.MiddleCenter)
        End Function

        ''' <summary>
        ''' A full panel reload with LoadParameters(True) follows only a successful reset, so every
        ''' parameter is read again. A failed reset leaves the panel untouched and just returns the
        ''' result for display.
        ''' </summary>
        Protected Overrides Function doLoadParam(ByVal e As ParamLoadData) As Structures.PortResponse
            Dim r = MyBase.doLoadParam(e)
            If (r.Result = Enums.PortRequestResult.SUCCESS) Then
                Me.Device.ParamPanel.LoadParameters(True)
            End If
            Return r
        End Function
        
    End Class
#End Region

#Region "ZCParam"
    ''' <summary>
    ''' Zero-calibration command. It follows the shared send-on-set path with Series600Sensor_ZCUpp
    ''' and its own button caption.
    ''' </summary>
    Public Class Series600Sensor_ZCParam
        Inherits Series600Sensor_OCParam

        Public Sub New(ByVal device As DaldatorDevice)
            MyBase.New(device, New UPP.Series600Sensor_ZCUpp)
            ParamText = "-->"
        End Sub

        Protected Overrides Function CreateParamMask() As System.Windows.Forms.Control
            Return CreateParamMask_Button("Zero Calibration", ContentAlignment.MiddleCenter)
        End Function
    End Class
#End Region

#Region "IXParam"
    ''' <summary>
    ''' Shared base for the IX fields, which are editable through a combo box and not measurable.
    ''' Their UPPs each carry an n that doUploadParam keeps equal across the three siblings.
    ''' </summary>
    Public MustInherit Class IXParam_core
        Inherits DaldatorParam__commonUpLoad

        Public Sub New(ByVal device As DaldatorDevice, ByVal upp As UPP.UppData)
            MyBase.New(device, upp)
        End Sub

        Protected Overrides Function doLoadParam(ByVal e As ParamLoadData) As PortResponse
            Return MyBase.doLoadParam(e)
        End Function

        ''' <summary>
        ''' After a successful upload, the n of this UPP is copied into the UPPs of the three IX
        ''' parameters on the device, so all three hold the value just written. A failed upload
        ''' copies nothing.
        ''' </summary>
        Public Overrides Function doUploadParam(ByVal e As ParamUploadData) As PortResponse

            Dim r = MyBase.doUploadParam(e)
            If r.Result = Enums.PortRequestResult.SUCCESS Then

                With CType(Me.Device, Series600SensorDevice)
                    Dim n = Me.UppData_IX.n
                    .IXParam__IEX_IOUT.UppData_IX.n = n
                    .IXParam__IEXC0_EN.UppData_IX.n = n
                    .IXParam__IEXC1_EN.UppData_IX.n = n
                End With
            End If
            Return r
        End Function

        Protected Overrides Function GetValueMaskObject(ByVal value As Object) As Object
            Return value
        End Function

        Protected Overrides Function GetValueDisplayText(ByVal value As Object) As String
            Return CStr(value)
        End Function

        Protected Overrides Function CreateParamMask() As System.Windows.Forms.Control
            Return CreateParamMask_ComboBox

        End Function
        Public Overrides ReadOnly Property ParamSupported() As Boolean
            Get
                Return True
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
        Public ReadOnly Property UppData_IX() As UPP.IXUpp_core
            Get
                Return CType(UppData, UPP.IXUpp_core)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Output-current selector with six codes, each shown as a current.
    ''' </summary>
    Public Class IXParam__IOUT
        Inherits IXParam_core

        Public Sub New(ByVal device As DaldatorDevice)
            MyBase.New(device, New UPP.Series600Sensor_IXUpp__IEX_IOUT)
            ParamText = "OUT"
        End Sub
        Public Sub New(ByVal device As DaldatorDevice, ByVal upp As UPP.UppData)
            MyBase.New(device, upp)
        End Sub

        ''' <summary>
        ''' Val reads the leading number from the value's text and CInt rounds it, so "3" or 3.0
        ''' both give 3, shown as "600 µA". Codes 0 to 5 step by 200 µA, with 5 shown as "1 mA", and
        ''' any other code shows "??".
        ''' </summary>
        Protected Overrides Function GetValueDisplayText(ByVal value As Object) As String
            Select Case CInt(Val(value))

                Case 0 : Return "0 µA"
                Case 1 : Return "200 µA"
                Case 2 : Return "400 µA"
                Case 3 : Return "600 µA"
                Case 4 : Return "800 µA"
                Case 5 : Return "1 mA"
                Case Else
                    Return "??"
            End Select
        End Function
        Public Property IECC1_EN() As Boolean
            Get
                Return CBool(Me.ParamValueToObject)
            End Get
            Set(ByVal value As Boolean)
                Me.ParamValueToObject = value
            End Set
        End Property
        ''' <summary>
        ''' The range 0..5 matches exactly the codes that GetValueDisplayText names.
        ''' </summary>
        Public Overrides ReadOnly Property ParamRangeF() As RangeF
            Get
                Return New RangeF(0, 5)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Enable switch with a range of 0..1, shown as ON or OFF.
    ''' </summary>
    Public Class IXParam__IEXC1_EN
        Inherits IXParam_core

        Public Sub New(ByVal device As DaldatorDevice)
            MyBase.New(device, New UPP.IXUpp__IEXC1_EN)
            ParamText = "IECC1_EN"
        End Sub
        Public Sub New(ByVal device As DaldatorDevice, ByVal upp As UPP.UppData)
            MyBase.New(device, upp)
        End Sub
        ''' <summary>
        ''' Any nonzero number reads as ON, so Val("1") gives 1 and "ON". A value of 0, or text with
        ''' no leading number (for which Val returns 0), gives "OFF".
        ''' </summary>
        Protected Overrides Function GetValueDisplayText(ByVal value As Object) As String
            If CInt(Val(value)) <> 0 Then Return "ON"
            Return "OFF"
        End Function
        Public Property IECC1_EN() As Boolean
            Get
                Return CBool(Me.ParamValueToObject)
            End Get
            Set(ByVal value As Boolean)
                Me.ParamValueToObject = value
            End Set
        End Property
        Public Overrides ReadOnly Property ParamRangeF() As RangeF
            Get
                Return New RangeF(0, 1)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Sibling enable switch. It inherits the ON/OFF display and the 0..1 range, changing only the
    ''' UPP and caption.
    ''' </summary>
    Public Class Series600Sensor_IXParam__IEXC0_EN
        Inherits IXParam__IEXC1_EN
        Public Sub New(ByVal device As DaldatorDevice)
            MyBase.New(device, New UPP.IXUpp__IEXC0_EN)
            ParamText = "IECC0_EN"
        End Sub
        Public Property IECC0_EN() As Boolean
            Get
                Return CBool(Me.ParamValueToObject)
            End Get
            Set(ByVal value As Boolean)
                Me.ParamValueToObject = value
            End Set
        End Property

    End Class
#End Region

#Region "FRParam"
    ''' <summary>
    ''' Shared base for the FR fields, using the same combo-box editing and n-sharing pattern as
    ''' IXParam_core, but across five siblings.
    ''' </summary>
    Public MustInherit Class FRParam_core
        Inherits DaldatorParam__commonUpLoad

        Public Sub New(ByVal device As DaldatorDevice, ByVal upp As UPP.UppData)
            MyBase.New(device, upp)
        End Sub

        Protected Overrides Function doLoadParam(ByVal e As ParamLoadData) As PortResponse
            Return MyBase.doLoadParam(e)
        End Function

        ''' <summary>
        ''' After a successful upload, n is copied into the AF, CHOPEN, NOTCH2, RAVG2 and SF
        ''' parameters of the device, so all five carry the same value. On failure, their UPPs are
        ''' left as they were.
        ''' </summary>
        Public Overrides Function doUploadParam(ByVal e As ParamUploadData) As PortResponse
            Dim r = MyBase.doUploadParam(e)
            If r.Result = Enums.PortRequestResult.SUCCESS Then

                With CType(Me.Device, Series600SensorDevice)
                    Dim n = Me.UppData_FR.n
                    .FRParam__AF.UppData_FR.n = n
                    .FRParam__CHOPEN.UppData_FR.n = n
                    .FRParam__NOTCH2.UppData_FR.n = n
                    .FRParam__RAVG2.UppData_FR.n = n
                    .FRParam__SF.UppData_FR.n = n
                End With
            End If
            Return r
        End Function

        Protected Overrides Function GetValueMaskObject(ByVal value As Object) As Object
            Return value
        End Function

        Protected Overrides Function GetValueDisplayText(ByVal value As Object) As String
            Return CStr(value)
        End Function

        Protected Overrides Function CreateParamMask() As System.Windows.Forms.Control
            Return CreateParamMask_ComboBox
        End Function

        Public Overrides ReadOnly Property ParamSupported() As Boolean
            Get
                Return True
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

        Public ReadOnly Property UppData_FR() As UPP.FRUpp_core
            Get
                Return CType(UppData, UPP.FRUpp_core)
            End Get
        End Property
    End Class

    Public Class FRParam__CHOPEN
        Inherits FRParam_core
        Public Sub New(ByVal device As DaldatorDevice)
            MyBase.New(device, New UPP.FRUpp__CHOPEN_x15)
            ParamText = "CHOPEN"
            ' ToolTipText is read from the UPP that MyBase.New has just stored. The overload that
            ' takes a UPP sets neither caption nor tooltip, so each subclass sets both.
            ToolTipText = UppData_FR.CHOPEN_help
        End Sub
        Public Sub New(ByVal device As DaldatorDevice, ByVal upp As UPP.UppData)
            MyBase.New(device, upp)
        End Sub

        ''' <summary>
        ''' Accepts either a Boolean or a number. For a number, 0 gives OFF, 1 gives ON and any
        ''' other value gives "??". Text with no leading number makes Val return 0, which shows OFF.
        ''' </summary>
        Protected Overrides Function GetValueDisplayText(ByVal value As Object) As String
            If TypeOf (value) Is Boolean Then
                If CBool(value) Then Return "ON"
                Return "OFF"

            Else
                Select Case CInt(Val(value))
                    Case 0 : Return "OFF"
                    Case 1 : Return "ON"
                    Case Else
                        Return "??"

                End Select
            End If
        End Function

        Public Overrides ReadOnly Property ParamRangeF() As RangeF
            Get
                Return New RangeF(0, 1)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Goes through the two-argument constructor of FRParam__CHOPEN, so NOTCH2 keeps the ON/OFF
    ''' display and the 0..1 range.
    ''' </summary>
    Public Class FRParam__NOTCH2
        Inherits FRParam__CHOPEN
        Public Sub New(ByVal device As DaldatorDevice)
            MyBase.New(device, New UPP.FRUpp__NOTCH2)
            ParamText = "NOTCH2"
            ToolTipText = UppData_FR.NOTCH2_help
        End Sub
    End Class

    ''' <summary>
    ''' Like NOTCH2, it reuses the display and range of FRParam__CHOPEN with its own UPP, caption
    ''' and tooltip.
    ''' </summary>
    Public Class FRParam__RAVG2
        Inherits FRParam__CHOPEN
        Public Sub New(ByVal device As DaldatorDevice)
            MyBase.New(device, New UPP.FRUpp__RAVG2)
            ParamText = "RAVG2"
            ToolTipText = UppData_FR.RAVG2_help
        End Sub
    End Class

    Public Class FRParam__AF
        Inherits FRParam_core
        Public Sub New(ByVal device As DaldatorDevice)
            MyBase.New(device, New UPP.FRUpp__AF)
            ParamText = "AF"
            ToolTipText = UppData_FR.AF_help
        End Sub

        ''' <summary>
        ''' Shown as a rounded integer, so Val("12.6") gives 12.6, CInt rounds it to 13, and "13" is
        ''' displayed.
        ''' </summary>
        Protected Overrides Function GetValueDisplayText(ByVal value As Object) As String
            Return CStr(CInt(Val(value)))
        End Function
        ''' <summary>
        ''' 2^6 - 1 is 63, computed as a Double because ^ returns Double. It matches the highest AF
        ''' band (8, 63) used in GetAverageFactorState.
        ''' </summary>
        Public Overrides ReadOnly Property ParamRangeF() As RangeF
            Get
                Return New RangeF(0, (2 ^ 6) - 1)
            End Get
        End Property
    End Class

    Public Class FRParam__SF
        Inherits FRParam_core
        Public Sub New(ByVal device As DaldatorDevice)
            MyBase.New(device, New UPP.FRUpp__SF)
            ParamText = "SF"
            ToolTipText = UppData_FR.SF_help
        End Sub
        Protected Overrides Function GetValueDisplayText(ByVal value As Object) As String
            Return CStr(CInt(Val(value)))
        End Function
        ''' <summary>
        ''' 2^7 - 1 is 127, the top of the highest SF band (64, 127) in GetAverageFactorState.
        ''' </summary>
        Public Overrides ReadOnly Property ParamRangeF() As RangeF
            Get
                Return New RangeF(0, (2 ^ 7) - 1)
            End Get
        End Property
    End Class
#End Region

#Region "fADCParam"
    ''' <summary>
    ''' Computed parameter. It passes Nothing as its UPP and builds its value from the UPPs of the
    ''' sibling FR parameters rather than from a port answer.
    ''' </summary>
    Public Class FRParam__fADC
        Inherits DaldatorParam__commonUpLoad
        Public Sub New(ByVal device As DaldatorDevice)
            MyBase.New(device, Nothing)
            ' _device is typed Series600SensorDevice and declared WithEvents. This assignment
            ' narrows the DaldatorDevice to that type and attaches the ParamUploaded handler.
            Me._device = device
        End Sub
        Friend WithEvents _device As Series600SensorDevice

        Private Sub _device_ParamUploaded(ByVal sender As Object, ByVal e As EventArgs.ParamLoadEventArgs) Handles _device.ParamUploaded

        End Sub


        ''' <summary>
        ''' Uses only the field values currently held in the UPPs of the CHOPEN, AF and SF
        ''' parameters. The result therefore reflects whatever those parameters last loaded or
        ''' uploaded.
        ''' </summary>
        Protected Overrides Function doLoadParam(ByVal e As ParamLoadData) As PortResponse

            Dim AF As Int64, _
                SF As Int64, _
            CHOPEN, RAVG2, _
            tU16_low, tU16_high As Boolean

            tU16_low = False : tU16_high = True
            Dim fADC_Mode As AverageFactorState
            Dim fADC_Value As Double = -1

            ' RAVG2 is read through the CHOPEN parameter's UPP (RAVG2_x14), while AF and SF are
            ' read from their own parameters.
            CHOPEN = Me._device.FRParam__CHOPEN.UppData_FR.CHOPEN_x15
            fADC_Mode = GetAverageFactorState()
            RAVG2 = Me._device.FRParam__CHOPEN.UppData_FR.RAVG2_x14
            AF = Me._device.FRParam__AF.UppData_FR.AF__x13x8
            SF = Me._device.FRParam__SF.UppData_FR.SF__x0x6

            Const fCLK = 512000
            Const UNCHOPPED_SF_OUT = 64
            Const CHOPPED_SF_OUT = 3
            ' Without chopping, only the averaging state changes the formula, because both RAVG2
            ' branches compute the same thing. If the state is NO, the result is fCLK/((SF+1)*64);
            ' SF=40 and AF=10 give 512000/2624, about 195.122. If the state is YES, the divisor
            ' also gets a factor of (3+AF); SF=10 and AF=2 give 512000/3520, about 145.455. If the
            ' state is ERR, no branch matches and the value stays -1.
            If CHOPEN = False Then
                If ((fADC_Mode = AverageFactorState.NO) And (RAVG2 = False)) Then
                    If tU16_high Then
                        fADC_Value = fCLK / ((SF + 1) * UNCHOPPED_SF_OUT)
                    End If

                ElseIf ((fADC_Mode = AverageFactorState.NO) And (RAVG2 = True)) Then
                    If tU16_high Then
                        fADC_Value = fCLK / ((SF + 1) * UNCHOPPED_SF_OUT)
                    End If
                ElseIf ((fADC_Mode = AverageFactorState.YES) And (RAVG2 = False)) Then
                    If tU16_high Then
                        fADC_Value = fCLK / ((SF + 1) * UNCHOPPED_SF_OUT * (CHOPPED_SF_OUT + AF))
                    End If
                ElseIf ((fADC_Mode = AverageFactorState.YES) And (RAVG2 = True)) Then
                    If tU16_high Then
                        fADC_Value = fCLK / ((SF + 1) * UNCHOPPED_SF_OUT * (CHOPPED_SF_OUT + AF))
                    End If
                End If
            ElseIf CHOPEN = True Then
                ' With chopping, the state is ignored and 3 is added to the divisor. SF=10 and
                ' AF=2 give 512000/(3520+3) = 512000/3523, about 145.331.
                If tU16_high Then
                    fADC_Value = fCLK / ((SF + 1) * UNCHOPPED_SF_OUT * (CHOPPED_SF_OUT + AF) + CHOPPED_SF_OUT)
                End If
            End If

            ' Formatting with "0.000" and converting the text back to Double rounds to three
            ' decimals, so 145.4545… becomes 145.455.
            fADC_Value = fADC_Value.ToString("0.000")

            ' The loaded value is stored as a Double and the answer text is its CStr. SUCCESS is
            ' returned whatever the inputs, including when the value is -1.
            e.SetLoadedParam(fADC_Value)

            Return New PortResponse(CStr(fADC_Value), PortRequestResult.SUCCESS)
        End Function
        Protected Overrides Function CreateParamMask() As System.Windows.Forms.Control
            Return CreateParamMask_Label
        End Function

        Protected Overrides Function GetValueDisplayText(ByVal value As Object) As String
            Return CType(value, String)
        End Function
        Protected Overrides Function GetValueMaskObject(ByVal value As Object) As Object
            Return value

        End Function
        ''' <summary>
        ''' Averaging state derived from SF and AF. GetAverageFactorState returns only YES, NO or
        ''' ERR.
        ''' </summary>
        Public Enum AverageFactorState
            YES
            NO
            NA
            ERR
        End Enum

        ''' <summary>
        ''' Looks up SF by band first, then AF. For SF in (0, 31), any AF from 0 to 63 gives YES.
        ''' For SF in (32, 63), AF from 0 to 7 gives YES and AF from 8 to 63 gives NO. For SF in
        ''' (64, 127), only AF 0 gives YES and AF from 1 to 63 gives NO. Any SF or AF outside these
        ''' bands gives ERR. For example, SF=40 and AF=10 give NO.
        ''' </summary>
        Public Function GetAverageFactorState() As AverageFactorState
            Dim AF As Int64 = Me._device.FRParam__AF.UppData_FR.AF__x13x8,
               SF As Int64 = Me._device.FRParam__SF.UppData_FR.SF__x0x6

            Dim AR_defualt_0_31 As New DALDATOR.Core.Structures.Range(0, 31)
            Dim AR_defualt_32_63 As New DALDATOR.Core.Structures.Range(32, 63)
            Dim AR_defualt_64_127 As New DALDATOR.Core.Structures.Range(64, 127)

            Dim AR_continue_0_31 As New DALDATOR.Core.Structures.Range(0, 31)

            If AR_continue_0_31.Contains(SF) Then
                If AF = 0 Then
                    Return AverageFactorState.YES
                ElseIf New DALDATOR.Core.Structures.Range(1, 7).Contains(AF) Then
                    Return AverageFactorState.YES
                ElseIf New DALDATOR.Core.Structures.Range(8, 63).Contains(AF) Then
                    Return AverageFactorState.YES
                End If

            ElseIf New DALDATOR.Core.Structures.Range(32, 63).Contains(SF) Then
                If AF = 0 Then
                    Return AverageFactorState.YES
                ElseIf New DALDATOR.Core.Structures.Range(1, 7).Contains(AF) Then
                    Return AverageFactorState.YES
                ElseIf New DALDATOR.Core.Structures.Range(8, 63).Contains(AF) Then
                    Return AverageFactorState.NO
                End If
            ElseIf New DALDATOR.Core.Structures.Range(64, 127).Contains(SF) Then
                If AF = 0 Then
                    Return AverageFactorState.YES
                ElseIf New DALDATOR.Core.Structures.Range(1, 7).Contains(AF) Then
                    Return AverageFactorState.NO
                ElseIf New DALDATOR.Core.Structures.Range(8, 63).Contains(AF) Then
                    Return AverageFactorState.NO
                End If
            End If
            Return AverageFactorState.ERR

        End Function

        Public Overrides ReadOnly Property ParamSupported() As Boolean
            Get
                Return True
            End Get
        End Property

        ''' <summary>
        ''' The value is read-only, since it is computed, yet it is flagged as measurable.
        ''' </summary>
        Public Overrides ReadOnly Property ParamValueIsReadOnly() As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property ParamValueIsMeasurable() As Boolean
            Get
                Return True
            End Get
        End Property

        ''' <summary>
        ''' Hz is the unit of the frequency produced by doLoadParam.
        ''' </summary>
        Public Overrides ReadOnly Property ParamUnit() As String
            Get
                Return "Hz"
            End Get
        End Property
    End Class
#End Region

End Namespace
