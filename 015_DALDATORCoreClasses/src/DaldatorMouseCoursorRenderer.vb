''' <summary>
''' Renderer of the current mouse cursor position of a DaldatorMouseCoursor control.
''' </summary>
Public Class DaldatorMouseCoursorRenderer
End Class
