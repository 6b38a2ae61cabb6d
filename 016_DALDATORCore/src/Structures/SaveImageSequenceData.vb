' Read-only bundle of settings for saving an image sequence: a target directory, an image format,
' a sampling rate, and the same threshold fields as FrameSettingsDialogData, with the threshold
' temperature named Temperature. One constructor takes all eight values. The other takes an
' existing instance plus a new directory, so a caller can point a configuration elsewhere without
' restating the other seven values. Equality checks all eight fields.
#Region " Imports "

Imports System.Drawing.Imaging 

#End Region

Namespace Structures 

    ''' <summary>
    ''' Immutable. ImageFormat is held by reference, and a default instance has it as Nothing.
    ''' </summary>
    Public Structure SaveImageSequenceData


#Region " Construction and Destruction "

        Public Sub New(ByVal vDirectory As String, ByVal vImageFormat As ImageFormat, ByVal vSamplingRate As Integer, ByVal vThresholdOption As Enums.ThresholdOption, ByVal vTemperature As Integer, ByVal vTemperatureRange As Structures.Range, ByVal vUnit As String, ByVal thermalImagingSupported As Boolean)
            Me.Directory = vDirectory
            Me.ImageFormat = vImageFormat
            Me.SamplingRate = vSamplingRate
            Me.ThresholdOption = vThresholdOption
            Me.Temperature = vTemperature
            Me.TemperatureRange = vTemperatureRange
            Me.Unit = vUnit
            Me.ThermalImagingSupported = thermalImagingSupported
        End Sub

        ''' <summary>
        ''' Copies everything from vData except Directory, which is replaced.
        ''' </summary>
        Public Sub New(ByVal vDirectory As String, ByVal vData As SaveImageSequenceData)
            ' Example: New(dirB, d) equals d exactly when dirB = d.Directory under VB string
            ' comparison, since every other field is taken from d.
            Me.Directory = vDirectory
            ' The ImageFormat reference is copied, not a new object, so the new instance still
            ' passes the Is test against vData.
            Me.ImageFormat = vData.ImageFormat
            Me.SamplingRate = vData.SamplingRate
            Me.ThresholdOption = vData.ThresholdOption
            Me.Temperature = vData.Temperature
            Me.TemperatureRange = vData.TemperatureRange
            Me.Unit = vData.Unit
            Me.ThermalImagingSupported = vData.ThermalImagingSupported
        End Sub

#End Region

#Region " Operators "

        ''' <summary>
        ''' ImageFormat is compared with Is, so only the same instance matches. Two separately
        ''' created ImageFormat objects for the same format compare unequal.
        ''' </summary>
        Public Shared Operator =(ByVal obj1 As SaveImageSequenceData, ByVal obj2 As SaveImageSequenceData) As Boolean
            ' Directory and Unit use VB string =, so Nothing and "" count as equal for both.
            Return (obj1.Directory = obj2.Directory AndAlso _
                obj1.ImageFormat Is obj2.ImageFormat AndAlso _
                obj1.SamplingRate = obj2.SamplingRate AndAlso _
                obj1.ThresholdOption = obj2.ThresholdOption AndAlso _
                obj1.Temperature = obj2.Temperature AndAlso _
                obj1.TemperatureRange = obj2.TemperatureRange AndAlso _
                obj1.Unit = obj2.Unit AndAlso _
                obj1.ThermalImagingSupported = obj2.ThermalImagingSupported)
        End Operator

        Public Shared Operator <>(ByVal obj1 As SaveImageSequenceData, ByVal obj2 As SaveImageSequenceData) As Boolean
            ' Negates = so the two operators always agree.
            Return Not obj1 = obj2
        End Operator

#End Region

#Region " Variables "

        Public ReadOnly Directory As String 
        ''' <summary>
        ''' Two default instances compare equal, because Nothing Is Nothing is True and every other
        ''' field is at its default.
        ''' </summary>
        Public ReadOnly ImageFormat As ImageFormat 
        Public ReadOnly SamplingRate As Integer 
        Public ReadOnly ThresholdOption As Enums.ThresholdOption 
        Public ReadOnly Temperature As Integer 
        Public ReadOnly TemperatureRange As Structures.Range 
        Public ReadOnly Unit As String 
        Public ReadOnly ThermalImagingSupported As Boolean 

#End Region

    End Structure

End Namespace 
