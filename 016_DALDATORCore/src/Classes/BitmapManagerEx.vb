' Keeps a list of bitmap helpers, each tied to an owning control, and lets callers delete or
' dispose them as a group. Lookups go through Search, which matches entries by the owning
' control's Name, so DeleteBitmap acts on the first entry whose owner has that name. Disposing the
' manager disposes every stored entry, empties the list and raises _EDisposed once.
Imports System.Drawing
Imports System.Windows.Forms

Namespace Classes
    Public NotInheritable Class BitmapManagerEx
        Inherits CollectionBase
        Implements IDisposable


#Region " Event "

        Public Event _EBitmapCopyed(ByVal owner As Object, ByVal e As System.EventArgs)
        Public Event _EBitmapDeleted(ByVal owner As Object, ByVal e As System.EventArgs)
        Public Event _EDisposed(ByVal sender As Object, ByVal e As System.EventArgs)

#End Region

#Region " Handlers "

        ''' <summary>
        ''' Re-raises an entry's copy notification from the manager, passing the original sender and
        ''' arguments through unchanged.
        ''' </summary>
        Private Sub BitmapEx_EBitmapCopyed(ByVal sender As Object, ByVal e As System.EventArgs)
            RaiseEvent _EBitmapCopyed(sender, e)
        End Sub

        Private Sub BitmapEx_EBitmapDeleted(ByVal sender As Object, ByVal e As System.EventArgs)
            RaiseEvent _EBitmapDeleted(sender, e)
        End Sub

#End Region

#Region " Ctor/Dtor "

        Public Sub New()
        End Sub

#End Region

#Region " Function/Sub "

        Public Sub CreateBitmap(ByRef vOwner As Control, ByRef vBitmapSource As Bitmap, ByRef vBitmapDes As Bitmap, ByVal vSize As Size, ByVal vCopyMode As Enums.BitmapCopyMode)

        End Sub

        Public Sub DeleteBitmap(ByRef vOwner As Control)
            Dim loBitmapEx As INTERFACEs.IBitmapEx_OldVer = Search(vOwner)
            If Not loBitmapEx Is Nothing Then
                loBitmapEx.DeleteBitmap()
            End If
        End Sub

        ''' <summary>
        ''' Scans in list order and returns the first match, or Nothing when no entry's owner has
        ''' the same Name, so two controls with equal names cannot be told apart here.
        ''' </summary>
        Private Function Search(ByVal Owner As Control) As INTERFACEs.IBitmapEx_OldVer
            For Each loBitmapEx As INTERFACEs.IBitmapEx_OldVer In List
                If loBitmapEx.Owner.Name = Owner.Name Then
                    Return loBitmapEx
                End If
            Next
            Return Nothing
        End Function

#End Region

#Region " IDisposable "

        Private _vIsDisposed As Boolean = False

        Public ReadOnly Property IsDisposed() As Boolean
            Get
                Return _vIsDisposed
            End Get
        End Property

        ''' <summary>
        ''' Only the disposing path does any work: a call with False leaves the entries and the flag
        ''' as they are. Once the flag is set, later calls do nothing, so _EDisposed fires at most
        ''' once.
        ''' </summary>
        Protected Sub Dispose(ByVal disposing As Boolean)

            If Not Me._vIsDisposed Then

                If disposing Then
                    Dim loBitmapEx As INTERFACEs.IBitmapEx_OldVer
                    For Li As Integer = 0 To List.Count - 1
                        loBitmapEx = List.Item(Li)
                        loBitmapEx.Dispose()
                    Next

                    Me.Clear()

                    Me._vIsDisposed = True

                    RaiseEvent _EDisposed(Me, New System.EventArgs)

                End If

            End If

        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose

            Me.Dispose(True)
            GC.SuppressFinalize(Me)

        End Sub

#End Region

    End Class
End Namespace
