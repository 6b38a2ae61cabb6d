' Declares the calibration data for one LUT: a chip brightness, an S-correction value and an
' STpointF array, set together by SetLutAbcdItem or taken from another item through
' CopyLutAbcdItem. Points are read by index through the Default property or as the short array.
Imports DALDATOR.Framework.Core.Structures

Namespace INTERFACEs
Public Interface ILutAbcdItem
    Inherits IBaseClassEx

#Region "Methods"

    Sub SetLutAbcdItem(vChipBrightness As Integer, vSCorrectionValue As Integer, vSTpointArray As STpointF())
    Sub CopyLutAbcdItem(vLutAbcdItem As ILutAbcdItem)

#End Region

#Region "Properties"

#Region " "
    Default ReadOnly Property CalibratedSTpoint(vIndex As Integer) As STpointF
    ReadOnly Property CalibratedShortSTpointArray() As STpointF()
    ReadOnly Property ChipBrightness As Integer
    ReadOnly Property IsRefLut() As Boolean
    ReadOnly Property SCorrectionValue As Integer
    ReadOnly Property SCorrectionDetected As Boolean
    ReadOnly Property IsEmpty As Boolean
#End Region

#Region "Dispose"
    ReadOnly Property IsDisposed() As Boolean
    Sub Dispose()
#End Region

#Region "Public Overloads Function ToString() As String"
    Overloads Function ToString() As String
#End Region

#End Region

End Interface
End Namespace
