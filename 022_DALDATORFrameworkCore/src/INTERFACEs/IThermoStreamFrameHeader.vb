Imports System
Imports System.Drawing
Imports System.IO


Imports DALDATOR.Framework.Core.Structures


Namespace INTERFACEs

  ''' <summary>
  ''' The frame header combines the LUT and pyrometer data with the range data below.
  ''' </summary>
  Public Interface IThermoStreamFrameHeader
    Inherits INTERFACEs.IThermoStreamBinaryWriter
    Inherits INTERFACEs.IThermoStreamBinaryReader
    Inherits INTERFACEs.IThermoStreamFrameHeaderLUTsTData
    Inherits INTERFACEs.IThermoStreamFrameHeaderPyrometerData
    Inherits INTERFACEs.IDisposableEx

    ''' <summary>
    ''' These shadow the inherited binary members. One implementing method can cover both.
    ''' </summary>
    Sub WriteBinary(vBinaryWriter As BinaryWriter, vThermoStream As INTERFACEs.IThermoStream)
    Sub ReadBinary(vBinaryReader As BinaryReader, vThermoStream As INTERFACEs.IThermoStream)


#Region "Record Properties"
    ''' <summary>
    ''' Gets sample date
    ''' </summary>
    ReadOnly Property SampleDate As DateTime


#Region "ThermoStreamFrameHeaderRangeData properties"
    '''<summary>
    ''' Gets ThermalRangeMode 
    ''' </summary>
    ReadOnly Property ThermalRangeMode As Enums.ThermalRangeMode

    '''<summary>
    ''' Gets TemperatureSubRange 
    ''' </summary>
    ReadOnly Property TemperatureSubRange As Range


    ''' <summary>
    ''' RangeLut - Short Range LutsT, which is calc by RadCube or read from file.
    ''' Pixel brightness is calculated in realtion to RangeLut.
    ''' </summary>
    ReadOnly Property RangeLut As Range
#End Region

#End Region

  End Interface

End Namespace
