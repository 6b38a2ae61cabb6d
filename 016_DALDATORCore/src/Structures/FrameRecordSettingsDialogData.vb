' Holds one immutable set of recording settings for a settings dialog: output name and folder,
' codec, frame rate and its allowed range, threshold option, temperature and its range, unit,
' thermal support and frames per file. All fields are ReadOnly and can be set only in a
' constructor, so a changed value means building a new instance. The copy constructor supports
' this by taking a new file name and folder while keeping every other setting. The equality
' operators compare all eleven fields, so callers can tell whether the dialog produced any change.
Namespace Structures 

    Public Structure FrameRecordSettingsDialogData


#Region " Construction and Destruction "

        ''' <summary>
        ''' Each argument is stored as given, with no range checks; for example, a frame rate
        ''' outside FrameRateRange is kept as is.
        ''' </summary>
        Public Sub New(ByVal vFilename As String, ByVal vDirectory As String, ByVal vFrameRecordCodec As Enums.FrameRecordCodec, ByVal vFrameRate As Double, ByVal vFrameRateRange As Structures.Range, ByVal vThresholdOption As Enums.ThresholdOption, ByVal vTemperature As Integer, ByVal vTemperatureRange As Structures.Range, ByVal vUnit As String, ByVal thermalImagingSupported As Boolean, ByVal framesProFile As Integer)
            Me.Filename = vFilename
            Me.Directory = vDirectory
            Me.FrameRecordCodec = vFrameRecordCodec
            Me.FrameRate = vFrameRate
            Me.FrameRateRange = vFrameRateRange
            Me.ThresholdOption = vThresholdOption
            Me.Temperature = vTemperature
            Me.TemperatureRange = vTemperatureRange
            Me.Unit = vUnit
            Me.ThermalImagingSupported = thermalImagingSupported
            Me.FramesProFile = framesProFile
        End Sub

        ''' <summary>
        ''' Copies ten settings from vData and replaces only Filename and Directory. For example,
        ''' passing an existing value with a new folder gives a value that differs from it only in
        ''' Directory.
        ''' </summary>
        Public Sub New(ByVal vFilename As String, ByVal vDirectory As String, ByVal vData As FrameRecordSettingsDialogData)
            Me.Filename = vFilename
            Me.Directory = vDirectory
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

#End Region

#Region " Operators "

        ''' <summary>
        ''' All eleven fields must match. FrameRate is a Double and is compared exactly, so 25.0 and
        ''' 25.000001 are unequal. The two Range fields depend on Range's own = operator.
        ''' </summary>
        Public Shared Operator =(ByVal obj1 As FrameRecordSettingsDialogData, ByVal obj2 As FrameRecordSettingsDialogData) As Boolean
            Return (obj1.Filename = obj2.Filename AndAlso _
                    obj1.Directory = obj2.Directory AndAlso _
                    obj1.FrameRecordCodec = obj2.FrameRecordCodec AndAlso _
                    obj1.FrameRate = obj2.FrameRate AndAlso _
                    obj1.FrameRateRange = obj2.FrameRateRange AndAlso _
                    obj1.ThresholdOption = obj2.ThresholdOption AndAlso _
                    obj1.Temperature = obj2.Temperature AndAlso _
                    obj1.TemperatureRange = obj2.TemperatureRange AndAlso _
                    obj1.Unit = obj2.Unit AndAlso _
                    obj1.ThermalImagingSupported = obj2.ThermalImagingSupported AndAlso _
                    obj1.FramesProFile = obj2.FramesProFile)
        End Operator

        ''' <summary>
        ''' Defined as the exact negation of =, so the two operators always agree.
        ''' </summary>
        Public Shared Operator <>(ByVal obj1 As FrameRecordSettingsDialogData, ByVal obj2 As FrameRecordSettingsDialogData) As Boolean
            Return Not obj1 = obj2
        End Operator

#End Region

#Region " Variables "

        Public ReadOnly Filename As String
        Public ReadOnly Directory As String

        Public ReadOnly FrameRecordCodec As Enums.FrameRecordCodec
        Public ReadOnly FrameRate As Double
        Public ReadOnly FrameRateRange As Structures.Range
        Public ReadOnly ThresholdOption As Enums.ThresholdOption
        Public ReadOnly Temperature As Integer
        Public ReadOnly TemperatureRange As Structures.Range
        Public ReadOnly Unit As String
        Public ReadOnly ThermalImagingSupported As Boolean
        ''' <summary>
        ''' Stored and compared like the other settings; this type applies no meaning or limit to
        ''' it.
        ''' </summary>
        Public ReadOnly FramesProFile As Integer

#End Region

    End Structure

End Namespace 
