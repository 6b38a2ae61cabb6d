' Makes a new copy of the source bitmap on every CreateBitmap call, using BitmapEx.Copy in its
' marshal copy mode, and hands that copy to the caller. The previous copy is deleted only after
' the new copy succeeds, so a failed copy leaves the last result in place. A partly made copy is
' deleted before the exception is rethrown. After success, both fields and the caller's variable
' refer to the same bitmap, which DeleteBitmap and Dispose later pass to BitmapEx.Delete.
Namespace Classes

  Public Class BitmapMarshalEx : Implements DALDATOR.Core.INTERFACEs.IBitmapEx_OldVer : Implements IDisposable

#Region " -=< Construction >= "

    Sub New()
      CreateNewInstance()
    End Sub

    Sub New(ByRef vOwner As Windows.Forms.Control)
      CreateNewInstance(vOwner)
    End Sub

    Private Sub CreateNewInstance(Optional ByRef vOwner As Windows.Forms.Control = Nothing)

      _vIsDisposed = False
      _vOwner = vOwner
      _vBitmapCur = Nothing
      _vBitmapOld = Nothing

    End Sub

#End Region

#Region " -=< Methods - public >= "

    Sub CreateBitmap(ByRef vSourceBitmap As Bitmap, ByRef vDestBitmap As Bitmap, ByVal vSize As Size) Implements INTERFACEs.IBitmapEx_OldVer.CreateBitmap

      Dim vBitmap As Bitmap = Nothing

      Try
        BitmapEx.Copy(vSourceBitmap, vBitmap, vSize, Enums.BitmapCopyMode.Marshel)
        BitmapEx.Delete(_vBitmapOld)

        _vBitmapCur = vBitmap
        ' The caller now shares this bitmap with the fields, so it remains in use until
        ' DeleteBitmap or the next successful call hands it to BitmapEx.Delete.
        vDestBitmap = _vBitmapCur
        _vBitmapOld = _vBitmapCur

        ' Ownership has moved to the fields, so the local no longer refers to the new bitmap.
        vBitmap = Nothing   ' set to nothing to avoid runtime error

      Catch vEx As Exception
        BitmapEx.Delete(vBitmap)
        Throw vEx
      End Try

    End Sub

    ''' <summary>
    ''' After a successful CreateBitmap both fields hold the same bitmap, so that object reaches
    ''' BitmapEx.Delete from each field.
    ''' </summary>
    Public Sub DeleteBitmap() Implements INTERFACEs.IBitmapEx_OldVer.DeleteBitmap
      BitmapEx.Delete(_vBitmapOld)
      BitmapEx.Delete(_vBitmapCur)
    End Sub

#End Region

#Region " -=< Properties - private >= "

    Private WithEvents _vOwner As Windows.Forms.Control
    Private _vBitmapCur As Bitmap
    Private _vBitmapOld As Bitmap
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
        Return _vBitmapCur
      End Get
    End Property

#End Region

#Region " -=< IDisposable Support >= "

    ' IDisposable overrides
    Private _vIsDisposed As Boolean                                 ' To detect redundant calls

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
