' Bundles threshold choices: threshold option, threshold temperature and its allowed range, unit,
' and whether thermal imaging is supported. Callers build it once through the constructor and
' compare instances with = or <> to see whether any choice differs.
Imports DALDATOR.Framework.Core.Enums

Namespace Structures
''' <summary>
''' Immutable threshold settings with no file or frame-rate data. Fields are set only in the
''' constructor.
''' </summary>
Public Structure FrameSettingsDialogData

    Public Sub New(ByVal vThresholdOption As DALDATOR.Framework.Core.Enums.ThresholdOption,
                   ByVal vThresholdTemperature As Integer, ByVal vTemperatureRange As Range,
                   ByVal vUnit As String, ByVal thermalImagingSupported As Boolean)
        Me.ThresholdOption = vThresholdOption
        Me.ThresholdTemperature = vThresholdTemperature
        Me.TemperatureRange = vTemperatureRange
        Me.Unit = vUnit
        ' Me. is needed because Visual Basic treats the parameter thermalImagingSupported and the
        ' field ThermalImagingSupported as the same name. Without it, the parameter would be
        ' assigned to itself and the field would stay False.
        Me.ThermalImagingSupported = thermalImagingSupported
    End Sub

    Public ReadOnly ThresholdOption As DALDATOR.Framework.Core.Enums.ThresholdOption
    Public ReadOnly ThresholdTemperature As Integer
    Public ReadOnly TemperatureRange As Range
    Public ReadOnly Unit As String
    Public ReadOnly ThermalImagingSupported As Boolean

    ''' <summary>
    ''' Unit uses Visual Basic string =, so Nothing and "" compare equal.
    ''' </summary>
    Public Shared Operator =(ByVal obj1 As FrameSettingsDialogData, ByVal obj2 As FrameSettingsDialogData) As Boolean
        Return obj1.ThresholdOption = obj2.ThresholdOption AndAlso _
                obj1.ThresholdTemperature = obj2.ThresholdTemperature AndAlso _
                obj1.TemperatureRange = obj2.TemperatureRange AndAlso _
                obj1.Unit = obj2.Unit AndAlso _
                obj1.ThermalImagingSupported = obj2.ThermalImagingSupported
    End Operator

    Public Shared Operator <>(ByVal obj1 As FrameSettingsDialogData, ByVal obj2 As FrameSettingsDialogData) As Boolean
        ' <> is the negation of =, so any field added to = is reflected here as well.
        Return Not obj1 = obj2
    End Operator

End Structure
End Namespace
