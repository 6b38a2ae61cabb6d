''' <summary>
''' The colour of the palette with the given alpha.
''' </summary>
Public Module ColorExtensions
    <System.Runtime.CompilerServices.Extension()>
    Public Function FromArgbC(color As System.Drawing.Color, alpha As Byte) As System.Drawing.Color
        Return System.Drawing.Color.FromArgb(alpha, color)
    End Function
End Module
