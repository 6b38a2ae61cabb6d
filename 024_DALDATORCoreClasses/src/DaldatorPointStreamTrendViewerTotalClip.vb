' Renders a small overview image of the explorer's selected viewer, limited to the channels of one
' Unique state, and draws the viewer's zoom window over it. The explorer's selection events set
' the viewer. Viewer events (paint, load end, total clip visibility) call SetStateClipImage, which
' builds either a copy of the channels or an empty gradient and stores it through
' setImage_totalClip_emptyClip. Only a real clip raises _TotalClipImageChanged. Two controls
' linked as secondary total clips listen to each other, so each one paints its partner's clip
' faded behind its own. Painting stacks background, clip and zoom frame in that order.
Option Explicit On
Option Strict On

Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.Constants
Imports DALDATOR.Core.EventArgs
Imports DALDATOR.Core

Partial Public Class DaldatorPointStreamTrendViewerTotalClip
    Inherits DaldatorZoomViewer

#Region " CTOR "

    ''' <summary>
    ''' The name comes from the runtime type, so a derived control is named after its own class.
    ''' </summary>
    Sub New()

        Me.BackColor = Color.White
        Me.Name = Me.GetType.Name
        Me.SizeMode = PictureBoxSizeMode.StretchImage

        Me._data_RangeCollectionY = New List(Of RangeF)
        Me._data_VisibleCollection = New List(Of Boolean)
        Me._data_ColorCollection = New List(Of Color)

    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Repeated Dispose calls stop here, and so does the finalizer, whose thread must not raise
        ' the image events nor refresh the partner. The background image is only dropped, not
        ' deleted, because it is the partner's own TotalClipImage.
        If Me.IsDisposed OrElse Not disposing Then
            Exit Sub
        End If

        ' Setting these WithEvents fields to Nothing detaches their Handles clauses, so the
        ' explorer, viewer and partner stop calling into this disposed control.
        _viewer = Nothing
        _viewerControl = Nothing
        _explorer = Nothing
        _SecondaryTotalClip = Nothing
        _backGroundImage = Nothing
        ' This raises _TotalClipImageChanged if a clip was set, so a partner listening to this
        ' control clears its background; the current clip is deleted unless it is the shared empty
        ' image, which is deleted next.
        Me.setTotalClipImage(Nothing)
        BitmapEx.Delete(Me._emptyTotalClipImage)

        MyBase.Dispose(disposing)
    End Sub

    Private Sub DaldatorPointStreamTrendViewerTotalClip_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseClick
        Me.bringSelectedChannelToFront()
    End Sub
    ''' <summary>
    ''' Returns early when there is no viewer, when there is no selected channel for this Unique,
    ''' when that channel is hidden, or when it already is the viewer's overall selected channel.
    ''' </summary>
    Private Sub bringSelectedChannelToFront()
        If Me._viewer Is Nothing Then
            Return
        End If

        Dim ch As IOsiChannel = Me._viewer.SelectedChannel(Me.Unique)
        If ch Is Nothing Then
            Return
        End If

        ' The channel must be a Control, or this cast throws.
        If Not CType(ch, Control).Visible Then
            Return
        End If

        If Me._viewer.SelectedChannel Is Me._viewer.SelectedChannel(Me.Unique) Then
            Return
        End If

    End Sub
#End Region ' CTOR

#Region " EVENTS "

    ''' <summary>
    ''' SetViewer runs first, so the rebuilt image comes from the newly selected viewer.
    ''' </summary>
    Private Sub _Explorer__SelectedViewerChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _explorer._SelectedViewerChanged
        Me.SetViewer(Me._explorer.SelectedViewer)
        SetStateClipImage()
    End Sub

    ''' <summary>
    ''' Runs before the selection switches, so the image is rebuilt from the viewer that is still
    ''' current.
    ''' </summary>
    Private Sub _Explorer__SelectedViewerChanging(ByVal sender As Object, ByVal e As PointStreamSelectedViewerChangingEventArgs) Handles _explorer._SelectedViewerChanging
        SetStateClipImage()
    End Sub

    Private Sub _Viewer_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles _viewerControl.Paint
        ' Painting that happens while the viewer is copying a clip does not start another rebuild.
        If Me._viewer.CopyingClip Then
            Exit Sub
        End If
        Me.SetStateClipImage()

    End Sub

    Private Sub _Viewer__LoadEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles _viewer._LoadEnd
        Me.SetStateClipImage()
    End Sub

    Private Sub _viewer__Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles _viewer._Closed
        Me._data_SelectedViewer = Nothing
    End Sub

    Private Sub _viewer__PointTotalClipVisibleChanged(sender As Object, e As System.EventArgs) Handles _viewer._PointTotalClipVisibleChanged
        SetStateClipImage()
    End Sub

    Private Sub _viewer__ShiftChanged(ByVal sender As Object, ByVal e As OsiChannelShiftChangedEventArgs) Handles _viewer._ShiftChanged

    End Sub

#End Region ' EVENTS

#Region " CREATE CLIP IMAGE "
    Private Sub Me_DoubleClick(sender As Object, e As System.EventArgs) Handles Me.DoubleClick
    End Sub
    ' Creates an empty but gradient Image and saves it in the Total Clip Image
    ''' <summary>
    ''' Rebuilds the overview image: the viewer's total clip when a viewer with channels of this
    ''' Unique is set, otherwise the empty gradient; then repaints.
    ''' </summary>
    Private Sub SetStateClipImage()
        ' Bitmap rejects a zero width or height, so a collapsed control keeps its current image.
        If Me.Width <= 0 OrElse Me.Height <= 0 Then Return
        ' Falls back to the gradient when there is no viewer or it has no channels for this
        ' Unique.
        If Me._viewer Is Nothing OrElse Me._viewer.OsiChannelCount(Me.Unique) = 0 Then
            Me.createEmptyGradientClipImage()
        Else
            Me.createTotalClipImage()
        End If
        Me.Invalidate()
    End Sub

    Private Function createEmptyGradientClipImage() As Boolean
        ' The gradient is drawn into an offscreen bitmap through a PaintEventArgs built on that
        ' bitmap's Graphics.
        Dim image As New Bitmap(Me.Width, Me.Height)
        Using g As Graphics = System.Drawing.Graphics.FromImage(image)
            Me.drawEmptyGradientClip(New PaintEventArgs(g, Me.ClientRectangle))
        End Using
        Return Me.setEmptyGradientImage(image)
    End Function

    Private Function createTotalClipImage() As Boolean
        Dim image As Bitmap
        ' When total clip display is off, a blank bitmap takes the clip's place.
        If Me.Viewer.PointTotalClipVisible Then
            ' Point marks are switched off on each channel for the copy. The Finally block
            ' restores them even if the copy throws, setting every channel to the viewer's own
            ' PointMarked value.
            Dim pointMarkedBackup As Boolean = Me._viewer.PointMarked
            For Each ch As IOsiChannel In Me._viewer.OsiChannels(Me.Unique)
                ch.PointMarked = False
            Next
            Try
                ' Width and height are positive because of the guard in SetStateClipImage; a size
                ' above 65535 would overflow CUShort.
                image = Me._viewer.CopyChannelsTotalViewClip(Me.Unique, CUShort(Me.Width), CUShort(Me.Height), Nothing)
            Finally
                For Each ch As IOsiChannel In Me._viewer.OsiChannels(Me.Unique)
                    ch.SetPointMarked(pointMarkedBackup)
                Next
            End Try

        Else

            ' The blank bitmap is created on first need and then reused, which is why
            ' setImage_totalClip_emptyClip never deletes it.
            If BitmapEx.IsEmptyOrNull(Me._emptyTotalClipImage) Then
                Me._emptyTotalClipImage = New Bitmap(Me.Width, Me.Height)

            End If

            image = Me._emptyTotalClipImage

        End If

        Return Me.setTotalClipImage(image)
    End Function

#Region " TOTAL CLIP "
    Private Function setTotalClipImage(ByVal value As Bitmap) As Boolean
        Return Me.setImage_totalClip_emptyClip(value, False)
    End Function

    Private Function setEmptyGradientImage(ByVal value As Bitmap) As Boolean
        Return Me.setImage_totalClip_emptyClip(value, True)
    End Function

    Public Event _TotalClipImageChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    ''' <summary>
    ''' Returns True only when the stored image changed. Example: holding clip1 and receiving clip2,
    ''' listeners get the event with clip2 current, and only then is clip1 deleted.
    ''' </summary>
    Private Function setImage_totalClip_emptyClip(ByVal newImage As Bitmap, ByVal isEmpty As Boolean) As Boolean
        ' Passing the current image again must stop here, or it would be deleted while still in
        ' use.
        If newImage Is Me._totalClipImage Then
            Return False
        End If

        Dim obsolete As Bitmap = Me._totalClipImage
        Me._totalClipImage = newImage

        If Not isEmpty Then
            RaiseEvent _TotalClipImageChanged(Me, System.EventArgs.Empty)
        End If

        ' The old bitmap is deleted only after listeners have been notified. A partner using it as
        ' background has then already switched to the new image. The empty image is kept: it is
        ' reused by the next createTotalClipImage and deleted by Dispose.
        If obsolete IsNot Me._emptyTotalClipImage Then BitmapEx.Delete(obsolete)
        Return True
    End Function

    ''' <summary>
    ''' WithEvents lets this control react to the partner's _TotalClipImageChanged.
    ''' </summary>
    Private WithEvents _SecondaryTotalClip As DaldatorPointStreamTrendViewerTotalClip
    Public Sub SetSecondaryTotalClip(ByVal value As DaldatorPointStreamTrendViewerTotalClip)

        If Me._SecondaryTotalClip Is value Then Exit Sub
        Me._SecondaryTotalClip = value

        ' A new partner's old background is dropped; the next change event from the partner fills
        ' it again.
        Me.SetBackGroundImage(Nothing)

    End Sub

    ''' <summary>
    ''' Pushes this control's clip to the partner. Together with the handler below, each of two
    ''' linked controls shows the other's clip as its background.
    ''' </summary>
    Private Sub Me__TotalClipImageChanged(sender As Object, e As System.EventArgs) Handles Me._TotalClipImageChanged
        If Not (Me._SecondaryTotalClip Is Nothing) Then
            Me._SecondaryTotalClip.SetBackGroundImage(Me.TotalClipImage)
        End If

    End Sub

    Private Sub _SecondaryTotalClip__TotalClipImageChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _SecondaryTotalClip._TotalClipImageChanged
        Me.SetBackGroundImage(Me._SecondaryTotalClip.TotalClipImage)
    End Sub
#End Region ' TOTAL CLIP

#End Region ' CREATE CLIP IMAGE

#Region " INITIALIZE "
    Private _backGroundImage As Bitmap
    Public Sub SetBackGroundImage(ByVal value As Bitmap)

        If Me._backGroundImage Is value Then
        End If
        Me._backGroundImage = value
        ' Refresh repaints at once so the new background shows without waiting for the message
        ' loop.
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' The Unique is set before the viewer, so images built afterwards use the right channel group.
    ''' A non-Nothing explorer must be a DaldatorPointStreamTrendViewerExplorer, or the cast throws.
    ''' </summary>
    Public Sub SetExplorer(ByVal explorer As IPointStreamViewerExplorer, ByVal unique As UniqueState, ByVal secondaryTotalClip As DaldatorPointStreamTrendViewerTotalClip)

        Me._explorer = CType(explorer, DaldatorPointStreamTrendViewerExplorer)
        Me.SetUnique(unique)
        Me.SetSecondaryTotalClip(secondaryTotalClip)
        If explorer Is Nothing Then
            Me.SetViewer(Nothing)
        Else
            Me.SetViewer(explorer.SelectedViewer)
        End If

    End Sub

    ''' <summary>
    ''' Reassigning the WithEvents fields moves the viewer handlers to the new viewer. The value
    ''' must also be a Control and an IZoomControl, or the casts throw.
    ''' </summary>
    Public Sub SetViewer(ByVal value As IPointStreamViewerOffline)

        If Me._viewer Is value Then
            Exit Sub
        End If

        Me._viewer = value
        Me._viewerControl = CType(value, Control)
        Me.SetZoomControl(CType(value, IZoomControl), True)

        Me.Refresh()
    End Sub

    Public Sub SetUnique(ByVal value As UniqueState)

        Me._unique = value

    End Sub
#End Region ' INITIALIZE

#Region " PROPERTIES "
    Private WithEvents _explorer As DaldatorPointStreamTrendViewerExplorer
    Public ReadOnly Property Expolrer() As IPointStreamViewerExplorer
        Get
            Return Me._explorer
        End Get
    End Property

    Private WithEvents _viewerControl As Control
    Private WithEvents _viewer As IPointStreamViewerOffline
    Public ReadOnly Property Viewer() As IPointStreamViewerOffline
        Get
            Return Me._viewer
        End Get
    End Property

    ''' <summary>
    ''' Owned by this control: it is deleted when replaced, and a partner only holds a reference to
    ''' it as its background.
    ''' </summary>
    Private _totalClipImage As Bitmap

    Public ReadOnly Property TotalClipImage() As Bitmap
        Get
            Return Me._totalClipImage
        End Get
    End Property

    Private _unique As UniqueState
    Public ReadOnly Property Unique() As UniqueState
        Get
            Return Me._unique
        End Get
    End Property
#End Region ' PROPERTIES

#Region " DRAW "
    Private Sub Me_Paint(sender As Object, e As PaintEventArgs) Handles Me.Paint
        Me.drawPaint(e)
    End Sub

    ''' <summary>
    ''' Layer order matters: the faded partner image goes first, this control's clip goes over it,
    ''' and the zoom frame is drawn on top.
    ''' </summary>
    Private Sub drawPaint(ByVal e As PaintEventArgs)
        Me.drawBackgroundImage(e)
        Me.drawTotalClipImage(e)
        Me.drawZoomView(e)
    End Sub

    Private Sub drawBackgroundImage(ByVal e As PaintEventArgs)
        ' Any drawing error is swallowed so the remaining layers still paint.
        Try

            If BitmapEx.IsEmptyOrNull(Me._backGroundImage) Then
                Exit Sub
            End If

            e.Graphics.DrawImage(Me._backGroundImage, 0, 0)
            ' White at alpha 200 over the background leaves about 55/255 of it, roughly a fifth,
            ' visible as a faint shadow.
            Using b As New SolidBrush(Color.FromArgb(200, Color.White))
                e.Graphics.FillRectangle(b, e.ClipRectangle)
            End Using
        Catch ex As Exception
        End Try
    End Sub

    Private Sub drawTotalClipImage(ByVal e As PaintEventArgs)
        Try
            If BitmapEx.IsEmptyOrNull(Me._totalClipImage) Then
                Exit Sub
            End If
            e.Graphics.DrawImage(Me._totalClipImage, 0, 0)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The drawing happens in the Finally block, so it runs only when a viewer and a selected
    ''' channel were found before any early exit.
    ''' </summary>
    Private Sub drawZoomView(ByVal e As PaintEventArgs)
        Dim viewer As IOsiControl = Nothing
        Dim ch As IOsiChannel = Nothing
        Dim lightPen As Pen = Nothing
        Dim channelPen As Pen = Nothing
        Dim rangeX As RangeF = Nothing
        Dim rangeY As RangeF = Nothing
        Try

            viewer = Me._viewer
            If viewer Is Nothing Then
                Exit Sub
            End If

            rangeX = Me._viewer.RangeXzoom
            rangeY = Me._viewer.RangeYzoom
            ch = Me._viewer.SelectedChannel(Me.Unique)
            If ch Is Nothing Then
                Exit Sub
            End If

            lightPen = ch.LightPen
            channelPen = ch.Pen

        Finally
            If Not viewer Is Nothing AndAlso Not ch Is Nothing Then
                If Not lightPen Is Nothing Then
                    ' If the view rectangle collapses in one dimension, it is widened to 1 pixel
                    ' and outlined in black so it stays visible. Example: 40×0 becomes 40×1.
                    Dim rect As Rectangle = Me.DrawView(lightPen.Brush)

                    If rect.Width = 0 OrElse rect.Height = 0 Then
                        Dim span As Integer = 1
                        If rect.Width < span Then
                            rect.Width = span
                        End If
                        If rect.Height < span Then
                            rect.Height = span
                        End If
                        e.Graphics.DrawRectangle(Pens.Black, rect)
                    End If

                End If

                If viewer.Zoomed Then
                    Me.DrawRectangle(rangeX, rangeY, Pens.Black)
                End If

                If Not ch Is Nothing Then
                    ' The border uses the selected channel's pen; Width-1 and Height-1 keep the
                    ' right and bottom edges inside the client area.
                    e.Graphics.DrawRectangle(ch.Pen, New Rectangle(0, 0, Me.Width - 1, Me.Height - 1))

                End If

            End If
            viewer = Nothing
            ch = Nothing
            rangeX = Nothing
            rangeY = Nothing
            lightPen = Nothing
            channelPen = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Fills the client area with a horizontal gradient, transparent on the left and gray at alpha
    ''' 100 on the right, and returns that gray. The brush is disposed even if the fill throws.
    ''' </summary>
    Private Function drawEmptyGradientClip(ByVal e As PaintEventArgs) As Color

        Dim c As Color = Color.FromArgb(100, Color.Gray)
        Dim newColor As Color = Color.Transparent
        Dim stdColor As Color = c
        Dim grad As Drawing2D.LinearGradientMode = Drawing2D.LinearGradientMode.Horizontal
        Dim gdbr As New Drawing2D.LinearGradientBrush(Me.ClientRectangle, newColor, stdColor, grad)

        Try
            e.Graphics.FillRectangle(gdbr, Me.ClientRectangle)
        Finally
            gdbr.Dispose()
        End Try

        Return c
    End Function
    ''' <summary>
    ''' Shared blank clip, reused across rebuilds and deleted only in Dispose.
    ''' </summary>
    Private _emptyTotalClipImage As Bitmap

#End Region ' DRAW

#Region " EVENTS "
    ''' <summary>
    ''' Follows the explorer's BackColor and Font so the overview matches its host.
    ''' </summary>
    Private Sub _ExplorerCtrl_BackColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _explorer.BackColorChanged
        Me.BackColor = Me._explorer.BackColor
    End Sub

    Private Sub _ExplorerCtrl_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _explorer.FontChanged
        Me.Font = Me._explorer.Font
    End Sub

#End Region ' EVENTS

#Region " FIELDS "
    Private _data_SelectedViewer As IPointStreamViewerOffline

    Private _data_SelectedChannel As IOsiChannel

    Private _data_SelectedChannel_Left As IOsiChannel
    Private _data_SelectedChannel_Unique As IOsiChannel
    Private _data_RangeCollectionY As List(Of RangeF)
    Private _data_VisibleCollection As List(Of Boolean)
    Private _data_ColorCollection As List(Of Color)

    Private _data_RangeXshiftShadow As Double
    Private _data_RangeXshift As Double

    Private _data_Stepped As Boolean
    Private _data_Focused As Boolean
    Private _data_Counted As Boolean
    Private _data_Zoomed As Boolean
    Private _data_PointMarked As Boolean
    Private _data_PointCount As Integer
    Private _isBusy_setState As Boolean

    Private _data_PointTotalClipVisible As Boolean

#End Region ' FIELDS

End Class
