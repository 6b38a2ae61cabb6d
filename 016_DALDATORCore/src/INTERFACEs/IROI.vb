' Declares a region-of-interest component that joins draw-area file handling with ROI events. It
' is tied to a thermal imaging control and keeps its regions in an IRoiList. It also exposes
' temperature ranges and the selected palette.
Namespace INTERFACEs
<System.ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))> _
Public Interface IROI
    Inherits INTERFACEs.IROIEvent
    Inherits INTERFACEs.IDrawAreaFile
#Region "Functions"
    Function GetRoiIndex(ByVal vDrawObject As INTERFACEs.IDrawObject) As Integer
    Function EditShowPropertiesDialog() As Boolean
    Sub SetThermalImagingControl(ByVal value As INTERFACEs.IThermalImagingControl)

#Region "Temperature"

    ''' <summary>
    ''' CalculateTempData takes raw bytes with a range, raw bytes with a point array and a unit, or
    ''' Short values with a unit.
    ''' </summary>
    Sub CalculateTempData(ByVal vByteArray() As Byte, ByVal vRange As Structures.Range)
    Sub CalculateTempData(ByVal vByteArray() As Byte, ByVal vThermoArray() As Drawing.Point, ByVal vUnit As String, ByVal vRange As Structures.Range)
    Sub CalculateTempData(ByVal vTempArray() As Short, ByVal vUnit As String, ByVal vRange As Structures.Range)
#End Region

#Region "Error"
    ''' <summary>
    ''' Exceptions are routed by context: general, invoke and file loading.
    ''' </summary>
    Sub HandleException(sender As Object, ex As System.Exception)
    Sub HandleInvokeException(sender As Object, ex As System.Exception)
    Sub HandleLoadFileException(sender As Object, ex As System.Exception)
#End Region

#End Region

#Region "Properties"

    Property RoiList() As INTERFACEs.IRoiList

#Region "Temperature"
    ReadOnly Property TemperatureRange() As Structures.Range
    ReadOnly Property TemperatureSubRange() As Structures.Range
    ReadOnly Property SelectedPaletteImage() As Drawing.Bitmap
    ReadOnly Property SelectedPaletteNameID() As String

#End Region

    ReadOnly Property ThermalImagingControl() As INTERFACEs.IThermalImagingControl

#End Region

End Interface
End Namespace
