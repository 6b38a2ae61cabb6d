' Keeps an off-screen 24-bit bitmap one pixel wider and taller than the clip rectangle, and
' returns a Graphics on it through g instead of the Graphics passed to SetGraphics. The surface is
' rebuilt lazily when g is read or the clip rectangle is set. Replaced bitmaps and graphics are
' queued, then disposed by ReleaseOldGraphics when SetGraphics receives Nothing or on Dispose.
Imports DALDATOR.Core.Classes
Imports System.Drawing
Imports DALDATOR.Core

Namespace Global.DALDATOR.Core.Obsolete.Classes

  Public Class _CarSystemClass
    Inherits DALDATOR.Core.Classes.CarSystemClass
    Friend _BitmapToDraw As Bitmap

#Region "Bounds und Graphic Objekte"
    Private _gBitmap As Graphics
#End Region

    Private _BitmapsToDelete As New System.Collections.Generic.List(Of Bitmap)
    Private _GraphicsToDelete As New System.Collections.Generic.List(Of Graphics)

#Region "Bounds und Graphic Objekte"
    Public Overrides Sub SetClipRectangle(ByVal value As Rectangle)
      MyBase.SetClipRectangle(value)
      CreateInnerGraphics()
    End Sub

    Public Overrides Sub SetGraphics(ByVal g As Graphics)
      MyBase.SetGraphics(g)
      ' Only a Nothing Graphics goes on to flush the queued surfaces; a real one returns here.
      If g Is Nothing = False Then Return
      ReleaseOldGraphics()
    End Sub

    Public Overrides ReadOnly Property g() As Graphics
      Get
        If _gBitmap Is Nothing Then CreateInnerGraphics()

        Return _gBitmap
      End Get
    End Property
#End Region

#Region "Constructor Destructor Dispose()"
    Public Overrides Sub Dispose()
      If IsDisposed Then Return
      ReleaseCurGraphics()
      ReleaseOldGraphics()
      MyBase.Dispose()
    End Sub
#End Region


    Protected Overridable Function CreateInnerGraphics() As Graphics
      '
      ' check if Bounds have change and Bitmap is created
      '-------------------------------
      Dim rec As Rectangle = ClipRectangle
      Dim FractionBitmap As New Size(1, 1)
      ' The current surface is reused only if the bitmap has a defined format, its size equals the
      ' clip size plus 1x1 (a 100x50 clip needs 101x51) and its Graphics exists.
      If _BitmapToDraw Is Nothing = False AndAlso _
         _BitmapToDraw.PixelFormat <> Imaging.PixelFormat.Undefined AndAlso _
         _BitmapToDraw.Size = rec.Size + FractionBitmap _
      AndAlso _gBitmap Is Nothing = False Then
        Return _gBitmap
      End If

      '
      ' Create new Surface
      '----------------------------------
      If DALDATOR.Core.Classes.BitmapEx.IsNotEmptyOrNull(_BitmapToDraw) Then _
        _BitmapsToDelete.Add(_BitmapToDraw)
      If DALDATOR.Core.Classes.GraphicsEx.IsNullOrEmpty(_gBitmap) = False Then _
        _GraphicsToDelete.Add(_gBitmap)

      ' CreateSurface _BitmapToDraw & _gBitmap
      '------------------------------------
      If rec.Width < 1 OrElse rec.Height < 1 Then
        ' An empty or negative clip leaves no surface, so g returns Nothing; the previous objects
        ' are already queued for disposal.
        _BitmapToDraw = Nothing : _gBitmap = Nothing
        Return _gBitmap
      End If

      DALDATOR.Core.Classes.BitmapEx.Create(_BitmapToDraw, rec.Size + FractionBitmap, Imaging.PixelFormat.Format24bppRgb)
      _gBitmap = Graphics.FromImage(_BitmapToDraw)
      _gBitmap.Clear(ClipBackColor)

      Using pen As New Pen(Color.Red)
        ' Each new surface is cleared with ClipBackColor and then gets a red frame around
        ' CarSysBounds.
        _gBitmap.DrawRectangle(pen, CarSysBounds)
      End Using

      Return _gBitmap
    End Function

    Private Sub ReleaseCurGraphics()
      If _gBitmap Is Nothing = False Then _gBitmap.Dispose()
      _gBitmap = Nothing
      DALDATOR.Core.Classes.BitmapEx.Delete(_BitmapToDraw)
    End Sub
    Private Sub ReleaseOldGraphics()
      ' Delete old Surface
      '------------------------------
      For Each b As Bitmap In _BitmapsToDelete
        ' Skips the bitmap still in use so the live surface is not disposed.
        If b Is Nothing OrElse b Is _BitmapToDraw Then Continue For
        b.Dispose()
      Next
      _BitmapsToDelete.Clear()

      For Each g As Graphics In _GraphicsToDelete
        If g Is Nothing OrElse g Is _gBitmap Then Continue For
        g.Dispose()
      Next
      _GraphicsToDelete.Clear()
    End Sub

  End Class

End Namespace
