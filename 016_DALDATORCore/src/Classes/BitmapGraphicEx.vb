' Keeps one owned Bitmap with a Graphics drawn on it, and copies a source bitmap through
' BitmapEx.Copy using that Graphics. CreateBitmap rebuilds the pair when no Graphics exists, when
' the caller passes no destination, or when a positive size differs from the saved one.
' CreateMyGraphics first calls DeleteBitmap, so the previous pair is disposed before a new pair is
' made. The owner control is only stored and returned, and Dispose drops it and releases the pair.
Namespace Classes

  Public Class BitmapGraphicEx : Implements DALDATOR.Core.INTERFACEs.IBitmapEx_OldVer : Implements IDisposable

#Region " -=< Construction >= "

    Sub New()
      CreateNewInstance()
    End Sub

    Sub New(ByRef vOwner As Windows.Forms.Control)
      CreateNewInstance(vOwner)
    End Sub

    ''' <summary>
    ''' Both constructors end here, so nothing is allocated until the first CreateBitmap call.
    ''' </summary>
    Private Sub CreateNewInstance(Optional ByRef vOwner As Windows.Forms.Control = Nothing)

      _vIsDisposed = False
      _vOwner = vOwner
      _vGraphics = Nothing

    End Sub

#End Region

#Region " -=< Methods - public >= "

    ''' <summary>
    ''' Through ByRef the caller's variable and _vBitmap end up as the same object, and _vSavedSize
    ''' becomes the size that later calls compare against.
    ''' </summary>
    Private Sub CreateMyGraphics(ByRef vBitmap As Bitmap, ByVal vSize As Size)

      'delete the old bitmap to avoid overflow
      Me.DeleteBitmap()

      'create new bitmap and graphics for the source
      vBitmap = New Bitmap(vSize.Width, vSize.Height)
      _vBitmap = vBitmap
      _vGraphics = Graphics.FromImage(vBitmap)
      _vSavedSize = vSize

    End Sub

    Sub CreateBitmap(ByRef vSourceBitmap As Bitmap, ByRef vDestBitmap As Bitmap, ByVal vSize As Size) Implements INTERFACEs.IBitmapEx_OldVer.CreateBitmap

      If _vGraphics Is Nothing Then
        CreateMyGraphics(vDestBitmap, vSize)
      ElseIf vDestBitmap Is Nothing Then
        CreateMyGraphics(vDestBitmap, vSize)
      Else
        ' A zero or negative width or height keeps the old bitmap and Graphics.
        If vSize.Width > 0 Then
          If vSize.Height > 0 Then
            ' With 320x240 saved, a request for 640x480 rebuilds the pair, while 320x240 again
            ' reuses the existing bitmap and Graphics.
            If vSize <> _vSavedSize Then CreateMyGraphics(vDestBitmap, vSize)
          End If
        End If
      End If

      ' first time: create our bitmap and a bitmap for later predictions
      BitmapEx.Copy(vSourceBitmap, vDestBitmap, vSize, _vGraphics)

    End Sub

    ''' <summary>
    ''' Each object is disposed only if present, so a repeated call does nothing. The saved size is
    ''' kept, but the cleared Graphics makes the next CreateBitmap rebuild anyway.
    ''' </summary>
    Public Sub DeleteBitmap() Implements INTERFACEs.IBitmapEx_OldVer.DeleteBitmap

      If Not _vBitmap Is Nothing Then
        _vBitmap.Dispose()
        _vBitmap = Nothing
      End If
      If Not _vGraphics Is Nothing Then
        _vGraphics.Dispose()
        _vGraphics = Nothing
      End If

    End Sub

#End Region

#Region " -=< Properties - private >= "

    Private WithEvents _vOwner As Windows.Forms.Control

    Private _vBitmap As Bitmap
    Private _vGraphics As Graphics
    Private _vSavedSize As Size

#End Region

#Region " -=< Mapped Properties - public >= "

    Public ReadOnly Property Owner() As Windows.Forms.Control Implements INTERFACEs.IBitmapEx_OldVer.Owner
      Get
        Return _vOwner
      End Get
    End Property

    Public ReadOnly Property Bitmap() As Bitmap Implements INTERFACEs.IBitmapEx_OldVer.Bitmap
      Get
        Return _vBitmap
      End Get
    End Property

#End Region

#Region " -=< IDisposable Support >= "

    ' IDisposable overrides
    Private _vIsDisposed As Boolean                                 ' To detect redundant calls

    ''' <summary>
    ''' Only a call with disposing True releases the owner and the bitmap pair, yet the flag is set
    ''' either way, so any later call does nothing.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)

      If Not _vIsDisposed Then
        If disposing Then
          _vOwner = Nothing
          DeleteBitmap()
        End If
      End If
      _vIsDisposed = True

    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose

      Dispose(True)
      GC.SuppressFinalize(Me)

    End Sub

#End Region

  End Class

End Namespace
