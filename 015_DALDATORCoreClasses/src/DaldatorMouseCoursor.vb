Imports System.Drawing.Drawing2D
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.INTERFACEs

Partial Public MustInherit Class DaldatorMouseCoursor
   Inherits DaldatorCarSystemControl

   Private _CourserVisible As Boolean
   ''' <summary>
   ''' renderer used for drawing current cursor position, send to renderer as part of renderdata
   ''' Me._MouseCoursor
   ''' </summary>
   Private _MouseCoursor As DaldatorMouseCoursorRenderer

   ''' <summary>
   ''' Calls only the base constructor, so _CourserVisible starts False and _MouseCoursor starts
   ''' Nothing.
   ''' </summary>
   Public Sub New()
      MyBase.New()
   End Sub


End Class
