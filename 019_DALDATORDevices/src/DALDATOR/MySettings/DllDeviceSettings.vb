' Maps 1-based numbers to colors from a shared palette for foreground and background use, with
' default colors for numbers outside it. Background colors are the palette entries at alpha 20.
' The light variants pass the chosen color and a transparency byte to FromArgbC, so out-of-range
' numbers pass the defaults on too.
Imports DALDATOR.Devices
Imports System.Drawing

Namespace Global.DALDATOR.MySettings
    Partial Public Module DllDeviceSettings
        Public DefaultForeColor As Color = Color.Black
        Public DefaultBackColor As Color = Color.Transparent
        ''' <summary>
        ''' Public and mutable, so replacing or editing it changes every lookup below; its length
        ''' sets the highest valid number.
        ''' </summary>
        Public ColorPalette As Color() = {
            Color.Blue, ' 1
            Color.Red, ' 2
            Color.Green, ' 3
            Color.Orange,
            Color.Brown,
            Color.BlueViolet,
            Color.FromArgb(168, 198, 108),
            Color.FromArgb(191, 148, 228),
            Color.FromArgb(115, 147, 179),
            Color.FromArgb(92, 60, 146),
            Color.FromArgb(3, 159, 190),
            Color.FromArgb(2, 95, 45),
            Color.FromArgb(188, 98, 255),
            Color.FromArgb(244, 175, 27),
            Color.FromArgb(250, 79, 207),
            Color.FromArgb(65, 105, 225),
            Color.FromArgb(245, 245, 245),
            Color.FromArgb(134, 184, 183),
            Color.FromArgb(251, 171, 96),
            Color.FromArgb(101, 137, 255),
            Color.FromArgb(16, 83, 255),
            Color.FromArgb(255, 253, 208),
            Color.FromArgb(165, 131, 98),
            Color.FromArgb(255, 221, 204),
            Color.FromArgb(78, 56, 131),
            Color.FromArgb(97, 49, 109),
            Color.FromArgb(255, 175, 69)}

        Public ReadOnly Property GetForeColorByNumb(ByVal numb As Int32) As Color
            Get
                ' Numbers start at 1: numb 1 gives Blue and 2 gives Red; zero, negatives and
                ' anything past the palette's end fall back to DefaultForeColor.
                If numb < 1 Then Return DefaultForeColor
                If numb > ColorPalette.Length Then Return DefaultForeColor
                Return ColorPalette(numb - 1)
            End Get
        End Property

        Public ReadOnly Property GetForeLightColorByNumb(ByVal numb As Int32, Optional ByVal transparent As Byte = 100) As Color
            Get
                Return GetForeColorByNumb(numb).FromArgbC(transparent)
            End Get
        End Property

        Public ReadOnly Property GetBackColorByNumb(ByVal numb As Int32) As Color
            Get
                If numb < 1 Then Return DefaultBackColor
                If numb > ColorPalette.Length Then Return DefaultBackColor
                ' Keeps the palette hue at alpha 20, so numb 2 gives Red at alpha 20; out-of-range
                ' numbers give Transparent instead.
                Return Color.FromArgb(20, ColorPalette(numb - 1))
            End Get
        End Property

        Public ReadOnly Property GetBackLightColorByNumb(ByVal numb As Int32, Optional ByVal transparent As Byte = 100) As Color
            Get
                Return GetBackColorByNumb(numb).FromArgbC(transparent)
            End Get
        End Property

    End Module
End Namespace
