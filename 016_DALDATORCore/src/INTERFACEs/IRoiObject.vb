' Declares a region of interest that draws itself, raises a temperature-data event and can be
' disposed. Raw frame data goes into one of the CalculateTempData overloads. Results are read back
' through the RoiValueData properties and the evaluation strings, and classified with Compare. A
' filter comes in through SetFilter, which has no matching getter, and the distance through
' SetMeasuringDistance.
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.Enums

Namespace INTERFACEs
Public Interface IRoiObjectEvent

    ''' <summary>
    ''' Declared in its own interface, so a type can implement only this event, while IRoiObject
    ''' gets it by inheritance.
    ''' </summary>
    Event _ETempDataAvailable(ByVal sender As Object, ByVal e As System.EventArgs)

End Interface
End Namespace

Namespace INTERFACEs
Public Interface IRoiObject
    Inherits IDisposableEx
    Inherits IDrawObject
    Inherits IRoiObjectEvent


    Sub SetFilter(ByVal value As IFilter)

    ''' <summary>
    ''' The overloads differ in their input: brightness bytes with a range, bytes plus a Point array
    ''' and a unit, or Int16 temperatures with a unit. Every overload takes the spot temperature as
    ''' an Integer and the pyrometer range.
    ''' </summary>
    Sub CalculateTempData(ByVal vByteArray() As Byte, ByVal vRangeB As Range, ByVal vSpotBrightness As Byte, ByVal vSpotTemperature As Integer, ByVal vPyrometerRange As Range)
    Sub CalculateTempData(ByVal vByteArray() As Byte, ByVal vThermoArray() As Point, ByVal vUnit As String, ByVal vRangeS As Range, ByVal vSpotBrightness As Byte, ByVal vSpotTemperature As Integer, ByVal vPyrometerRange As Range)
    Sub CalculateTempData(ByVal vTempArray() As Int16, ByVal vUnit As String, ByVal vRangeT As Range, ByVal vSpotTemperature As Integer, ByVal vPyrometerRange As Range)

    ''' <summary>
    ''' Compare accepts another ROI object, one temperature or two temperatures, each with or
    ''' without RoiHysteresisData, and returns a RoiCompareResult.
    ''' </summary>
    Function Compare(ByVal vRoiObject As IRoiObject) As RoiCompareResult
    Function Compare(ByVal vRoiObject As IRoiObject, ByVal vHysteresisData As RoiHysteresisData) As RoiCompareResult
    Function Compare(ByVal vTemp As Integer) As RoiCompareResult
    Function Compare(ByVal vTemp As Integer, ByVal vHysteresisData As RoiHysteresisData) As RoiCompareResult
    Function Compare(ByVal vTemp1 As Integer, ByVal vTemp2 As Integer, ByVal vHysteresisData As RoiHysteresisData) As RoiCompareResult

    ''' <summary>
    ''' Takes the same inputs as the single-temperature hysteresis Compare and returns an Integer.
    ''' </summary>
    Function GetTempToCompareDependingHysteresisData(ByVal vTemp As Integer, ByVal vHysteresisData As RoiHysteresisData) As Integer

    Function Compare(ByVal vTemp1 As Integer, ByVal vTemp2 As Integer) As RoiCompareResult
    Function IsEmpty() As Boolean
    Function IsBad() As Boolean
    Function GetEvaluationBadString() As String
    Function GetEvaluationTempDataToString() As String
    Function GetEvaluationTempDataRawToString() As String
    Function GetEvaluationTempSourceString() As String

    ''' <summary>
    ''' The only setter for MeasuringDistance, which is read-only below.
    ''' </summary>
    Sub SetMeasuringDistance(ByVal value As Integer)
    ReadOnly Property MeasuringSizeDisplayString() As String
    ReadOnly Property MeasuringDistance() As Integer
    ReadOnly Property MeasuringOpenGradAngleConstant() As System.Drawing.SizeF
    ReadOnly Property MeasuringOpenRadAngleConstant() As System.Drawing.SizeF
    ReadOnly Property MeasuredRoiSize() As System.Drawing.Size
    ReadOnly Property MeasuredImageSize() As System.Drawing.Size

    ReadOnly Property DrawObject() As IDrawObject
    ReadOnly Property MaximumData() As RoiValueData
    ReadOnly Property MinimumData() As RoiValueData
    ReadOnly Property PyrometerData() As RoiValueData
    ReadOnly Property DifferenceData() As RoiValueData
    ReadOnly Property AverageData() As RoiValueData
    ReadOnly Property TempData() As RoiValueData
    ReadOnly Property BadResone() As Enums.RoiBadDataResone
    ReadOnly Property Unit() As String

    ReadOnly Property PixelTmpCollection() As Classes.RoiPixelCollection
    ReadOnly Property PixelBrgCollection() As Classes.RoiPixelCollection
    ReadOnly Property PixelVluCollection() As Classes.RoiPixelCollection

    Property FilterOrdnung() As FilterOrdnung

    ReadOnly Property Image() As Bitmap

    Property MaximumVisible() As Boolean
    Property MinimumVisible() As Boolean
    Property FillingVisible() As Boolean

    Property LabelSource() As Enums.RoiLabelSource

    Property Enabled() As Boolean

    Property TempSource() As Enums.RoiOutputs
    Property OutputCalMode() As Enums.RoiOutputCalMode

    Property t90() As Long
    Property fps() As Integer
    Sub t90Reset()

    Property UserText() As String

End Interface
End Namespace
