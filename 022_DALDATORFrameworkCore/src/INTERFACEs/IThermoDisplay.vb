Imports System.ComponentModel
Imports Microsoft.VisualBasic

Imports System.Drawing


Namespace INTERFACEs


  ''' <summary>
  ''' Provides methods for displaying and saving image data.
  ''' </summary>


  Public Interface IThermoDisplay
    Inherits INTERFACEs.IFrameDisplay

    ''' <summary>
    ''' Get corresponding output values for red, green and blue colours.
    ''' Set new byte array for display.
    ''' </summary>
    ''' <param name="vBottomTop">True to invert the image.</param>
    Sub SetBitmapByteArray(vByteArray As Byte(), vRedArray As Byte(), vGreenArray As Byte(), vBlueArray As Byte(),
                           vBottomTop As Boolean, vThermoArray() As Point)

#Region "Properties"

    '''<summary>
    ''' Gets PixelTemperature
    ''' </summary>
    ReadOnly Property PixelTemperature() As [Int32]


    '''<summary>
    ''' Gets PixelTemperatureAvailable
    ''' </summary>
    ReadOnly Property PixelTemperatureAvailable() As [Boolean]


#End Region

  End Interface


End Namespace
