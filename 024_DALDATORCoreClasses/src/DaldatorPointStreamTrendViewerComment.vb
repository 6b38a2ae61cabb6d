' A WinForms trend viewer that lays a transparent drawing overlay over its chart area and keeps
' the comment objects drawn there tied to chart coordinates rather than pixels. Each comment
' stores one or two car-system points. After every edit, FitCommentBounds turns the overlay's
' pixel geometry into those points. Whenever ranges, zoom, channel selection or chart bounds
' change, FitDrawObjects turns the points back into pixels, once per uniqueness flag, with that
' kind's selected channel as reference and the renderer doing the conversion. The overlay is
' editable only while zoom is frozen. Comments load from a side file after the viewer's load ends
' and are saved back on close.
Imports System.Math
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Reflection
Imports DALDATOR.Core.Constants
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.EventArgs
Imports DALDATOR.Core.Functions

<Serializable>
Public Class DaldatorPointStreamTrendViewerComment
  Inherits DaldatorPointStreamTrendViewerOffline
  Implements IPointStreamViewerComment

#Region "Fields"

#Region "Comment"

  ''' <summary>
  ''' Suffix appended to the data file's full name to form the comment file, e.g. "run.dat" becomes
  ''' "run.dat.comments".
  ''' </summary>
  Public Const ConstComment As String = ".comments"

  ''' <summary>
  ''' Declared WithEvents so the Handles clauses below receive the overlay's edit and mouse events.
  ''' </summary>
  Private WithEvents _DrawArea As DALDATORDrawAreaCommentFile

  ''' <summary>
  ''' Uniqueness flag of the drawing tool last armed through ActiveTool(unique); it is reset to
  ''' False for None and Pointer.
  ''' </summary>
  Private _IsUnique As Boolean

#End Region
#End Region

  ''' <summary>The comment overlay is this viewer's draw area: transparent, so the trend shows
  ''' through it.</summary>
  Public Sub New()
    _DrawArea = New DALDATORDrawAreaCommentFile With {.BackColor = Color.Transparent}
    ' SetDrawArea must come before Controls.Add, because adding the control raises OnControlAdded,
    ' which reads DrawArea to set the read-only state.
    SetDrawArea(_DrawArea)
    Controls.Add(_DrawArea)
  End Sub

#Region "Methodes Open"
  ''' <summary>
  ''' Each Open, zoom change and freeze change re-applies the overlay's read-only state, because
  ''' that state follows ZoomFreezed.
  ''' </summary>
  Public Overrides Sub Open(ByVal offlineData As OsiOfflineData)
    MyBase.Open(offlineData)
    SetStateDrawAreaReadOnly()
  End Sub

  Public Overrides Sub Open(ByVal onlineData As OsiOnlineData)
    MyBase.Open(onlineData)
    SetStateDrawAreaReadOnly()
  End Sub

  Protected Overrides Sub OnControlAdded(ByVal e As System.Windows.Forms.ControlEventArgs)
    MyBase.OnControlAdded(e)
    SetStateDrawAreaReadOnly()
  End Sub

  Public Overrides Function SetRangeXzoomEnabled(ByVal value As Boolean) As Boolean
    Dim result = MyBase.SetRangeXzoomEnabled(value)
    SetStateDrawAreaReadOnly()
    Return result

  End Function

  Public Overrides Function SetRangeYzoomEnabled(ByVal value As Boolean) As Boolean
    Dim result = MyBase.SetRangeYzoomEnabled(value)
    SetStateDrawAreaReadOnly()
    Return result
  End Function

  Public Overrides Sub SetZoomFreezed(ByVal value As Boolean)
    MyBase.SetZoomFreezed(value)
    SetStateDrawAreaReadOnly()
  End Sub

  ''' <summary>
  ''' The overlay is read-only while zoom is not frozen. Turning it read-only also drops any armed
  ''' tool, so a half-armed drawing tool cannot survive a switch back to zoom mode.
  ''' </summary>
  Private Sub SetStateDrawAreaReadOnly()
    If DrawArea Is Nothing Then Return
    With DirectCast(DrawArea, IDrawAreaFile)
      DirectCast(DrawArea, IReadOnly).SetReadOnly(Not ZoomFreezed)
      If .ReadOnly Then DrawArea.ActiveTool = DrawToolType.None
      DirectCast(DrawArea, Control).Refresh()
    End With
  End Sub

  Public ReadOnly Property IsCommentMode As Boolean Implements INTERFACEs.IPointStreamViewerComment.IsCommentMode
    Get
      ' False whenever the overlay is read-only; otherwise the expression below yields True.
      If DirectCast(DrawArea, IDrawAreaFile).ReadOnly Then Return False
      Return Not ZoomFreezed OrElse True
    End Get
  End Property

  Public ReadOnly Property IsZoomMode As Boolean Implements INTERFACEs.IPointStreamViewerComment.IsZoomMode
    Get
      Return DirectCast(DrawArea, IDrawAreaFile).ReadOnly
    End Get
  End Property

  ''' <summary>
  ''' A newly created comment takes its colour from the selected channel of its own uniqueness kind.
  ''' </summary>
  Private Sub _DrawArea__EDrawObjectCreated(ByVal sender As Object, ByVal e As DrawObjectCreatedEventArgs) Handles _DrawArea._EDrawObjectCreated
    SetStateCommentObjectsColor()
  End Sub

  Private Sub OnSelectedChannelChanged_ActiveTool(ByVal e As SelectedChannelChangedEventArgs)
    SetStateCommentObjectsColor()
  End Sub

  ''' <summary>
  ''' Comments whose uniqueness kind has no selected channel keep their current colour. Each list
  ''' item must implement IPointStreamCommentObject, or the loop cast throws.
  ''' </summary>
  Public Sub SetStateCommentObjectsColor()
    If DrawArea Is Nothing Then Return
    If DrawArea.DrawList Is Nothing Then Return
    Dim channel As IOsiChannel
    For Each comment As IPointStreamCommentObject In DrawArea.DrawList.Items
      channel = SelectedChannel(CType(comment.Unique, UniqueState))
      If channel IsNot Nothing Then comment.Color = channel.Pen.Color
    Next
  End Sub

  Protected Function ShowUniqueSelectionDialog() As UniqueState
    Using uniqueDialog = New OsiUniqueDialog
      uniqueDialog.Font = Me.Font
      uniqueDialog.SetLanguage(Language)
      uniqueDialog.StartPosition = FormStartPosition.Manual
      ' Centres the dialog over the viewer in screen coordinates, e.g. a 400 x 300 viewer and a
      ' 200 x 100 dialog give an offset of (100, 100) from the viewer's top-left.
      uniqueDialog.Location = Me.PointToScreen(Point.Empty) + CType(New Point(CInt((Me.Width - uniqueDialog.Width) / 2.0),
                                                                           CInt((Me.Height - uniqueDialog.Height) / 2.0)), Size)
      Dim result = uniqueDialog.ShowDialog()
      ' Yes maps to Unique and No to NonUnique; any other result, such as closing the dialog,
      ' falls through to Cancel.
      Select Case result
        Case System.Windows.Forms.DialogResult.Yes
          Return UniqueState.Unique
        Case System.Windows.Forms.DialogResult.No
          Return UniqueState.NonUnique
      End Select
    End Using
    Return UniqueState.Cancel
  End Function

  Public Overridable Property ActiveTool As DrawToolType Implements IPointStreamViewerComment.ActiveTool
    Get
      Return DrawArea.ActiveTool
    End Get
    Set(value As DrawToolType)
      Dim unique As UniqueState
      ' Values below Pointer become None and Pointer passes straight through. A drawing tool first
      ' needs a uniqueness kind: the user is asked only when channels of both kinds exist;
      ' otherwise the single existing kind is used.
      Select Case value
        Case Is < DrawToolType.Pointer : value = DrawToolType.None
        Case DrawToolType.Pointer : Exit Select
        Case Else
          If OsiChannelCount(UniqueState.NonUnique) > 0 AndAlso OsiChannelCount(UniqueState.Unique) > 0 Then
            unique = ShowUniqueSelectionDialog()
          ElseIf OsiChannelCount(UniqueState.NonUnique) > 0 Then
            unique = UniqueState.NonUnique
          ElseIf OsiChannelCount(UniqueState.Unique) > 0 Then
            unique = UniqueState.Unique
          End If
          Select Case unique
            ' A cancelled choice disarms the tool instead of arming it.
            Case UniqueState.Cancel
              value = DrawToolType.None
            Case UniqueState.NonUnique
              ActiveTool(False) = value
            Case UniqueState.Unique
              ActiveTool(True) = value
          End Select

      End Select
      ' Runs on every path, after the unique-aware setter, so the overlay always ends up holding
      ' the final value.
      DrawArea.ActiveTool = value
    End Set
  End Property

  Public Overridable Property ActiveTool(unique As Boolean) As DrawToolType Implements IPointStreamViewerComment.ActiveTool
    Get
      If DrawArea Is Nothing Then Return DrawToolType.None
      Return DrawArea.ActiveTool
    End Get
    Set(value As DrawToolType)
      ' Skips re-arming when both the tool and the uniqueness already match.
      If value = DrawArea.ActiveTool AndAlso (IsUnique = unique) Then Return
      _IsUnique = False
      Select Case value
        Case Is < DrawToolType.Pointer : value = DrawToolType.None
        Case DrawToolType.Pointer : Exit Select
        Case Else
          ' Only an overlay implementing IPointStreamViewerDrawArea can take a uniqueness-aware
          ' tool; any other overlay gets the plain tool and _IsUnique stays False.
          If TypeOf DrawArea Is IPointStreamViewerDrawArea Then
            _IsUnique = unique
            DirectCast(DrawArea, IPointStreamViewerDrawArea).ActiveTool(unique) = value
            Return
          End If
      End Select
      DrawArea.ActiveTool = value
    End Set
  End Property

  Public Overridable ReadOnly Property IsUnique As Boolean Implements INTERFACEs.IPointStreamViewerComment.IsUnique
    Get
      Return _IsUnique
    End Get
  End Property

  Public Overrides Function CopyClip(imageWidth As UShort, imageHeight As UShort, backGroundColor As Color, ByRef userImage As Bitmap) As Bitmap
    ' Leaving comment mode makes the overlay read-only and clears the active tool before the chart
    ' is rendered, then the comments are drawn on top of the rendered bitmap.
    If IsCommentMode Then SetZoomFreezed(False)
    Dim result = MyBase.CopyClip(imageWidth, imageHeight, backGroundColor, userImage)
    Return CopyClipComment(result)
  End Function

  Public Overridable Function CopyClipComment(imageWidth As UShort, imageHeight As UShort, backGroundColor As Color) As Bitmap Implements INTERFACEs.IPointStreamViewerComment.CopyClipComment

    ' A zero width or height gives Nothing rather than an empty image.
    If imageWidth < 1 Then Return Nothing
    If imageHeight < 1 Then Return Nothing
    Dim userImage = CreateTransparentImage(imageWidth, imageHeight)
    If BitmapEx.IsEmptyOrNull(userImage) Then Return Nothing
    ' A transparent background leaves the new image clear; any other colour fills it first.
    Select Case backGroundColor
      Case Color.Transparent
      Case Else
        Using g As Graphics = Graphics.FromImage(userImage)
          g.Clear(backGroundColor)
        End Using
    End Select
    Return CopyClipComment(userImage)
  End Function

  Public Overridable Function CopyClipComment(userImage As Bitmap) As Bitmap Implements INTERFACEs.IPointStreamViewerComment.CopyClipComment
    ' Comments are laid out for the image instead of the control. SavedDrawAreaSize is set to the
    ' image size first, so the before and after sizes match during the fit. The previous value is
    ' restored in Finally, because FitDrawObjects overwrites it.
    If BitmapEx.IsEmptyOrNull(userImage) Then Return userImage
    Dim previousSize = SavedDrawAreaSize
    Try
      SavedDrawAreaSize = userImage.Size
      FitDrawObjects(userImage.Size, True)
      FitDrawObjects(userImage.Size, False)
    Finally
      SavedDrawAreaSize = previousSize
    End Try
    ' After drawing, the objects are fitted back to the overlay's own size so the on-screen
    ' comments return to their places.
    Using drawGraphics = Graphics.FromImage(userImage)
      DrawArea.CopyClip(drawGraphics)
    End Using
    FitDrawObjects(DirectCast(DrawArea, Control).Size, True)
    FitDrawObjects(DirectCast(DrawArea, Control).Size, False)
    Return userImage
  End Function

  Public Overrides Function SetStateCursor() As Cursor
    ' A static local in an instance method is kept per viewer instance. It remembers the cursor
    ' last pushed to the overlay.
    Static lastCursor As Cursor
    Dim cursorTmp = MyBase.SetStateCursor
    If DrawArea Is Nothing Then
    ElseIf DrawArea.ActiveTool = DrawToolType.None Then
      If DirectCast(DrawArea, Control).Cursor = lastCursor Then
      Else
        lastCursor = cursorTmp
        DirectCast(DrawArea, Control).Cursor = cursorTmp
      End If
    End If
    Return cursorTmp
  End Function

  ''' <summary>
  ''' Set after an edit and cleared by FitCommentBounds() unless the left button is still down;
  ''' MouseUp re-runs the fit while it is set, so a drag gets a final fit on release.
  ''' </summary>
  Private _drawingComment_Editted As Boolean

  Private Sub _DrawArea__EDrawObjectEditted(ByVal sender As Object, ByVal e As DrawObjectEdittedEventArgs) Handles _DrawArea._EDrawObjectEditted
    ' Edits raised while a comment file is loading are ignored, because the loaded car-system
    ' points must not be overwritten by intermediate pixel positions.
    If DirectCast(DrawArea, IDrawAreaFile).IsFileLoading Then Return
    ' Only create, edit, move, remove and select actions trigger a refit; any other handling type
    ' returns early.
    Select Case e.HandlingType
      Case DrawObjectHandlingType.Create : Exit Select
      Case DrawObjectHandlingType.Edit : Exit Select
      Case DrawObjectHandlingType.Move : Exit Select
      Case DrawObjectHandlingType.Remove : Exit Select
      Case DrawObjectHandlingType.Select : Exit Select
      Case Else : Return
    End Select

    ' this is very important 
    ' fitting all Comments into the CarSystem after every Edit Action (Create, Edit, Delete, Move, ...) 
    FitCommentBounds()
    _drawingComment_Editted = True
  End Sub

  ''' <summary>
  ''' Range, scaling and zoom changes re-place every comment from its stored car-system points; some
  ''' of these handlers skip the refit while a file is loading.
  ''' </summary>
  Private Sub DaldatorPointStreamTrendViewerComment__RangeTotalChanged(sender As Object, e As AxisEventArgs) Handles Me._RangeTotalChanged
    If DirectCast(DrawArea, IDrawAreaFile).IsFileLoading Then Return
    FitDrawObjects()
  End Sub

  Private Sub DaldatorPointStreamTrendViewerComment__RangeXcountedChanged(sender As Object, e As AxisEventArgs) Handles Me._RangeXcountedChanged
    FitDrawObjects()
  End Sub

  Private Sub DaldatorPointStreamTrendViewerComment__RangeXsteppedChanged(sender As Object, e As AxisEventArgs) Handles Me._RangeXsteppedChanged
    FitDrawObjects()
  End Sub

  Private Sub DaldatorPointStreamTrendViewerComment__RangeYoverridedChanged(sender As Object, e As AxisEventArgs) Handles Me._RangeYoverridedChanged
    FitDrawObjects()
  End Sub

  Private Sub DaldatorPointStreamTrendViewerComment__SameScalingForAllChannelsEnabledChanged(sender As Object, e As System.EventArgs) Handles Me._SameScalingForAllChannelsEnabledChanged
    FitDrawObjects()
  End Sub

  Private Sub DaldatorPointStreamTrendViewerComment__SelectedChannelChanged(sender As Object, e As SelectedChannelChangedEventArgs) Handles Me._SelectedChannelChanged
    ' Recolouring runs before the loading check, so colours follow the selected channel even
    ' during a load.
    OnSelectedChannelChanged_ActiveTool(e)
    If DirectCast(DrawArea, IDrawAreaFile).IsFileLoading Then Return
    FitDrawObjects()
  End Sub

  Private Sub DaldatorPointStreamTrendViewerDrawer__ZoomRangeChanged(sender As Object, e As AxisEventArgs) Handles Me._ZoomRangeChanged
    If DirectCast(DrawArea, IDrawAreaFile).IsFileLoading Then Return
    FitDrawObjects()
  End Sub

  Public Overridable Sub FitCommentBounds() Implements INTERFACEs.IPointStreamViewerComment.FitCommentBounds
    FitCommentBounds(True)
    FitCommentBounds(False)
    ' While the left button is held the edit flag stays set, so the MouseUp handler fits once more
    ' when the drag ends.
    If MouseButtons = Windows.Forms.MouseButtons.Left Then Return
    _drawingComment_Editted = False
  End Sub

  Public Overridable Sub FitCommentBounds(unique As Boolean) Implements INTERFACEs.IPointStreamViewerComment.FitCommentBounds
    Dim rangeX As Structures.RangeF
    Dim rangeY As Structures.RangeF
    ' The Boolean is converted to a UniqueState to pick that kind's selected channel; without one
    ' nothing is stored.
    Dim zControl As IZoomControl = SelectedChannel(CType(unique, UniqueState))
    If zControl Is Nothing Then Return
    rangeX = zControl.RangeXzoom
    rangeY = zControl.RangeYzoom
    ' Car-system Y ranges are passed reversed in this class; the converters reverse them again
    ' before calling the renderer.
    rangeY = rangeY.Reverse
    FitCommentBounds(DirectCast(DrawArea, Control).Size, rangeX, rangeY, unique)
  End Sub

  Public Overridable Sub FitCommentBounds(drawAreaSize As Size, _
                                          carSystemRangeXzoom As Structures.RangeF, carSystemRangeYzoom As Structures.RangeF, unique As Boolean) Implements INTERFACEs.IPointStreamViewerComment.FitCommentBounds
    Try
      ' Early returns still run Finally, which records drawAreaSize as the saved size.
      Dim drawObjects = DrawArea.DrawList.Items
      If drawObjects Is Nothing Then Return
      If drawObjects.Length = 0 Then Return
      If OsiChannels.Count = 0 Then Return

      Dim drawPoint As Point
      For Each comment As IPointStreamCommentObject In drawObjects
        ' Point 1 is a line's start point or any other object's location. Points and labels store
        ' only point 1. Other shapes store point 2 as a line's end or the bottom-right corner,
        ' e.g. location (10, 20) with size (30, 40) gives (40, 60).
        If comment.Unique = unique Then
          DirectCast(comment, IDrawRegion).CreateRegion()
          If TypeOf comment Is DrawLine Then
            drawPoint = DirectCast(comment, DrawLine).StartPoint
          Else
            drawPoint = DirectCast(comment, IDrawObject).Location
          End If
          comment.PointToCarSystem1 = PointToCarSystem(drawPoint, _
                                                drawAreaSize, carSystemRangeXzoom, carSystemRangeYzoom)
          If TypeOf comment Is DrawPoint Then
          ElseIf TypeOf comment Is DrawLabel Then
          Else
            If TypeOf comment Is DrawLine Then
              drawPoint = DirectCast(comment, DrawLine).EndPoint
            Else
              drawPoint = DirectCast(comment, IDrawObject).Location + DirectCast(comment, IDrawObject).Bounds.Size
            End If
            comment.PointToCarSystem2 = PointToCarSystem(drawPoint, _
                                                  drawAreaSize, carSystemRangeXzoom, carSystemRangeYzoom)
          End If
        End If
      Next
      drawObjects = Nothing
    Finally
      SavedDrawAreaSize = drawAreaSize
    End Try
  End Sub

  ''' <summary>
  ''' Refits both uniqueness kinds against the overlay's current size.
  ''' </summary>
  Public Overridable Sub FitDrawObjects() Implements INTERFACEs.IPointStreamViewerComment.FitDrawObjects
    FitDrawObjects(True)
    FitDrawObjects(False)
  End Sub

  Public Overridable Sub FitDrawObjects(unique As Boolean) Implements INTERFACEs.IPointStreamViewerComment.FitDrawObjects
    FitDrawObjects(DirectCast(DrawArea, Control).Size, unique)
  End Sub

  Public Overridable Sub FitDrawObjects(drawAreaSize As Size, unique As Boolean) Implements INTERFACEs.IPointStreamViewerComment.FitDrawObjects
    Dim rangeX As Structures.RangeF
    Dim rangeY As Structures.RangeF
    Dim zControl As IZoomControl = SelectedChannel(CType(unique, UniqueState))
    If zControl Is Nothing Then Return
    rangeX = zControl.RangeXzoom
    rangeY = zControl.RangeYzoom
    rangeY = rangeY.Reverse
    ' When the selected channel is not among the channels of this kind, the X range comes from
    ' that kind's first channel, while the Y range still comes from the selected channel.
    If OsiChannels(CType(unique, UniqueState)).Count > 0 Then
      If Not OsiChannels(CType(unique, UniqueState)).Contains(CType(zControl, IOsiChannel)) Then
        rangeX = DirectCast(OsiChannels(CType(unique, UniqueState)).Item(0), IZoomControl).RangeXzoom
      End If
    End If

    FitDrawObjects(drawAreaSize, rangeX, rangeY, unique)
  End Sub

  Public Overridable Sub FitDrawObjects(drawAreaSize As Size, _
                                        carSystemRangeXzoom As Structures.RangeF, carSystemRangeYzoom As Structures.RangeF, unique As Boolean) Implements INTERFACEs.IPointStreamViewerComment.FitDrawObjects
    ' A zero range width or a zero overlay size leaves every comment where it is.
    If carSystemRangeXzoom.Diff = 0 Then Return
    If carSystemRangeYzoom.Diff = 0 Then Return
    If drawAreaSize.Width = 0 Then Exit Sub
    If drawAreaSize.Height = 0 Then Exit Sub

    Try
      Dim drawObjects = DrawArea.DrawList.Items
      If drawObjects Is Nothing Then Return
      If drawObjects.Length = 0 Then Return
      If OsiChannels.Count = 0 Then Return
      If (OsiChannelCount > 0) Then
        ' Per-instance memory of the first channel's X start date. When the start moves and both
        ' dates are set, every comment of both kinds shifts its X points by the difference. For
        ' example, a start 2000 ms later lowers X by 2000. The date is updated right away, so the
        ' second call of a FitDrawObjects pair does not shift again.
        Static time As DateTime
        Dim oChannel = OsiChannel(0)
        Dim oTime = CType(oChannel, IScaling).RangeXstartDate
        If (time <> oTime) AndAlso (time.Ticks > 0) AndAlso (oTime.Ticks > 0) Then
          Dim ms As Integer
          For Each comment As IPointStreamCommentObject In drawObjects
            Dim pointF1 = comment.PointToCarSystem1
            Dim pointF2 = comment.PointToCarSystem2
            ms = CInt((oTime - time).TotalMilliseconds)
            pointF1.X -= ms
            pointF2.X -= ms
            comment.PointToCarSystem1 = pointF1
            comment.PointToCarSystem2 = pointF2
          Next
        End If

        time = oTime
      End If

      Dim commentStart As Point
      Dim commentEnd As Point
      ' Non-line objects are moved to point 1 and their region rebuilt. Rectangles then drag
      ' handle 5 to point 2, and lines place handles 1 and 2 on both points. Other shapes are
      ' moved but not resized.
      For Each comment As IPointStreamCommentObject In drawObjects
        If comment.Unique = unique Then
          DirectCast(comment, IDrawRegion).CreateRegion()
          commentStart = PointToDrawArea(comment.PointToCarSystem1, _
                                                carSystemRangeXzoom, carSystemRangeYzoom, drawAreaSize, SavedDrawAreaSize)
          If TypeOf comment Is DrawLine Then
          Else
            DirectCast(comment, IDrawObject).Move(commentStart)
            DirectCast(comment, IDrawRegion).CreateRegion()
          End If
          If TypeOf comment Is DrawPoint Then
          ElseIf TypeOf comment Is DrawLabel Then
          Else
            commentEnd = PointToDrawArea(comment.PointToCarSystem2, _
                                                  carSystemRangeXzoom, carSystemRangeYzoom, drawAreaSize, SavedDrawAreaSize)
            If TypeOf comment Is DrawRectangle Then
              DirectCast(comment, IDrawObject).MoveHandleTo(Point.Round(commentEnd), 5)
            ElseIf TypeOf comment Is DrawLine Then
              DirectCast(comment, IDrawObject).MoveHandleTo(Point.Round(commentStart), 1)
              DirectCast(comment, IDrawObject).MoveHandleTo(Point.Round(commentEnd), 2)
            End If
          End If
        End If
      Next
      ' Every fit marks the comment file dirty.
      DirectCast(DrawArea, IDrawAreaFile).FileManager.FileManagerData.SetDirty(True)
    Finally
      SavedDrawAreaSize = drawAreaSize
    End Try
  End Sub

  ''' <summary>
  ''' Stored on the comment list rather than the viewer; FitDrawObjects and FitCommentBounds
  ''' overwrite it with the size they last used.
  ''' </summary>
  <DesignOnly(True)>
  Public Property SavedDrawAreaSize As Size
    Get
      Dim pointStreamCommentList = DirectCast(DrawArea.DrawList, IPointStreamCommentList)
      Return pointStreamCommentList.SavedDrawAreaSize
    End Get
    Set(value As Size)
      Dim pointStreamCommentList = DirectCast(DrawArea.DrawList, IPointStreamCommentList)
      pointStreamCommentList.SavedDrawAreaSize = value
    End Set
  End Property

  ''' <summary>
  ''' Delegates to the size-based overload below.
  ''' </summary>
  Public Overridable Function PointToDrawArea(ByRef carSystemPoint As PointF, _
                                                    carSystemRangeXzoom As Structures.RangeF, carSystemRangeYzoom As Structures.RangeF, _
                                                    drawAreaSizeNow As Size, drawAreaSizeBefore As Size) As Point
    Dim initValueNeeded = (drawAreaSizeBefore <> drawAreaSizeNow) AndAlso drawAreaSizeBefore <> New Size(-1, -1)


    Return PointToDrawArea(carSystemPoint, carSystemRangeXzoom, carSystemRangeYzoom, drawAreaSizeNow)

  End Function

  ''' <summary>
  ''' Both conversions go through the renderer. For the overlay's own size they use the chart bounds
  ''' captured at the last paint; before the first paint these bounds are an empty rectangle. Any
  ''' other size is an image of that size, whose chart area lies where CopyClip draws it.
  ''' </summary>
  Protected Function PointToDrawArea(carSystemPoint As PointF, _
                                     carSystemRangeXzoom As Structures.RangeF, carSystemRangeYzoom As Structures.RangeF, _
                                     drawAreaSize As Size) As Point
    Dim result As Point
    ' Bounds come from the overlay's cached chart rectangle for its own size, or from the padded
    ' image rectangle for any other size.
    Dim bounds = drawAreaBoundsOf(drawAreaSize)
    result.X = CInt(DirectCast(Me.Renderer, CarSystemRenderer).GetPositionX(bounds, carSystemRangeXzoom, carSystemPoint.X))
    result.Y = CInt(DirectCast(Me.Renderer, CarSystemRenderer).GetPositionY(bounds, carSystemRangeYzoom.Reverse, carSystemPoint.Y))
    Return result
  End Function

  Protected Function PointToCarSystem(drawAreaPoint As Point, drawAreaSize As Size, _
                                      carSystemRangeXzoom As Structures.RangeF, carSystemRangeYzoom As Structures.RangeF) As PointF
    Dim result As PointF
    Dim bounds = drawAreaBoundsOf(drawAreaSize)
    result.X = CSng(DirectCast(Me.Renderer, CarSystemRenderer).GetCarSysX(bounds, carSystemRangeXzoom, drawAreaPoint.X, False))
    result.Y = CSng(DirectCast(Me.Renderer, CarSystemRenderer).GetCarSysY(bounds, carSystemRangeYzoom.Reverse, drawAreaPoint.Y, False))
    Return result
  End Function

  Private _drawAreaBounds As Rectangle

  ''' <summary>
  ''' Like CopyClip, an image of 200 x 100 gives the padded Rectangle(0, 0, 199, 99).
  ''' </summary>
  Private Function drawAreaBoundsOf(drawAreaSize As Size) As Rectangle
    If drawAreaSize = DirectCast(DrawArea, Control).Size Then Return _drawAreaBounds
    Return DirectCast(Me.Renderer, CarSystemRenderer).GetRectangleFromPadding(New Rectangle(0, 0, drawAreaSize.Width - 1, drawAreaSize.Height - 1), CarSysPadding)
  End Function

  ''' <summary>
  ''' Runs before and after the base paint, since painting can change CarSysBounds. When the chart
  ''' rectangle changes, the overlay is moved to cover exactly that rectangle and anchored on all
  ''' sides. Comments are then refitted to the new pixel scale.
  ''' </summary>
  Private Sub onPaintDrawAreaBounds(ByVal e As PaintEventArgs)
    Dim bounds = Me.CarSysBounds
    If _drawAreaBounds = bounds Then Return
    _drawAreaBounds = bounds
    With _DrawArea
      .Dock = DockStyle.None
      .Anchor = (((AnchorStyles.Top Or AnchorStyles.Bottom) _
                  Or AnchorStyles.Left) _
                  Or AnchorStyles.Right)
      .Location = New Point(bounds.Left, bounds.Top)
      .Size = New Size(bounds.Width, bounds.Height)
    End With
    FitDrawObjects()
  End Sub

  Public Overrides Sub SetCarSysPadding(value As Padding)
    MyBase.SetCarSysPadding(value)
    If _DrawArea Is Nothing Then Return
  End Sub

  Protected Overrides Sub OnPaint_pre_paint_post(e As PaintEventArgs)
    Try
      onPaintDrawAreaBounds(e)
      MyBase.OnPaint_pre_paint_post(e)
      onPaintDrawAreaBounds(e)
    Catch ex As Exception
      ' Paint errors go to the console handler rather than out of OnPaint.
      Basics.HandleException(Me, New ExConsoleException(ex))
    End Try
  End Sub

  Private Sub DaldatorPointStreamTrendViewerComment__PenColorChanged(sender As Object, e As OsiChannelEventArgs) Handles Me._PenColorChanged
    SetStateCommentObjectsColor()
  End Sub

  ''' <summary>
  ''' Double-click order: an existing selection wins and does nothing. An object under the mouse
  ''' arms the Pointer, and an armed tool is disarmed. Only otherwise does the viewer get its own
  ''' double-click, e.g. for zooming.
  ''' </summary>
  Private Sub _DrawArea_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles _DrawArea.MouseDoubleClick
    If DrawArea.DrawList.Selection.Length > 0 Then Return
    Dim hitObject = DrawObjectOnPoint
    If hitObject IsNot Nothing Then
      DrawArea.ActiveTool = DrawToolType.Pointer
      Return
    End If
    If DrawArea.ActiveTool <> DrawToolType.None Then
      DrawArea.ActiveTool = DrawToolType.None
      Return
    End If
    OnMouseDoubleClick(e)
  End Sub

  Private Sub _DrawArea_MouseDown(sender As Object, e As MouseEventArgs) Handles _DrawArea.MouseDown
    ' In comment mode a press on a comment stays with the overlay, so the viewer does not start a
    ' zoom drag there.
    If IsCommentMode AndAlso IsPointOnDrawObject Then Return
    OnMouseDown(e)
  End Sub

  Private Sub _DrawArea_MouseUp(sender As Object, e As MouseEventArgs) Handles _DrawArea.MouseUp
    Try
      If IsCommentMode Then
        Dim hitObject = DrawObjectOnPoint
        ' In comment mode, releasing over a comment selects it and ends the viewer's zoom tracking
        ' instead of completing a zoom.
        If hitObject IsNot Nothing Then
          DrawArea.EditSelectObjects(New IDrawObject() {hitObject})
          SetStateInnerVarsZoomEnd(e)
          Return
        End If
      End If
      OnMouseUp(e)
    Finally
      If _drawingComment_Editted Then FitCommentBounds()
    End Try
  End Sub

  Private Sub _DrawArea_MouseMove(sender As Object, e As MouseEventArgs) Handles _DrawArea.MouseMove
    ' Mouse moves are withheld from the viewer for the whole of comment mode.
    If IsCommentMode Then Return
    OnMouseMove(e)
  End Sub

  ''' <summary>
  ''' The remaining overlay mouse and move events are forwarded unchanged to the viewer's own
  ''' handlers.
  ''' </summary>
  Private Sub _DrawArea_Click(sender As Object, e As System.EventArgs) Handles _DrawArea.Click
    OnClick(e)
  End Sub

  Private Sub _DrawArea_MouseClick(sender As Object, e As MouseEventArgs) Handles _DrawArea.MouseClick
    OnMouseClick(e)
  End Sub

  Private Sub _DrawArea_MouseEnter(sender As Object, e As System.EventArgs) Handles _DrawArea.MouseEnter
    OnMouseEnter(e)
  End Sub

  Private Sub _DrawArea_MouseHover(sender As Object, e As System.EventArgs) Handles _DrawArea.MouseHover
    OnMouseHover(e)
  End Sub

  Private Sub _DrawArea_MouseLeave(sender As Object, e As System.EventArgs) Handles _DrawArea.MouseLeave
    OnMouseLeave(e)
  End Sub

  Private Sub _DrawArea_MouseWheel(sender As Object, e As MouseEventArgs) Handles _DrawArea.MouseWheel
    OnMouseWheel(e)
  End Sub

  Private Sub _DrawArea_Move(sender As Object, e As System.EventArgs) Handles _DrawArea.Move
    OnMove(e)
  End Sub

  Public ReadOnly Property IsPointOnDrawObject As Boolean
    Get
      Return (DrawObjectOnPoint IsNot Nothing)
    End Get
  End Property

  ''' <summary>
  ''' The mouse is taken in the viewer's client coordinates. Items are tested in list order: a
  ''' handle or shape hit wins first, then containment in bounds except for lines. The first match
  ''' is returned.
  ''' </summary>
  Public ReadOnly Property DrawObjectOnPoint As IDrawObject
    Get
      Dim mousePoint = PointToClient(MousePosition)
      For Each item As DrawObject In DrawArea.DrawList.Items
        Try
          ' priority 1
          If item.HitTest(mousePoint) > -1 Then Return DirectCast(item, IDrawObject)
          If TypeOf item Is DrawLine Then Continue For
          ' priority 2
          If item.Bounds.Contains(mousePoint) Then Return DirectCast(item, IDrawObject)
        Finally
          If item.Location.X < 0 AndAlso item.Location.Y < 0 AndAlso
                item.Bounds.Right > Width AndAlso
                      item.Bounds.Bottom > Height Then

            DrawObjectOnPoint = Nothing
          End If
        End Try
      Next
      Return Nothing
    End Get
  End Property

  ''' <summary>
  ''' Positive deltas move left and up in screen terms, so Left negates X and Up negates Y.
  ''' </summary>
  Public Overridable Function MoveCommentSelectionLeft(Optional deltaPixel As Integer = +1) As Boolean Implements INTERFACEs.IPointStreamViewerComment.MoveCommentSelectionLeft
    Return try2MoveSelectedDrawObjects(-deltaPixel, 0)
  End Function

  Public Overridable Function MoveCommentSelectionRight(Optional deltaPixel As Integer = +1) As Boolean Implements INTERFACEs.IPointStreamViewerComment.MoveCommentSelectionRight
    Return try2MoveSelectedDrawObjects(+deltaPixel, 0)
  End Function

  Public Overridable Function MoveCommentSelectionDown(Optional deltaPixel As Integer = +1) As Boolean Implements INTERFACEs.IPointStreamViewerComment.MoveCommentSelectionDown
    Return try2MoveSelectedDrawObjects(0, +deltaPixel)
  End Function

  Public Overridable Function MoveCommentSelectionUp(Optional deltaPixel As Integer = +1) As Boolean Implements INTERFACEs.IPointStreamViewerComment.MoveCommentSelectionUp
    Return try2MoveSelectedDrawObjects(0, -deltaPixel)
  End Function

  Private Function try2MoveSelectedDrawObjects(xDelta As Integer, yDelta As Integer) As Boolean
    If Not MoveCommentSelectionPossible Then Return False
    DrawArea.MoveSelection(xDelta, yDelta)
    Return True
  End Function

  ''' <summary>
  ''' Moving needs an armed tool and at least one selected comment.
  ''' </summary>
  Public Overridable ReadOnly Property MoveCommentSelectionPossible As Boolean Implements INTERFACEs.IPointStreamViewerComment.MoveCommentSelectionPossible
    Get
      If ActiveTool = DrawToolType.None Then Return False
      If DrawArea.DrawList.SelectionCount = 0 Then Return False
      Return True
    End Get
  End Property

  Public Overrides Function SetRangeXzoomStepBackword(Optional stepPercent As Single = 25.000000000000000000000000000000F * 0.01F) As Boolean
    If try2MoveSelectedDrawObjects__(-1, 0) Then Return False
    Return MyBase.SetRangeXzoomStepBackword(stepPercent)
  End Function

  Public Overrides Function SetRangeXzoomStepForward(Optional stepPercent As Single = 25.000000000000000000000000000000F * 0.01F) As Boolean
    If try2MoveSelectedDrawObjects__(+1, 0) Then Return False
    Return MyBase.SetRangeXzoomStepForward(stepPercent)
  End Function

  Public Overrides Function SetRangeYzoomStepDown(Optional stepPercent As Single = 25.000000000000000000000000000000F * 0.01F) As Boolean
    If try2MoveSelectedDrawObjects__(0, +1) Then Return False
    Return MyBase.SetRangeYzoomStepDown(stepPercent)
  End Function

  Public Overrides Function SetRangeYzoomStepUp(Optional stepPercent As Single = 25.000000000000000000000000000000F * 0.01F) As Boolean
    If try2MoveSelectedDrawObjects__(0, -1) Then Return False
    Return MyBase.SetRangeYzoomStepUp(stepPercent)
  End Function

  Private Function try2MoveSelectedDrawObjects__(xDelta As Integer, yDelta As Integer) As Boolean
    Return False
  End Function

  Public Overrides ReadOnly Property RangeXzoomStepBackwordPossible As Boolean
    Get
      ' Any armed tool disables zoom stepping, so keys and buttons cannot change the zoom while
      ' drawing.
      If ActiveTool > DrawToolType.None Then Return False
      Return MyBase.RangeXzoomStepBackwordPossible
    End Get
  End Property

  Public Overrides ReadOnly Property RangeXzoomStepForwardPossible As Boolean
    Get
      If ActiveTool > DrawToolType.None Then Return False
      Return MyBase.RangeXzoomStepForwardPossible
    End Get
  End Property

  Public Overrides ReadOnly Property RangeYzoomStepDownPossible As Boolean
    Get
      If ActiveTool > DrawToolType.None Then Return False
      Return MyBase.RangeYzoomStepDownPossible
    End Get
  End Property

  Public Overrides ReadOnly Property RangeYzoomStepUpPossible As Boolean
    Get
      If ActiveTool > DrawToolType.None Then Return False
      Return MyBase.RangeYzoomStepUpPossible
    End Get
  End Property

  Private Sub DaldatorPointStreamTrendViewerDrawer__LoadEnd(sender As Object, e As System.EventArgs) Handles Me._LoadEnd
    HandleLoadEnd()
  End Sub
  Private Sub HandleLoadEnd()
    ' Load end may be raised off the UI thread; loading is then marshalled through Invoke.
    ' Thread-abort and disposed errors during shutdown are swallowed, and all others are reported.
    If InvokeRequired Then
      Try
        Dim parentControl = Me.Parent
        If IsDisposed Then Return
        Invoke(New Threading.ThreadStart(AddressOf LoadCommentFile))
      Catch ex As Exception
        If TypeOf ex Is Threading.ThreadAbortException Then
        ElseIf TypeOf ex Is ObjectDisposedException Then
        Else
          Basics.HandleException(Me, ex)
        End If
      End Try
    Else
      LoadCommentFile()
    End If
  End Sub

  Public Overridable Function LoadCommentFile() As Boolean Implements INTERFACEs.IPointStreamViewerComment.LoadCommentFile
    Return LoadCommentFile(CommentFullFilename)
  End Function

  Public Overridable Function LoadCommentFile(commentsFile As String) As Boolean Implements INTERFACEs.IPointStreamViewerComment.LoadCommentFile
    ' A comment file is read only after the data loaded successfully. A missing file returns False
    ' without marking a failure. A read error sets the failure flag, which makes closing skip the
    ' save so the file on disk is left as it was.
    If IsLoadSuccess = False Then Return False
    _commentFileLoadFailed = False
    If Not My.Computer.FileSystem.FileExists(commentsFile) Then Return False

    Try
      _DrawArea.LoadFromFile(commentsFile)
      ' Loaded comments carry car-system points, so they are fitted to pixels before the refresh.
      If _DrawArea.DrawList.Count > 0 Then
        FitDrawObjects()
        DirectCast(DrawArea, Control).Refresh()
        SetStateDrawAreaReadOnly()
      End If
    Catch ex As Exception
      _commentFileLoadFailed = True
      Return False
    End Try
    Return True
  End Function

  Private _commentFileLoadFailed As Boolean
#End Region

#Region "Comment Close"

  Protected Overrides Function OnClosing(e As OsiControlCancelEventArgs) As Boolean
    Try
      Return MyBase.OnClosing(e)
    Finally
      ' The save runs in Finally, only when closing was not cancelled; it runs even if the base
      ' close throws.
      If e.Cancel = False Then
        trySaveCommentFile()
      End If
    End Try
  End Function

  Private Sub trySaveCommentFile()
    Try
      ' Nothing is saved without channels or a comment file name. All comments are deleted from
      ' the overlay after the save attempt, including when it was skipped after a failed load.
      If OsiChannels.Count = 0 Then Return
      If String.IsNullOrEmpty(CommentFullFilename) Then Return
      If String.IsNullOrEmpty(CommentFullFilename) AndAlso (IsLoadCanceled OrElse IsLoading) Then
      ElseIf _commentFileLoadFailed Then
      Else
        SaveCommentFile()
      End If
      DrawArea.EditDeleteAll()
    Catch ex As Exception
      HandleException(Me, New ExExclamationException(ex.Message))
    End Try
  End Sub

  Public Overridable Function SaveCommentFile() As Boolean Implements INTERFACEs.IPointStreamViewerComment.SaveCommentFile
    Return SaveCommentFile(CommentFullFilename)
  End Function

  Public Function SaveCommentFile(commentsFile As String) As Boolean Implements INTERFACEs.IPointStreamViewerComment.SaveCommentFile
    ' An empty name throws, while missing file-manager pieces or an unsuccessful load give False.
    If String.IsNullOrEmpty(commentsFile) Then Throw New ExNullParamException("commentsFile")
    If IsLoadSuccess = False Then Return False
    If _DrawArea Is Nothing Then Return False
    If _DrawArea.FileManager Is Nothing Then Return False
    If _DrawArea.FileManager.FileManagerData Is Nothing Then Return False

    ' An empty file is created first when none exists yet.
    If Not My.Computer.FileSystem.FileExists(commentsFile) Then
      Using New IO.StreamWriter(commentsFile)
      End Using
    End If

    ' When zoomed, comments are re-laid against the full X and reversed Y ranges before writing.
    ' They stay in that layout after the save.
    If Zoomed Then
      FitDrawObjects(DirectCast(DrawArea, Control).Size, RangeX, RangeY.Reverse, True)
      FitDrawObjects(DirectCast(DrawArea, Control).Size, RangeX, RangeY.Reverse, False)
    End If

    Return DirectCast(DrawArea, IDrawAreaFile).SaveFile(commentsFile)
  End Function

  Public Overridable ReadOnly Property CommentFullFilename As String Implements INTERFACEs.IPointStreamViewerComment.CommentFullFilename
    Get
      ' No data file name means no comment file name.
      If String.IsNullOrEmpty(FullFilename) Then Return Nothing
      Return FullFilename & ConstComment
    End Get
  End Property

#End Region

End Class
