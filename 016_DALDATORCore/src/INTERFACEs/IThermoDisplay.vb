' Frame display that takes image bytes, red, green and blue arrays, a BottomTop flag and Points,
' and reports a pixel temperature together with an availability flag.
Namespace INTERFACEs
    Public Interface IThermoDisplay
        Inherits IFrameDisplay

        Sub SetBitmapByteArray( _
           ByVal vByteArray() As Byte, _
           ByVal vRedArray() As Byte, _
           ByVal vGreenArray() As Byte, _
           ByVal vBlueArray() As Byte, _
           ByVal vBottomTop As Boolean, _
           ByVal vThermoArray() As Point _
        )

        ReadOnly Property PixelTemperature() As Integer
        ReadOnly Property PixelTemperatureAvailable() As Boolean
    End Interface
End Namespace
