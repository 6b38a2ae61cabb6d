' Makes a resized copy of a source bitmap and keeps it as the current bitmap. Each new copy
' replaces and deletes the one before. CreateBitmap returns the copy through vDestBitmap and also
' keeps it. The caller's bitmap therefore becomes invalid after the next CreateBitmap,
' DeleteBitmap or Dispose. The owner control is only stored and handed back.
Imports DALDATOR.Framework.Core.INTERFACEs
Imports System.Drawing
Imports System.Windows.Forms

Namespace Classes
    Public Class BitmapMarshalEx : Implements IBitmapEx_OldVer



        Private WithEvents _vOwner As Control
        Private _vBitmapCur As Bitmap
        ''' <summary>
        ''' Holds the copy that the next CreateBitmap will delete. After each successful call it
        ''' points at the same bitmap as _vBitmapCur.
        ''' </summary>
        Private _vBitmapOld As Bitmap
        Private _vSavedSize As Size

        Public Sub New()
            CreateNewInstance(Nothing)
        End Sub

        Public Sub New(ByRef vOwner As Control)
            CreateNewInstance(vOwner)
        End Sub

        Private Sub CreateNewInstance(ByRef vOwner As Control)
            _vIsDisposed = False
            _vOwner = vOwner
            _vBitmapCur = Nothing
            _vBitmapOld = Nothing
        End Sub

        Public Sub CreateBitmap(ByRef vSourceBitmap As Bitmap, ByRef vDestBitmap As Bitmap, ByVal vSize As Size) Implements IBitmapEx_OldVer.CreateBitmap
            Dim vBitmap As Bitmap = Nothing
            Try
                BitmapEx.Copy(vSourceBitmap, vBitmap, vSize, Enums.BitmapCopyMode.Marshel)
                ' The old copy is deleted only after the new copy succeeds. If Copy throws, the
                ' catch deletes the partial copy and the previous bitmap stays current.
                BitmapEx.Delete(_vBitmapOld)

                _vBitmapCur = vBitmap
                vDestBitmap = _vBitmapCur
                _vBitmapOld = _vBitmapCur

                ' Clearing the local means nothing is left for the catch to delete once ownership
                ' has passed to the fields.
                vBitmap = Nothing

            Catch ex As Exception
                BitmapEx.Delete(vBitmap)
                ' Rethrows the same exception object to the caller after cleanup.
                Throw ex
            End Try
        End Sub

        Public Sub DeleteBitmap() Implements IBitmapEx_OldVer.DeleteBitmap
            BitmapEx.Delete(_vBitmapOld)
            BitmapEx.Delete(_vBitmapCur)
        End Sub

        Public ReadOnly Property Owner() As Control Implements IBitmapEx_OldVer.Owner
            Get
                Return Me._vOwner
            End Get
        End Property

        Public ReadOnly Property Bitmap() As Bitmap Implements IBitmapEx_OldVer.Bitmap
            Get
                Return _vBitmapCur
            End Get
        End Property

#Region "IDisposable Support &"
        Private _vIsDisposed As Boolean  ' To detect redundant calls
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Me._vIsDisposed = False Then
                If disposing Then

                    ' Drops the control reference before the bitmaps are released.
                    _vOwner = Nothing
                    DeleteBitmap()

                End If

            End If
            Me._vIsDisposed = True
        End Sub

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region
    End Class
End Namespace
