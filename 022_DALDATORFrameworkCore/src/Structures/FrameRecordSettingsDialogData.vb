' Carries one set of frame-recording choices as a value: output file name and directory, codec,
' frame rate and its range, threshold option, threshold temperature and its range, unit, whether
' thermal imaging is supported, and FramesProFile. A caller creates it from all eleven values, or
' from an existing instance plus a new file name and directory, so a path can change while every
' other setting carries over. The = and <> operators compare two instances setting by setting,
' with each Range compared through that type's own = operator.
Imports DALDATOR.Framework.Core.Enums

Namespace Structures
''' <summary>
''' Immutable recording settings. ReadOnly fields are assigned only in the constructors.
''' </summary>
Public Structure FrameRecordSettingsDialogData

    ''' <summary>
    ''' Values are stored unchecked. FrameRate need not lie within FrameRateRange, nor Temperature
    ''' within TemperatureRange.
    ''' </summary>
    Public Sub New(ByVal vFilename As String, ByVal vDirectory As String, ByVal vFrameRecordCodec As DALDATOR.Framework.Core.Enums.FrameRecordCodec,
                   ByVal vFrameRate As Double, ByVal vFrameRateRange As Range, ByVal vThresholdOption As DALDATOR.Framework.Core.Enums.ThresholdOption, ByVal vTemperature As Integer,
                   ByVal vTemperatureRange As Range, ByVal vUnit As String, ByVal thermalImagingSupported As Boolean, ByVal framesProFile As Integer)
        Me.Filename = vFilename
        Me.Directory = vDirectory
        Me.FrameRecordCodec = vFrameRecordCodec
        Me.FrameRate = vFrameRate
        Me.FrameRateRange = vFrameRateRange
        Me.ThresholdOption = vThresholdOption
        Me.Temperature = vTemperature
        Me.TemperatureRange = vTemperatureRange
        Me.Unit = vUnit
        ' Visual Basic names are case-insensitive, so the parameters thermalImagingSupported and
        ' framesProFile have the same names as the fields. Me. makes these two lines write the
        ' fields. Without it, each parameter would only be assigned to itself.
        Me.ThermalImagingSupported = thermalImagingSupported
        Me.FramesProFile = framesProFile
    End Sub
    ''' <summary>
    ''' Copies every setting from vData except file name and directory, which are replaced.
    ''' </summary>
    Public Sub New(ByVal vFilename As String, ByVal vDirectory As String, ByVal vData As FrameRecordSettingsDialogData)
        Me.Filename = vFilename
        Me.Directory = vDirectory
        ' vData is a structure passed ByVal, so these reads work on a copy and leave the caller's
        ' instance untouched.
        Me.FrameRecordCodec = vData.FrameRecordCodec
        Me.FrameRate = vData.FrameRate
        Me.FrameRateRange = vData.FrameRateRange
        Me.ThresholdOption = vData.ThresholdOption
        Me.Temperature = vData.Temperature
        Me.TemperatureRange = vData.TemperatureRange
        Me.Unit = vData.Unit
        Me.ThermalImagingSupported = vData.ThermalImagingSupported
        Me.FramesProFile = vData.FramesProFile
    End Sub

    ''' <summary>
    ''' These fields cannot change after construction. To alter any setting other than file name or
    ''' directory, a new instance must be built with the eleven-value constructor.
    ''' </summary>
    Public ReadOnly Filename As String
    Public ReadOnly Directory As String
    Public ReadOnly FrameRecordCodec As DALDATOR.Framework.Core.Enums.FrameRecordCodec
    Public ReadOnly FrameRate As Double
    Public ReadOnly FrameRateRange As Range
    Public ReadOnly ThresholdOption As DALDATOR.Framework.Core.Enums.ThresholdOption
    Public ReadOnly Temperature As Integer
    Public ReadOnly TemperatureRange As Range
    Public ReadOnly Unit As String
    Public ReadOnly ThermalImagingSupported As Boolean
    Public ReadOnly FramesProFile As Integer

    ''' <summary>
    ''' Strings use Visual Basic =, under which Nothing equals "". FrameRate is a Double and is
    ''' compared exactly.
    ''' </summary>
    Public Shared Operator =(ByVal obj1 As FrameRecordSettingsDialogData, ByVal obj2 As FrameRecordSettingsDialogData) As Boolean
        ' AndAlso stops at the first field that differs. For example, two instances with different
        ' directories return False after two checks. A NaN FrameRate makes = False even when an
        ' instance is compared with itself.
        Return obj1.Filename = obj2.Filename AndAlso _
                obj1.Directory = obj2.Directory AndAlso _
                obj1.FrameRecordCodec = obj2.FrameRecordCodec AndAlso _
                obj1.FrameRate = obj2.FrameRate AndAlso _
                obj1.FrameRateRange = obj2.FrameRateRange AndAlso _
                obj1.ThresholdOption = obj2.ThresholdOption AndAlso _
                obj1.Temperature = obj2.Temperature AndAlso _
                obj1.TemperatureRange = obj2.TemperatureRange AndAlso _
                obj1.Unit = obj2.Unit AndAlso _
                obj1.ThermalImagingSupported = obj2.ThermalImagingSupported AndAlso _
                obj1.FramesProFile = obj2.FramesProFile
    End Operator
    Public Shared Operator <>(ByVal obj1 As FrameRecordSettingsDialogData, ByVal obj2 As FrameRecordSettingsDialogData) As Boolean
        Return Not obj1 = obj2
    End Operator

End Structure
End Namespace
