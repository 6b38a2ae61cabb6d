Imports DALDATOR.Core.Classes
Imports System.Windows.Forms
Imports System.Drawing


Namespace Global.DALDATOR.Core.Obsolete.Classes

  <ToolboxBitmap(GetType(PictureBox))> _
  Public Class _DaldatorCarSystemControl
    Inherits DALDATOR.Core.Classes.DaldatorCarSystemControl

    Public Overrides Function CreateCarSystem() As DALDATOR.Core.INTERFACEs.ICarSystem
      Return New _CarSystemClass
    End Function

    Private Sub DaldatorCarSystemImageControl_Paint( _
                  ByVal sender As Object, _
                  ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint

      Dim bmp As Bitmap = CType(CarSystemImpl, _CarSystemClass)._BitmapToDraw
      If DALDATOR.Core.Classes.BitmapEx.IsEmptyOrNull(bmp) Then Return
      e.Graphics.DrawImage(bmp, 0, 0, bmp.Width, bmp.Height)
    End Sub

    Public Overrides Sub SetAutoSize(ByVal value As Boolean)
      SetState_g_BackColor()
      MyBase.SetAutoSize(value)
    End Sub

    Public Overrides Property BackColor() As Color
      Get
        Return MyBase.BackColor
      End Get
      Set(ByVal value As Color)
        MyBase.BackColor = value
        Me.SetState_g_BackColor()
      End Set
    End Property

    Friend Sub SetState_g_BackColor()
      Dim g As Graphics = Me.g
      If g Is Nothing Then Return
      g.Clear(ClipBackColor)
    End Sub

  End Class


End Namespace
