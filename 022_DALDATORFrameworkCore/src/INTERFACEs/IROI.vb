' Declares a region-of-interest container bound to a thermal imaging control. It is a draw-area
' file with ROI events and an RoiList, finds a draw object's ROI index, and computes temperature
' data from byte or Short arrays within a Range. It offers handlers for general, invoke and
' file-load exceptions, and exposes the temperature range, sub-range and selected palette.
Imports System.Drawing
Imports System.Windows.Forms
Namespace INTERFACEs
    ''' <summary>
    ''' ExpandableObjectConverter lets a property grid expand this object's members in place.
    ''' </summary>
    <System.ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))> _
    Public Interface IROI
        Inherits IDrawAreaFile
        Inherits IROIEvent

        Function GetRoiIndex(ByVal vDrawObject As IDrawObject) As Integer
        Function EditShowPropertiesDialog() As Boolean
        Sub SetThermalImagingControl(ByVal value As IThermalImagingControl)
        Sub CalculateTempData(ByVal vByteArray() As Byte, ByVal vRange As DALDATOR.Framework.Core.Structures.Range)
        Sub CalculateTempData(ByVal vByteArray() As Byte, ByVal vThermoArray() As Point, ByVal vUnit As String, ByVal vRange As DALDATOR.Framework.Core.Structures.Range)
        ''' <summary>
        ''' The three CalculateTempData overloads differ by input. The first takes raw bytes with a
        ''' range, the second bytes with a Point array and unit, and the third Short values with
        ''' unit and range.
        ''' </summary>
        Sub CalculateTempData(ByVal vTempArray() As Short, ByVal vUnit As String, ByVal vRange As DALDATOR.Framework.Core.Structures.Range)
        Sub HandleException(ByVal sender As Object, ByVal ex As Exception)
        Sub HandleInvokeException(ByVal sender As Object, ByVal ex As Exception)
        Sub HandleLoadFileException(ByVal sender As Object, ByVal ex As Exception)

        Property RoiList() As IRoiList
        ReadOnly Property TemperatureRange() As DALDATOR.Framework.Core.Structures.Range
        ReadOnly Property TemperatureSubRange() As DALDATOR.Framework.Core.Structures.Range
        ReadOnly Property SelectedPaletteImage() As Drawing.Bitmap
        ReadOnly Property SelectedPaletteNameID() As String

        ReadOnly Property ThermalImagingControl() As IThermalImagingControl

    End Interface
End Namespace
