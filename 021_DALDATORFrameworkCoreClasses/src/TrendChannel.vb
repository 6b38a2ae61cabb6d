' Draws a trend channel into a cached bitmap that is either extended segment by segment as samples
' arrive or rebuilt from scratch. SetSample appends the current point to a temporary list and
' marks the image for refresh. Refresh, on the UI thread, calls RefreshImage, which draws only the
' new segment when samples are pending and no invalidation happened, and otherwise redraws the
' whole channel. InvalidateImage, raised by visibility, range and clipboard changes, forces that
' full redraw. SetSample and RefreshImage share the point list and flags under SyncLock Me.
Option Explicit On
Option Strict On
Imports System.ComponentModel
Imports System.Drawing.Imaging

Imports DALDATOR.Framework.Core.Structures
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.EventArgs
Imports System.Drawing

Namespace DALDATOR.Framework.Core.Classes
   <Serializable()>
   Public Class TrendChannel
      Inherits OsiChannel
      Implements ITrendChannel

      Sub New()
         SetRangeXgridCount(3)
      End Sub


      ''' <summary>
      ''' IsDisposing makes InvalidateImage return early while teardown raises events; the Finally
      ''' still runs the base disposal and resets the flag if releasing fails.
      ''' </summary>
      Protected Overrides Sub Dispose(ByVal disposing As Boolean)
         If Not IsDisposed Then
            Me.IsDisposing = True
            Try
               clearTempPointList()

               releaseImage()

            Finally
               MyBase.Dispose(disposing)
               Me.IsDisposing = False
            End Try
         End If
      End Sub

      Private Sub TrendChannel_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
         InvalidateImage()
      End Sub


      ''' <summary>
      ''' With no pending samples and no points there is nothing to redraw, so the change is
      ''' ignored.
      ''' </summary>
      Private Sub TrendChannel__RangeTotalChanged(ByVal sender As Object, ByVal e As AxisEventArgs) Handles Me._RangeTotalChanged
         If Me._sampling OrElse Me.PointCount <> 0 Then
            Me.InvalidateImage()
         End If
      End Sub

      Private Sub TrendChannel__RangeXcountedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me._RangeXcountedChanged
         Me.InvalidateImage()
      End Sub

      Private _pListF As List(Of OsiPointF) = New List(Of OsiPointF)
      Private _sampling As Boolean
      ''' <summary>
      ''' MyBase.SetSample runs first because the stored point is xCur, yCur, read afterwards. If a
      ''' draw happened since the last sample, the list is first cut back to its last point, so the
      ''' new segment starts where the drawn one ended.
      ''' </summary>
      Public Overrides Sub SetSample(ByVal vSampleDate As Date, ByVal sampleValue As Single)

         MyBase.SetSample(vSampleDate, sampleValue)

         SyncLock Me
            tryClearTempPointListWhileSampling()

            _pListF.Add(New OsiPointF(xCur, yCur))
            _sampling = True
            Me._refreshImageRequired = True
         End SyncLock

      End Sub

      ''' <summary>
      ''' Calls from another thread are re-sent to the UI thread with Invoke, but only once the
      ''' control has a top-level control; otherwise nothing happens.
      ''' </summary>
      Public Overrides Sub Refresh()
         If InvokeRequired Then
            Try
               If Not Me.TopLevelControl Is Nothing Then
                  Me.Invoke(New System.Threading.ThreadStart(AddressOf Me.Refresh))
               End If
            Catch e As Exception
               DALDATOR.Framework.Basics.HandleException(Me, e)
            End Try
            Return
         End If

         If _refreshImageRequired Then
            Me.RefreshImage()
            ' The flag stays set while no bitmap exists, so a later Refresh tries again.
            _refreshImageRequired = Me.Image Is Nothing
         End If

         MyBase.Refresh()

      End Sub


      ''' <summary>_invalidateCalled</summary>
      Private _invalidateCalled As Boolean

      ''' <summary>
      ''' _invalidateCalled makes the next RefreshImage redraw everything even with samples pending;
      ''' Image is Nothing until then.
      ''' </summary>
      Public Overridable Sub InvalidateImage()

         If Me.IsDisposed OrElse Me.IsDisposing Then Return

         Me._invalidateCalled = True
         Me._refreshImageRequired = True

         Me.releaseImage()

      End Sub

      ''' <summary>_refreshImageRequired</summary>
      Private _refreshImageRequired As Boolean
      Public ReadOnly Property RefreshImageRequired() As Boolean
         Get

            Return Me._refreshImageRequired

         End Get
      End Property


      ''' <summary>Bild aktualisieren</summary>
      Public Function RefreshImage() As Bitmap
         Dim s = Me.CarSysBounds
         ' CUShort throws OverflowException for sizes outside 0 to 65535.
         Return RefreshImage(CUShort(s.Width), CUShort(s.Height))
      End Function

      ''' <summary>Bild aktualisieren</summary>
      Protected Friend Function RefreshImage(imageWidth As UShort, imageHeight As UShort) As Bitmap
         ' The field is passed ByRef, so a bitmap created or released below is stored back into
         ' _Image.
         Return RefreshImage(Me._Image, imageWidth, imageHeight)
      End Function

      ''' <summary>Bild aktualisieren</summary>
      Public Overridable Function RefreshImage(ByRef image As Bitmap, imageWidth As UShort, imageHeight As UShort) As Bitmap

         ' Both flags are read and reset before any early return, so even a zero-size call
         ' consumes a pending sample or invalidation and returns Nothing.
         SyncLock Me
            Dim orgGraphics As Graphics = Me.g
            Dim gr As Graphics = Nothing
            Dim channel = Me

            Dim addIncremental = Me._sampling
            Me._sampling = False

            Dim invalidate = Me._invalidateCalled
            Me._invalidateCalled = False

            Try
               If imageWidth < 1 Then
                  Me.releaseImage(image)
                  Return image
               End If

               If imageHeight < 1 Then
                  Me.releaseImage(image)
                  Return image
               End If

               ' A full redraw starts on a new transparent bitmap; an incremental draw paints over
               ' the old one.
               If Not addIncremental Then

                  Me.releaseImage(image)

               End If

               Try
                  If Basics.BitmapEx.IsEmptyOrNull(image) Then
                     image = CreateTransparentImage(imageWidth, imageHeight)
                  End If

               Catch ex As Exception
                  Return Nothing
               End Try

               gr = Graphics.FromImage(image)

               ' The channel draws through its own graphics object, so it is pointed at the bitmap
               ' here and restored in Finally.
               Me.SetGraphics(gr)

               If Not invalidate AndAlso addIncremental Then
                  ' A segment needs two points. With one point nothing is drawn and
                  ' _pList_mustCleared stays unset, so points accumulate. Example: after a draw
                  ' the list [p1..p9] is trimmed by the next SetSample to [p9] plus p10, giving
                  ' one segment.
                  If Me._pListF.Count < 2 Then
                     Return image
                  End If
                  channel.DrawPoints(Me._pListF.ToArray(), channel.Pen, Me.RangeXstepped, Me.PointMarked, Me.Flags, DirectCast(Me, DaldatorCarSystemControl).Font, True)
               Else

                  Me.DrawChannel()

               End If

               Me._pList_mustCleared = True

            Finally

               If gr IsNot Nothing Then
                  gr.Dispose()
               End If

               If orgGraphics IsNot Nothing Then
                  Me.SetGraphics(orgGraphics)
               End If

               gr = Nothing
               orgGraphics = Nothing
               channel = Nothing

            End Try
            Return image

         End SyncLock
      End Function

      ''' <summary>_Image</summary>
      Private _Image As Bitmap = Nothing

      Public ReadOnly Property Image() As Bitmap
         Get

            Return Me._Image

         End Get
      End Property

      ''' <summary>Bild freigeben (nicht nur _Image!!)</summary>
      Private Sub releaseImage()
         Me.releaseImage(_Image)

      End Sub

      ''' <summary>Bild freigeben (nicht nur _Image!!)</summary>
      Private Sub releaseImage(ByRef imageToRelease As Bitmap)
         ' Errors from Delete are swallowed and the reference is cleared in every case.
         Try
            Basics.BitmapEx.Delete(imageToRelease)
            imageToRelease = Nothing

         Catch ex As Exception

         Finally
            imageToRelease = Nothing

         End Try
      End Sub


      Public Sub DrawImage()


         Dim img = Me.Image

         ' The bitmap is scaled into a rectangle at the origin with the current CarSysBounds size.
         If Not Basics.BitmapEx.IsEmptyOrNull(img) AndAlso Me.Visible Then

            With Me.CarSysBounds
               g.DrawImage(Me.Image, New Rectangle(0, 0, .Width, .Height))
            End With
         End If

      End Sub

      ''' <summary>
      ''' ClearClipBoard
      ''' </summary>
      Public Overrides Sub ClearClipBoard()

         MyBase.ClearClipBoard()

         Me.InvalidateImage()

      End Sub

      ''' <summary>
      ''' clearTempPointList
      ''' </summary>
      Friend Sub clearTempPointList()
         If _pListF IsNot Nothing Then
            _pListF.Clear()
         End If
         _pListF = Nothing
         _pListF = New List(Of OsiPointF)

      End Sub

      ''' <summary>
      ''' clearTempPointListWhileSampling
      ''' </summary>
      Private Sub clearTempPointListWhileSampling()

         ' An empty list stays empty; otherwise only the last point survives as the start of the
         ' next segment.
         If Me._pListF.Count = 0 Then
            Me.clearTempPointList()
            Return
         End If

         Dim lastPoint = Me._pListF(Me._pListF.Count - 1)

         Me.clearTempPointList()
         Me._pListF.Add(lastPoint)

      End Sub

      Private Sub tryClearTempPointListWhileSampling()
         If Me._pList_mustCleared Then
            Me._pList_mustCleared = False
            Me.clearTempPointListWhileSampling()
         End If
      End Sub

      Public Overrides Function ToString() As String


         If String.IsNullOrEmpty(RangeYtext) Then Return " "

         Return RangeYtext

      End Function

      Protected Overrides ReadOnly Property rangeXwidthWhenCounted As Integer
         Get

            ' n points span n-1 steps, so 5 samples give 4; with no points the result is -1.
            Return PointCount - 1

         End Get
      End Property

   End Class
End Namespace
