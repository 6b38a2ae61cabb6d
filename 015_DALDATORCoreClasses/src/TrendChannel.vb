' Keeps one trend channel's drawing as a cached bitmap that the control composes with other
' channels. SetSample records each new point in a temporary list and flags the image for refresh.
' Refresh, on the UI thread, calls RefreshImage, which either extends the existing image with only
' the new points or redraws the whole channel on a fresh image. Once points are drawn,
' _pList_mustCleared makes the next sample trim the list to its last point, so each incremental
' draw starts where the previous one ended. The instance lock is held while the list or the image
' changes.
Imports System
Imports System.Collections.Generic
Imports System.Drawing
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Structures


<Serializable> _
Public Class TrendChannel : Inherits OsiChannel : Implements ITrendChannel

#Region " Declarations "

    ''' <summary>
    ''' Points sampled since the last image draw, in the channel's current coordinates. After a
    ''' draw, the next sample trims it to its last point.
    ''' </summary>
    Private _pListF As New List(Of OsiPointF)
    Private _Image As Bitmap = Nothing
    ''' <summary>
    ''' Set by SetSample and consumed by RefreshImage: a sampled image is kept and extended rather
    ''' than redrawn.
    ''' </summary>
    Private _sampling As Boolean
    ''' <summary>
    ''' Set by InvalidateImage; forces RefreshImage to draw the full channel once.
    ''' </summary>
    Private _invalidateCalled As Boolean
    Private _refreshImageRequired As Boolean
    ''' <summary>
    ''' Set after each drawing that completes, full or incremental; tells the next SetSample to trim
    ''' the temporary list.
    ''' </summary>
    Private _pList_mustCleared As Boolean

#End Region

#Region " Construction/Destruction "

    Public Sub New()
        MyBase.New()
        ' Trend channels start with three X grid lines.
        Me.SetRangeXgridCount(3)
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)

        If IsDisposed Then Exit Sub

        IsDisposing = True

        'Clean TempPointList
        clearTempPointList()

        'Clean Image
        releaseImage()

        MyBase.Dispose(disposing)
        IsDisposing = False
    End Sub

#End Region

#Region " Events "

    Private Sub TrendChannel_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        InvalidateImage()
    End Sub

    Private Sub TrendChannel__RangeTotalChanged(ByVal sender As Object, _
                                                ByVal e As DALDATOR.Core.EventArgs.AxisEventArgs) Handles Me._RangeTotalChanged
        ' While sampling, a range change always invalidates; otherwise it does so only once the
        ' channel holds points.
        If _sampling Then
            'nop
        Else
            If Me.PointCount = 0 Then Exit Sub
        End If
        InvalidateImage()
    End Sub

    Private Sub TrendChannel__RangeXcountedChanged(ByVal sender As Object, _
                                                   ByVal e As System.EventArgs) Handles Me._RangeXcountedChanged
        InvalidateImage()
    End Sub

#End Region


#Region " Sampling "

    ''' <summary>
    ''' Example: with list [p1], a refresh draws nothing because fewer than two points exist, and
    ''' the list is kept. The next sample gives [p1,p2], and that segment is drawn. The next sample
    ''' trims the list to [p2] and adds p3, so the line p2-p3 continues from the last drawn point.
    ''' </summary>
    Public Overrides Sub SetSample(ByVal vSampleDate As Date, ByVal sampleValue As Single) Implements INTERFACEs.ITrendChannel.SetSample
        MyBase.SetSample(vSampleDate, sampleValue)
        SyncLock Me
            'Clear Points Temporary
            Me.tryClearTempPointListWhileSampling()
            'handle TempPointList
            Me._pListF.Add(New OsiPointF(Me.xCur, Me.yCur))
            Me._sampling = True
            _refreshImageRequired = True
        End SyncLock
    End Sub

    Public Overrides Sub Refresh() Implements INTERFACEs.ITrendChannel.Refresh
        If Me.InvokeRequired Then
            Try
                If Me.TopLevelControl Is Nothing Then Exit Try
                Me.Invoke(New Threading.ThreadStart(AddressOf Refresh))
            Catch ex As Exception
                Basics.HandleException(Me, ex)
            End Try
        Else
            If _refreshImageRequired Then
                RefreshImage()
                ' The flag stays set when no image came out, such as at zero size or after a
                ' failed bitmap creation, so the next Refresh tries again.
                _refreshImageRequired = (Image Is Nothing)
            End If
            MyBase.Refresh()
        End If
    End Sub

#End Region

#Region " Image handling "

    Public Overridable Sub InvalidateImage() Implements INTERFACEs.ITrendChannel.InvalidateImage
        If IsDisposed Then Exit Sub
        If IsDisposing Then Exit Sub
        ' Only sets flags and drops the cached image; the redraw happens on the next RefreshImage.
        ' The image is dropped under the lock RefreshImage holds while it draws on it.
        _invalidateCalled = True
        _refreshImageRequired = True
        SyncLock Me
            releaseImage()
        End SyncLock
    End Sub

    Public Function RefreshImage() As System.Drawing.Bitmap Implements INTERFACEs.ITrendChannel.RefreshImage
        With Me.CarSysBounds
            Return RefreshImage(CUShort(.Width), CUShort(.Height))
        End With
    End Function

    Protected Friend Function RefreshImage(ByVal imageWidth As UInt16, _
                                           ByVal imageHeight As UInt16) As Drawing.Bitmap
        Return RefreshImage(_Image, imageWidth, imageHeight)
    End Function

    ''' <summary>
    ''' Both flags are read and cleared under the lock, so samples or invalidations that arrive
    ''' later are handled by the next call.
    ''' </summary>
    Public Overridable Function RefreshImage(ByRef image As Bitmap, _
                                             ByVal imageWidth As UInt16, _
                                             ByVal imageHeight As UInt16) As Drawing.Bitmap
        SyncLock Me
            Dim tmpGraphics As System.Drawing.Graphics = g
            Dim newGraphics As System.Drawing.Graphics = Nothing
            Dim _osiChannel As OsiChannel = Me

            Dim wasSampling As Boolean = _sampling
            _sampling = False

            Dim wasInvalidateCalled As Boolean = _invalidateCalled
            _invalidateCalled = False

            Try
                ' A zero width or height releases the image and returns Nothing.
                If imageWidth < 1 Then
                    releaseImage(image)
                    Return image
                End If
                If imageHeight < 1 Then
                    releaseImage(image)
                    Return image
                End If
                If Me.PointCount <> 0 Then
                    Dim isVisible As Boolean = Me.Visible
                End If

                ' Without new samples, the image is discarded and redrawn in full; with samples,
                ' the existing image is kept for extending.
                If wasSampling Then
                    'nop
                Else
                    'Clean Image
                    releaseImage(image)
                End If

                Try

                    If BitmapEx.IsEmptyOrNull(image) Then image = CreateTransparentImage(imageWidth, imageHeight)

                Catch ex As Exception
                    ' A failed bitmap creation returns Nothing; Finally still restores the
                    ' previous graphics.
                    Return Nothing
                End Try

                newGraphics = Graphics.FromImage(image)
                Me.SetGraphics(newGraphics)

                ' Invalidation wins over sampling. InvalidateImage has already released the image,
                ' so the whole channel is drawn on the new bitmap.
                If wasInvalidateCalled Then
                    _osiChannel.DrawChannel()
                ElseIf wasSampling Then
                    'drawing sampled points and connecting lines
                    If _pListF.Count < 2 Then Return image

                    ' Reached only with two or more points. A single point returns earlier without
                    ' setting _pList_mustCleared, so it stays as the start of the next segment.
                    _osiChannel.DrawPoints(_pListF.ToArray, _
                                           _osiChannel.Pen, _
                                           Me.RangeXstepped, _
                                           Me.PointMarked, _
                                           Me.Flags, _
                                           Me.Font, _
                                           True)
                Else
                    _osiChannel.DrawChannel()
                End If


                _pList_mustCleared = True

            Finally
                If Not newGraphics Is Nothing Then newGraphics.Dispose()


                ' g is pointed back at its previous graphics, so later drawing does not target the
                ' disposed image graphics.
                If Not tmpGraphics Is Nothing Then Me.SetGraphics(tmpGraphics)

                newGraphics = Nothing
                tmpGraphics = Nothing
                _osiChannel = Nothing
            End Try

            Return image
        End SyncLock
    End Function

    Private Sub releaseImage()
        releaseImage(_Image)
    End Sub

    ''' <summary>
    ''' Deletes through BitmapEx and always leaves the caller's reference Nothing; errors from the
    ''' delete are swallowed.
    ''' </summary>
    Private Sub releaseImage(ByRef imageToRelease As Bitmap)
        Try
            BitmapEx.Delete(imageToRelease)
            imageToRelease = Nothing
        Catch ex As Exception
        Finally
            imageToRelease = Nothing
        End Try
    End Sub

    ' Draw the channel image to the control
    Public Sub DrawImage() Implements INTERFACEs.ITrendChannel.DrawImage
        If BitmapEx.IsEmptyOrNull(Me.Image) Then Exit Sub
        If Not Me.Visible Then Exit Sub
        With Me.CarSysBounds
            g.DrawImage(Image, New Rectangle(0, 0, .Width, .Height))
        End With
    End Sub


#End Region

    Public Overrides Sub ClearClipBoard()
        MyBase.ClearClipBoard()
        InvalidateImage()

    End Sub

    Friend Sub clearTempPointList()
        If Not _pListF Is Nothing Then _pListF.Clear()
        _pListF = Nothing
        _pListF = New List(Of OsiPointF)
    End Sub

    ''' <summary>
    ''' Keeps only the last point, so the next drawn segment joins the previous one; an empty list
    ''' stays empty.
    ''' </summary>
    Private Sub clearTempPointListWhileSampling()
        Dim _pListF_lastItem As OsiPointF
        If (Me._pListF.Count = 0) Then
            clearTempPointList()
        Else
            _pListF_lastItem = Me._pListF(Me._pListF.Count - 1)
            clearTempPointList()
            _pListF.Add(_pListF_lastItem)
        End If
    End Sub

    Private Sub tryClearTempPointListWhileSampling()
        If Not _pList_mustCleared Then Exit Sub
        _pList_mustCleared = False
        clearTempPointListWhileSampling()
    End Sub

#Region " ITrendChannel "

    Public ReadOnly Property Image() As Bitmap Implements ITrendChannel.Image
        <DebuggerNonUserCode()> _
        Get
            Return _Image
        End Get
    End Property

    Public ReadOnly Property RefreshImageRequired() As Boolean Implements ITrendChannel.RefreshImageRequired
        <DebuggerNonUserCode()> _
        Get
            Return _refreshImageRequired
        End Get
    End Property

    ''' <summary>
    ''' The counted X width is the number of intervals between points: 10 points give 9, and an
    ''' empty channel gives -1.
    ''' </summary>
    Protected Overrides ReadOnly Property rangeXwidthWhenCounted() As Integer
        Get
            Return Me.PointCount - 1
        End Get
    End Property

#End Region
    Public Overrides Function ToString() As String
        ' An empty or missing RangeYtext gives a single space rather than an empty string.
        If String.IsNullOrEmpty(RangeYtext) Then Return " "
        Return RangeYtext
    End Function

End Class
