' Keeps a list of bitmap holders that implement IBitmapEx_OldVer, found by the Name of the control
' that owns each one. DeleteBitmap looks up the first entry whose owner has a matching Name and
' tells it to delete its bitmap. Dispose disposes every entry, empties the list and raises
' _EDisposed. Two private handlers pass copied and deleted notifications on through the manager's
' own events.
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.INTERFACEs

Namespace Classes
    Public NotInheritable Class BitmapManagerEx
        Inherits CollectionBase
        Implements IDisposable
        Public Event _EBitmapCopyed(ByVal owner As Object, ByVal e As EventArgs)
        Public Event _EBitmapDeleted(ByVal owner As Object, ByVal e As EventArgs)
        Public Event _EDisposed(ByVal sender As Object, ByVal e As EventArgs)
        Private _vIsDisposed As Boolean = False

        Private Sub BitmapEx_EBitmapCopyed(ByVal sender As Object, ByVal e As System.EventArgs)
            RaiseEvent _EBitmapCopyed(sender, e)
        End Sub

        Private Sub BitmapEx_EBitmapDeleted(ByVal sender As Object, ByVal e As System.EventArgs)
            RaiseEvent _EBitmapDeleted(sender, e)
        End Sub


        Public Sub New()

        End Sub

        Public Sub CreateBitmap(ByRef vOwner As Control, ByRef vBitmapSource As Bitmap, ByRef vBitmapDes As Bitmap, ByVal vSize As Size, ByVal vCopyMode As BitmapCopyMode)
        End Sub

        ''' <summary>
        ''' If no entry's owner has the same Name, nothing happens and no error is raised.
        ''' </summary>
        Public Sub DeleteBitmap(ByRef vOwner As Control)
            Dim vControl As INTERFACEs.IBitmapEx_OldVer = Search(vOwner)
            If vControl IsNot Nothing Then
                vControl.DeleteBitmap()
            End If
        End Sub
        ''' <summary>
        ''' Matches on control Name rather than on the instance, so two different controls with the
        ''' same Name share one entry. The first match in list order wins.
        ''' </summary>
        Private Function Search(ByVal Owner As Control) As INTERFACEs.IBitmapEx_OldVer
            For Each vControl As INTERFACEs.IBitmapEx_OldVer In Me.List
                If vControl.Owner.Name = Owner.Name Then
                    Return vControl
                End If
            Next
            Return Nothing
        End Function
#Region " IDisposable Support "
        ''' <summary>
        ''' Check if is Disposed
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property IsDisposed() As Boolean
            Get
                Return _vIsDisposed
            End Get
        End Property
        ''' <summary>
        ''' Dispose this object
        ''' </summary>
        ''' <param name="disposing"></param>
        ''' <remarks></remarks>
        Protected Sub Dispose(ByVal disposing As Boolean)
            ' The flag is set only inside the disposing branch, so a second Dispose call does
            ' nothing. Dispose(False) leaves the manager not disposed.
            If Not Me._vIsDisposed Then
                If disposing Then
                    Dim vcount As Integer
                    Dim vControl As IBitmapEx_OldVer
                    ' Each entry is disposed before Clear empties the list, so the manager cleans
                    ' up the items it holds and does not just drop them.
                    For vcount = 0 To List.Count - 1
                        vControl = CType(List.Item(vcount), IBitmapEx_OldVer)
                        vControl.Dispose()
                    Next
                    Clear()
                    _vIsDisposed = True
                    RaiseEvent _EDisposed(Me, New EventArgs)
                End If
            End If
        End Sub
        ''' <summary>
        ''' release the object from memory
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region
    End Class
End Namespace
