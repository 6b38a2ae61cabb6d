' Models a thermal ROI as a drawable, disposable object that turns frame data into temperature
' values and compares them. Data enters through one of the CalculateTempData overloads, from byte
' brightness, bytes with thermo points, or a Short temperature array. Results are exposed through
' the RoiValueData properties such as maximum, minimum, difference, average and pyrometer. The
' Compare overloads judge this ROI, another ROI or plain integers, optionally through
' RoiHysteresisData. Troubleshooting strings, measuring size data, pixel collections and display
' flags round out the contract, and the _ETempDataAvailable event comes from IRoiObjectEvent.
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.Classes
Imports DALDATOR.Framework.Core.EventArgs

Imports DALDATOR.Framework.Core.Structures

Namespace INTERFACEs

  ''' <summary>
  ''' A model of thermovision's roi object with temperature data and algorithms.
  ''' </summary>
  Public Interface IRoiObject
    Inherits IDisposableEx
    Inherits IDrawObject
    Inherits IRoiObjectEvent

    Sub SetFilter(value As IFilter)

    'Temp Data
    ''' <summary>Used when the Roi ist not assigned to the camera object.</summary>
    Sub CalculateTempData(ByVal vByteArray As Byte(), vRangeB As Range, vSpotBrightness As Byte, vSpotTemperature As Integer, vPyrometerRange As Range)
    ''' <summary>
    ''' Byte overload that adds a thermo point array and a unit string; its range parameter is
    ''' vRangeS rather than vRangeB.
    ''' </summary>
    Sub CalculateTempData(ByVal vByteArray As Byte(), ByVal vThermoArray As Point(), vUnit As String, vRangeS As Range, vSpotBrightness As Byte, vSpotTemperature As Integer, vPyrometerRange As Range)
    ''' <summary>
    ''' Works from a Short temperature array with a unit and range, and takes no spot brightness.
    ''' </summary>
    Sub CalculateTempData(vTempArray As Short(), vUnit As String, vRangeT As Range, vSpotTemperature As Integer, vPyrometerRange As Range)

    'Compare        
    Function Compare(vRoiObject As IRoiObject) As RoiCompareResult
    ''' <summary>
    ''' Compare has six overloads: against another ROI, one integer or two integers, each with or
    ''' without RoiHysteresisData, all returning RoiCompareResult.
    ''' </summary>
    Function Compare(vRoiObject As IRoiObject, vHysteresisData As RoiHysteresisData) As RoiCompareResult
    Function Compare(vTemp As Integer) As RoiCompareResult
    Function Compare(vTemp As Integer, vHysteresisData As RoiHysteresisData) As RoiCompareResult
    Function Compare(vTemp1 As Integer, vTemp2 As Integer, vHysteresisData As RoiHysteresisData) As RoiCompareResult
    Function GetTempToCompareDependingHysteresisData(vTemp As Integer, vHysteresisData As RoiHysteresisData) As Integer
    Function Compare(vTemp1 As Integer, vTemp2 As Integer) As RoiCompareResult

    'TrbleShoting
    Function IsEmpty() As Boolean
    ''' <summary>
    ''' IsBad sits with BadResone and GetEvaluationBadString, which give the bad-data reason as a
    ''' RoiBadDataResone value and as text.
    ''' </summary>
    Function IsBad() As Boolean
    Function GetEvaluationBadString() As String
    Function GetEvaluationTempDataToString() As String
    Function GetEvaluationTempDataRawToString() As String
    Function GetEvaluationTempSourceString() As String

    'MeasuringSize
    ReadOnly Property MeasuringSizeDisplayString As String
    ReadOnly Property MeasuringDistance As Integer
    Sub SetMeasuringDistance(value As Integer)
    ''' <summary>
    ''' Two opening angle constants, the Grad and Rad variants, each a SizeF so width and height
    ''' values can differ.
    ''' </summary>
    ReadOnly Property MeasuringOpenGradAngleConstant As SizeF
    ReadOnly Property MeasuringOpenRadAngleConstant As SizeF
    ReadOnly Property MeasuredRoiSize() As Size
    ReadOnly Property MeasuredImageSize() As Size

    ''' <summary>
    ''' Returns an IDrawObject even though this interface itself inherits IDrawObject.
    ''' </summary>
    ReadOnly Property DrawObject() As IDrawObject

    'Temp Data
    ReadOnly Property MaximumData As RoiValueData
    ReadOnly Property MinimumData As RoiValueData
    ReadOnly Property PyrometerData As RoiValueData
    ReadOnly Property DifferenceData As RoiValueData
    ReadOnly Property AverageData As RoiValueData
    ReadOnly Property TempData As RoiValueData
    ReadOnly Property BadResone() As RoiBadDataResone
    ReadOnly Property Unit As String

    ReadOnly Property PixelTmpCollection As RoiPixelCollection
    ReadOnly Property PixelBrgCollection As RoiPixelCollection
    ReadOnly Property PixelVluCollection As RoiPixelCollection

    Property FilterOrdnung As FilterOrdnung
    ReadOnly Property Image As Bitmap

    'Properties
    Property MaximumVisible As Boolean
    Property MinimumVisible As Boolean
    Property FillingVisible As Boolean
    Property LabelSource As RoiLabelSource
    Property [Enabled] As Boolean

    Property TempSource As RoiOutputs
    Property OutputCalMode As RoiOutputCalMode


    Property t90 As Long
    Property fps As Integer
    Sub t90Reset()

    Property UserText As String

  End Interface
End Namespace
