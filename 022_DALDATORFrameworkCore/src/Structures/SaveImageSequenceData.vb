' Holds the choices for exporting an image sequence: target directory, image format, sampling
' rate, threshold option and temperature with its range, unit, and whether thermal imaging is
' supported. The full constructor takes all eight values. The second constructor copies an
' existing instance with a new directory, so only the path needs re-entering. The = and <>
' operators compare instances field by field, with <> defined as the negation of =.
Imports DALDATOR.Framework.Core.Enums

Namespace Structures
''' <summary>
''' Immutable image-sequence export settings. Fields are set only in the constructors.
''' </summary>
Public Structure SaveImageSequenceData

    Public Sub New(ByVal vDirectory As String, ByVal vImageFormat As System.Drawing.Imaging.ImageFormat,
                   ByVal vSamplingRate As Integer, ByVal vThresholdOption As DALDATOR.Framework.Core.Enums.ThresholdOption,
                   ByVal vTemperature As Integer, ByVal vTemperatureRange As Range, ByVal vUnit As String, ByVal thermalImagingSupported As Boolean)
        Me.Directory = vDirectory
        Me.ImageFormat = vImageFormat
        Me.SamplingRate = vSamplingRate
        Me.ThresholdOption = vThresholdOption
        Me.Temperature = vTemperature
        Me.TemperatureRange = vTemperatureRange
        Me.Unit = vUnit
        ' Me. is needed because Visual Basic matches the parameter thermalImagingSupported and the
        ' field by name without regard to case. Without it, the field would keep its default of
        ' False.
        Me.ThermalImagingSupported = thermalImagingSupported
    End Sub
    ''' <summary>
    ''' Copies every setting from vData and replaces only the directory.
    ''' </summary>
    Public Sub New(ByVal vDirectory As String, ByVal vData As SaveImageSequenceData)
        Me.Directory = vDirectory
        ' ImageFormat is a class, so the copy holds the same object as vData. That keeps the
        ' reference test in = true for the format when an instance built this way is compared with
        ' vData.
        Me.ImageFormat = vData.ImageFormat
        Me.SamplingRate = vData.SamplingRate
        Me.ThresholdOption = vData.ThresholdOption
        Me.Temperature = vData.Temperature
        Me.TemperatureRange = vData.TemperatureRange
        Me.Unit = vData.Unit
        Me.ThermalImagingSupported = vData.ThermalImagingSupported
    End Sub

    Public ReadOnly Directory As String
    Public ReadOnly ImageFormat As System.Drawing.Imaging.ImageFormat
    Public ReadOnly SamplingRate As Integer
    Public ReadOnly ThresholdOption As DALDATOR.Framework.Core.Enums.ThresholdOption
    Public ReadOnly Temperature As Integer
    Public ReadOnly TemperatureRange As Range
    Public ReadOnly Unit As String
    Public ReadOnly ThermalImagingSupported As Boolean

    Public Shared Operator =(ByVal obj1 As SaveImageSequenceData, ByVal obj2 As SaveImageSequenceData) As Boolean
        ' ImageFormat is compared by reference, not by its Guid. A separately created instance
        ' with the same Guid makes the settings unequal.
        Return obj1.Directory = obj2.Directory AndAlso _
                obj1.ImageFormat Is obj2.ImageFormat AndAlso _
                obj1.SamplingRate = obj2.SamplingRate AndAlso _
                obj1.ThresholdOption = obj2.ThresholdOption AndAlso _
                obj1.Temperature = obj2.Temperature AndAlso _
                obj1.TemperatureRange = obj2.TemperatureRange AndAlso _
                obj1.Unit = obj2.Unit AndAlso _
                obj1.ThermalImagingSupported = obj2.ThermalImagingSupported
    End Operator

    Public Shared Operator <>(ByVal obj1 As SaveImageSequenceData, ByVal obj2 As SaveImageSequenceData) As Boolean
        Return Not obj1 = obj2
    End Operator

End Structure
End Namespace
