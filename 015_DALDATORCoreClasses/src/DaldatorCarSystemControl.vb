' Hosts an ICarSystem drawing engine inside a PictureBox and forwards nearly all drawing, range,
' scaling, colour and coordinate members to it. The constructor gets the engine from the
' overridable CreateCarSystem. Most forwarding methods call CheckIfCritical first and throw
' ExNullParamException when no engine is set, while getters return default values instead. OnPaint
' lends the paint Graphics to the engine, raises _PrePaint and the base paint, then takes the
' Graphics back, and turns any exception into an error message drawn on later paints. CopyClip
' reuses that pipeline to render into a bitmap, with _copyingClip keeping size and AutoSize
' changes off the screen control.
Option Strict On

Imports System.ComponentModel
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.EventArgs
''' <summary>
'''DaldatorCarSystemControl is a control to managed a carSystem (daldator system) 
'''The class implements the interface : 
'''ICarSystemControl     which it encapsulates an daldator carSystem
'''  ICarSystems
''' </summary>
<Serializable()> _
<DefaultEvent("Paint")> _
<DebuggerDisplay("{ToString}")> _
<System.ComponentModel.TypeConverter(GetType(ExpandableObjectConverter))> _
<ToolboxBitmap("C:\DALDATOR\FrameWork\CarSystemControl\Control\Resources\CarSys16x16.png")> _
Public Class DaldatorCarSystemControl
    Inherits PictureBox
    Implements ICarSystemControl, IDrawArea, IScaleable, ITransparentImage, IImagePadding, IImageBand

    ''' <summary>
    ''' The engine that every forwarding member delegates to. It is Nothing when CreateCarSystem or
    ''' SetCarSysImpl supplied Nothing, and after Dispose released an IDisposable engine.
    ''' IsCritical, through CarSystemImpl, tests for that state.
    ''' </summary>
    Friend WithEvents _carSystem As ICarSystem
    ''' <summary>
    ''' True only while CopyClip renders into a bitmap. OnSizeChanged and SetAutoSize read it
    ''' through CopyingClip, so the temporary resizing done for the copy never reaches the on-screen
    ''' control. CopyClip saves and restores the previous value, so a copy nested inside another
    ''' keeps the outer flag set.
    ''' </summary>
    Protected Friend _copyingClip As Boolean
    Protected IsDisposing As Boolean

    Private Sub DaldatorCarSystemControl_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
    End Sub

    ''' <summary>
    ''' Builds the control around a fresh engine, then replays font, language, size and axis display
    ''' formats through the normal setters. The engine therefore starts in the same state that later
    ''' changes through those setters would produce.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        ' Set the value of the double-buffering style bits to true.
        SetStyle(ControlStyles.ContainerControl Or ControlStyles.UserPaint Or ControlStyles.Selectable Or ControlStyles.UserMouse Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer, True)
        DoubleBuffered = True

        ' Assigning Normal first makes the StretchImage assignment a real change, so the
        ' PictureBox recomputes its layout even when StretchImage was already current. SetAutoSize
        ' repeats the same pair for the same reason.
        Me.SizeMode = Windows.Forms.PictureBoxSizeMode.Normal
        Me.SizeMode = Windows.Forms.PictureBoxSizeMode.StretchImage

        ' Must run before any forwarding member, since those throw or return defaults without an
        ' engine. CreateCarSystem is Overridable and is called from the constructor, so a derived
        ' override runs before the derived class's own constructor body and cannot rely on its
        ' fields.
        Me.SetCarSysImpl(Me.CreateCarSystem)
        ' Not a no-op: the overridden Font setter calls SetFont, which pushes the inherited base
        ' font into the new engine.
        Me.Font = Me.Font
        Me.Name = Me.[GetType]().Name
        ' TabPage is still Nothing here, so the initial document name holds only the assembly name
        ' and version.
        ctrCopyClipDocumentName()
        ' Raises _LanguageChanged with a Nothing language. This matches _Language, which also
        ' stays Nothing until SetLanguage is called.
        OnLanguageChanged(New LanguageChangedEventArgs(Nothing))
        ' Runs the resize path once at construction. OnResize raises Resize, whose handler gives
        ' the engine a clip rectangle of the current size minus one pixel, for example
        ' Rectangle(0, 0, 149, 99) for a 150 by 100 control.
        OnResize(System.EventArgs.Empty)

        ' These assignments go through SetRangeXdisplayFormat and SetRangeYdisplayFormat, which
        ' call CheckIfCritical. A CreateCarSystem override that returns Nothing therefore makes
        ' the constructor throw ExNullParamException here.
        RangeXdisplayFormat = "{time}/{date}/{sw}"
        RangeYdisplayFormat = Nothing
    End Sub

    ''' <summary>
    ''' Shadows the inherited IsDisposed only to implement IDisposableEx; the value is the base
    ''' control's own flag.
    ''' </summary>
    Public Shadows ReadOnly Property IsDisposed() As Boolean Implements INTERFACEs.IDisposableEx.IsDisposed
        Get
            Return MyBase.IsDisposed
        End Get
    End Property

    ''' <summary>
    ''' Base disposal runs first, and the draw area, engine, tab page and (on Dispose, not in the
    ''' finalizer, where the bitmap may be finalized already) error image are released afterwards. After the engine is disposed, _carSystem is Nothing: forwarding
    ''' members throw ExNullParamException and getters return defaults. An engine that does not
    ''' implement IDisposable stays referenced.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
        ' Also sets _DrawAreaEventsHandler to Nothing, which unbinds the draw area's CursorChanged
        ' handler from this control.
        SetDrawArea(Nothing)
        If TypeOf CarSystemImpl Is IDisposable Then
            DirectCast(CarSystemImpl, IDisposable).Dispose()
            _carSystem = Nothing
        End If
        ' The tab page is disposed by this control even though it was handed in through
        ' SetTabPage, so callers must not reuse it afterwards. The DirectCast requires the
        ' ITabpage instance to implement IDisposable; otherwise InvalidCastException is thrown
        ' during disposal.
        If _tabpage IsNot Nothing Then
            DirectCast(_tabpage, IDisposable).Dispose()
        End If
        _tabpage = Nothing
        ' Clears the WithEvents field, which detaches the tab page's _TextChanged handler.
        disposeCopyClipDocumentName()
        If disposing Then BitmapEx.Delete(_PaintErrorImg)
    End Sub

    ''' <summary>
    ''' The class's DebuggerDisplay attribute shows this text. Without an engine it falls back to
    ''' the base text; otherwise it is the control name, a comma and the engine's own text.
    ''' </summary>
    Public Overrides Function ToString() As String
        If IsCritical() Then Return MyBase.ToString()
        Return String.Format("{0}, {1}", Me.Name, _carSystem.ToString())
    End Function

    Private Sub DaldatorCarSystemControl_CursorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.CursorChanged
        ' Only a draw area that is a Control has a cursor to mirror; any other IDrawAreaBase is
        ' ignored.
        If TypeOf DrawArea Is Control Then
            ' The draw area's CursorChanged handler is detached while its cursor is assigned.
            ' Otherwise the change would copy straight back to this control and bounce between the
            ' two.
            RemoveHandler _DrawAreaEventsHandler.CursorChanged, AddressOf _DrawAreaEventsHandler_CursorChanged
            CType(DrawArea, Control).Cursor = Me.Cursor
            AddHandler _DrawAreaEventsHandler.CursorChanged, AddressOf _DrawAreaEventsHandler_CursorChanged
        End If
    End Sub

    ''' <summary>
    ''' Stored by SetDrawArea. The same object is held again in _DrawAreaEventsHandler, typed as
    ''' Control so that WithEvents can bind its CursorChanged event.
    ''' </summary>
    Private WithEvents _DrawArea As IDrawAreaBase
    Private WithEvents _DrawAreaEventsHandler As Control
    Private Sub _DrawAreaEventsHandler_CursorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _DrawAreaEventsHandler.CursorChanged
        ' This mirrors DaldatorCarSystemControl_CursorChanged: this control's handler is
        ' detached, so copying the draw area's cursor does not bounce back to the draw area.
        RemoveHandler Me.CursorChanged, AddressOf Me.DaldatorCarSystemControl_CursorChanged
        Me.Cursor = CType(DrawArea, Control).Cursor
        AddHandler Me.CursorChanged, AddressOf Me.DaldatorCarSystemControl_CursorChanged
    End Sub

    Public Overridable Sub SetDrawArea(ByVal value As IDrawAreaBase) Implements ICarSystem.SetDrawArea
        ' Setting the same reference again exits early, so handlers are not rebound for nothing.
        If _DrawArea Is value Then Exit Sub
        _DrawArea = value
        ' The CType needs value to be Nothing or a Control. Any other IDrawAreaBase throws
        ' InvalidCastException after _DrawArea has already been changed. Assigning the WithEvents
        ' field moves the CursorChanged binding to the new control.
        _DrawAreaEventsHandler = CType(value, Control)
    End Sub
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public ReadOnly Property DrawArea() As IDrawAreaBase Implements ICarSystemControl.DrawArea
        Get
            Return _DrawArea
        End Get
    End Property
    ''' <summary>
    ''' allows to handle exception in carsystem
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="ex"></param>
    ''' <returns>true if the exception is considered handled</returns>
    Protected Overridable Function HandleException(ByVal sender As Object, ByVal ex As Exception) As Boolean
        ' Without an engine the error is only written out and reported as handled, so callers
        ' carry on.
        If IsCritical() Then
            Debug.WriteError(Me, ex.Message)
            Return True
        End If
        ' The engine decides whether the exception counts as handled. It receives this control as
        ' sender, not the sender passed in.
        Return _carSystem.HandleException(Me, ex)
    End Function
    ''' <summary>
    ''' allows to handle exception in carsystem
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="ex"></param>
    ''' <returns>true if the exception is considered handled</returns>
    Private Function HandleExceptionEx(ByVal sender As Object, ByVal ex As Exception) As Boolean Implements ICarSystem.HandleException
        ' Private explicit implementation of ICarSystem.HandleException. Calls through the
        ' interface therefore reach the overridable HandleException and any derived override.
        Return HandleException(sender, ex)
    End Function
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Sub CheckIfCritical()
        ' Guard at the top of nearly every forwarding method. With no engine it throws
        ' ExNullParamException naming CarSystemImpl, instead of letting a NullReferenceException
        ' surface from the forwarded call.
        If IsCritical() = True Then
            Throw New ExNullParamException("CarSystemImpl")
        End If
    End Sub
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Function IsCritical() As Boolean
        ' Tests the overridable CarSystemImpl property, not the _carSystem field. The forwarding
        ' methods call through the field, so an override of CarSystemImpl changes this test
        ' without changing where calls go.
        Return (CarSystemImpl Is Nothing)
    End Function

    Event _EWindowsMessageCreated(ByVal sender As Object, ByVal e As WindowsMessageCreatedEventArgs) Implements ICarSystemControl._EWindowsMessageCreated

    Protected Overridable Sub OnWindowsMessageCreated(ByVal e As WindowsMessageCreatedEventArgs)
        ' Raised from WndProc for every window message, before the base control processes it.
        RaiseEvent _EWindowsMessageCreated(Me, e)
    End Sub
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' Every message is wrapped and offered to _EWindowsMessageCreated subscribers first. A
        ' subscriber that sets Cancel stops the base control from seeing the message at all,
        ' including paint and mouse messages.
        Dim e As New WindowsMessageCreatedEventArgs(m)
        OnWindowsMessageCreated(e)
        If e.Cancel Then Exit Sub
        MyBase.WndProc(m)
    End Sub
    ''' <summary>
    ''' Do the same as WndProc Because Method was protected
    ''' Can only be called by child of classes
    ''' </summary>
    ''' <param name="m"></param>
    Public Sub WndProcEx(ByRef m As System.Windows.Forms.Message) Implements ICarSystemControl.WndProcEx
        ' Goes straight to the base WndProc, skipping the _EWindowsMessageCreated event and its
        ' Cancel check. Outside code can thus inject a message without it being announced again.
        MyBase.WndProc(m)
    End Sub

    Public Overridable Sub SetClipRectangle(ByVal value As System.Drawing.Rectangle) Implements System.Drawing.ITransparentImage.SetClipRectangle, ICarSystem.SetClipRectangle
        CheckIfCritical()
        _carSystem.SetClipRectangle(value)
    End Sub

    Public Overridable ReadOnly Property ClipRectangle() As System.Drawing.Rectangle Implements ICarSystem.ClipRectangle
        Get
            ' Returning Nothing from a Rectangle property yields Rectangle.Empty. The other
            ' value-type getters below use the same kind of fallback.
            If IsCritical() Then Return Nothing
            Return _carSystem.ClipRectangle
        End Get
    End Property

    <DebuggerNonUserCode()> _
    Public Overridable Function CreateTransparentImage(ByVal imageWidth As UInt16, ByVal imageHeight As UInt16) As Bitmap Implements IImageBand.CreateTransparentImage, ICarSystem.CreateTransparentImage
        ' CopyClip calls this to create its target bitmap when the caller supplies none.
        CheckIfCritical()
        Return _carSystem.CreateTransparentImage(imageWidth, imageHeight)
    End Function
    ''' <summary>
    ''' use to  copy clip
    ''' </summary>
    ''' <param name="imageWidth"></param>
    ''' <param name="imageHeight"></param>
    Public Overridable Function CopyClip(ByVal imageWidth As UInt16, ByVal imageHeight As UInt16) As Bitmap Implements INTERFACEs.ICarSystemControl.CopyClip
        ' The background defaults to opaque white, and a new bitmap is created because no user
        ' image is given.
        Return CopyClip(imageWidth, imageHeight, Color.White, Nothing)
    End Function
    ''' <summary>
    ''' use to  copy clip
    ''' </summary>
    ''' <param name="imageWidth"></param>
    ''' <param name="imageHeight"></param>
    ''' <param name="backGroundColor">if Empty  image build set with transparent color else use this</param>
    Public Overridable Function CopyClip(ByVal imageWidth As UInt16, ByVal imageHeight As UInt16, ByVal backGroundColor As Color) As Bitmap Implements INTERFACEs.ICarSystemControl.CopyClip
        ' Nothing is passed for the ByRef userImage, so the bitmap created inside reaches the
        ' caller only as the return value.
        Return CopyClip(imageWidth, imageHeight, backGroundColor, Nothing)
    End Function

    ''' <summary>
    ''' use to copy Clip
    ''' </summary>
    ''' <param name="imageWidth"></param>
    ''' <param name="imageHeight"></param>
    ''' <param name="backGroundColor">if Empty  image build set with transparent color else use this</param>
    ''' <param name="userImage">if empty or null  all is draw in a buffer and return the buffer
    ''' if exist (Not empty and not null) draw in a buffer and userImage
    ''' </param>
    Public Overridable Function CopyClip(ByVal imageWidth As UInt16, ByVal imageHeight As UInt16, ByVal backGroundColor As Color, ByRef userImage As Bitmap) As Bitmap Implements INTERFACEs.ICarSystemControl.CopyClip
        ' UInt16 cannot be negative, so these tests only catch a zero width or height. That case
        ' returns Nothing before any state is touched.
        If imageWidth <= 0 Then Return Nothing
        If imageHeight <= 0 Then Return Nothing
        ' Saved so that the Finally restores the caller's value, which keeps the flag set when one
        ' copy runs inside another.
        Dim oldCopyingClip As Boolean = _copyingClip
        Try
            _copyingClip = True
            ' With no usable bitmap supplied, the engine creates a transparent one of the
            ' requested size. Because userImage is ByRef, the caller's variable now refers to that
            ' new bitmap.
            If BitmapEx.IsEmptyOrNull(userImage) Then
                userImage = CType(CreateTransparentImage(imageWidth, imageHeight), Bitmap)
            End If
            Dim oldAutoSize As Boolean = Me.AutoSize
            ' With _copyingClip already True, SetAutoSize changes only the engine's AutoSize,
            ' leaving the screen control's base AutoSize and layout alone.
            Me.SetAutoSize(False)
            Dim oldBounds As Rectangle = Me.CarSysBounds
            ' The engine now draws into the bitmap area instead of the control area. The far edge
            ' is inclusive: a 200 by 100 copy gives Rectangle(0, 0, 199, 99), matching the
            ' minus-one clip rectangle set on resize.
            Me.SetCarSysBounds(New Rectangle(0, 0, imageWidth - 1, imageHeight - 1))

            Using g As Graphics = Graphics.FromImage(userImage)
                ' Select Case uses the Color equality operator, which also compares known-colour
                ' identity. Only Color.Empty and Color.Transparent themselves skip the clear and
                ' leave the engine's transparent bitmap as it is. Any other colour, even a
                ' zero-alpha one built by FromArgb, is passed to Clear.
                Select Case backGroundColor
                    Case Color.Empty, Color.Transparent
                    Case Else
                        g.Clear(backGroundColor)
                End Select
                ' The engine now draws on the bitmap's Graphics. OnPaint is the same
                ' NotOverridable pipeline used on screen, so _PrePaint and Paint subscribers draw
                ' into the copy too. Its Finally takes the Graphics back before the Using block
                ' disposes it. If an earlier paint failed, only the stored error message is drawn
                ' into the bitmap.
                Me.SetGraphics(g)
                OnPaint(New PaintEventArgs(g, CarSysBounds))
            End Using
            ' Bounds and AutoSize are restored here, outside the Finally. If anything before this
            ' point throws, the engine keeps the copy bounds and AutoSize, and only _copyingClip
            ' is restored.
            SetCarSysBounds(oldBounds)
            SetAutoSize(oldAutoSize)
            ' The returned bitmap is the same object now referenced by userImage, whether supplied
            ' or created.
            Return userImage
        Finally
            _copyingClip = oldCopyingClip
        End Try
    End Function
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public ReadOnly Property CopyingClip() As Boolean Implements INTERFACEs.ICarSystemControl.CopyingClip
        Get
            Return _copyingClip
        End Get
    End Property

    Protected Overrides Sub OnSizeChanged(ByVal e As System.EventArgs)
        ' During a clip copy, size changes are swallowed, so SizeChanged subscribers and base
        ' layout do not react to the temporary copy settings.
        If CopyingClip Then Return
        MyBase.OnSizeChanged(e)
    End Sub

    Public Overridable Property RangeXdisplayFormat() As String Implements IScaleable.RangeXdisplayFormat, ICarSystem.RangeXdisplayFormat
        Get
            ' Checks the field directly rather than calling IsCritical, and returns Nothing with
            ' no engine. The setter below goes through SetRangeXdisplayFormat instead, which
            ' throws in that case, and it discards the Boolean result.
            If _carSystem Is Nothing Then Return Nothing
            Return _carSystem.RangeXdisplayFormat
        End Get
        Set(ByVal value As String)
            Me.SetRangeXdisplayFormat(value)
        End Set
    End Property
    Public Overridable Property RangeYdisplayFormat() As String Implements IScaleable.RangeYdisplayFormat, ICarSystem.RangeYdisplayFormat
        Get
            If _carSystem Is Nothing Then Return Nothing
            Return _carSystem.RangeYdisplayFormat
        End Get
        Set(ByVal value As String)
            Me.SetRangeYdisplayFormat(value)
        End Set
    End Property
    ''' <summary>
    ''' Mode of display
    ''' date {y/m/d} or d {d}
    ''' text                   
    ''' </summary>
    ''' <param name="value"></param>
    Public Overridable Function SetRangeXdisplayFormat(ByVal value As String) As Boolean Implements IScaleable.SetRangeXdisplayFormat, ICarSystem.SetRangeXdisplayFormat
        ' The engine's Boolean result is passed back unchanged; the RangeXdisplayFormat setter
        ' ignores it.
        CheckIfCritical()
        Return _carSystem.SetRangeXdisplayFormat(value)
    End Function
    ''' <summary>
    ''' Mode of display
    ''' date {y/m/d} or d {d}
    ''' text                   
    ''' </summary>
    ''' <param name="value"></param>
    Public Overridable Function SetRangeYdisplayFormat(ByVal value As String) As Boolean Implements IScaleable.SetRangeYdisplayFormat, ICarSystem.SetRangeYdisplayFormat
        CheckIfCritical()
        Return _carSystem.SetRangeYdisplayFormat(value)
    End Function

    Event _RangeTextChanged(ByVal sender As Object, ByVal e As CarSystemEventArgs) Implements ICarSystemControl._RangeTextChanged
    ''' <summary>
    ''' Raised by SetRangeXtext and SetRangeYtext when the new text differs from the previous one;
    ''' the event args name the axis.
    ''' </summary>
    Protected Overridable Sub OnRangeTextChanged(ByVal e As CarSystemEventArgs)
        RaiseEvent _RangeTextChanged(Me, e)
    End Sub

    Event _RangeUnitChanged(ByVal sender As Object, ByVal e As CarSystemEventArgs) Implements ICarSystemControl._RangeUnitChanged
    ''' <summary>
    ''' Raised by SetRangeXunit and SetRangeYunit only when the engine reports the unit as set.
    ''' </summary>
    Protected Overridable Sub OnRangeUnitChanged(ByVal e As CarSystemEventArgs)
        RaiseEvent _RangeUnitChanged(Me, e)
    End Sub
    '''<summary> recursively look for a back color that is not transparent </summary> 
    Public Function FindGoodBackColor(ByVal control As Control) As Color
        ' Walks up the parent chain until it finds a BackColor that is not transparent. For a
        ' transparent control inside a transparent panel on a form with an opaque colour, the
        ' form's colour is returned. If even the topmost ancestor is transparent, Transparent
        ' itself is returned, and a Nothing control gives Color.Empty. For this class, BackColor
        ' reads the engine's ClipBackColor.
        If control Is Nothing Then Return Color.Empty
        If control.BackColor = Color.Transparent Then
            If control.Parent Is Nothing Then Return control.BackColor
            Return FindGoodBackColor(control.Parent)
        Else
            Return control.BackColor
        End If
    End Function

#Region "Need forceNextSetAxis???"
    ''' <summary>
    ''' Only ForceNextSetXXX and DeForceNextSetXXX write this flag in this class; being Protected,
    ''' it can be read by derived controls.
    ''' </summary>
    Protected _forceNextSetXXX As Boolean
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub ForceNextSetXXX() Implements INTERFACEs.ICarSystemControl.ForceNextSetXXX
        _forceNextSetXXX = True
    End Sub
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub DeForceNextSetXXX() Implements INTERFACEs.ICarSystemControl.DeForceNextSetXXX
        _forceNextSetXXX = False
    End Sub
#End Region

#Region "CarSystem"

    Public Overridable Sub DrawEmpty() Implements ICarSystem.DrawEmpty
        CheckIfCritical()
        ' This and the forwarding members below share one pattern: CheckIfCritical first, then the
        ' same call on the engine with the same arguments, returning its result unchanged. Later
        ' comments mark only the departures from it.
        _carSystem.DrawEmpty()
    End Sub

    Public Overridable Sub DrawAxis() Implements ICarSystem.DrawAxis
        CheckIfCritical()
        _carSystem.DrawAxis()
    End Sub
    Public Overridable Sub DrawAxisX() Implements ICarSystem.DrawAxisX
        CheckIfCritical()
        _carSystem.DrawAxisX()
    End Sub
    Public Overridable Sub DrawAxisY() Implements ICarSystem.DrawAxisY
        CheckIfCritical()
        _carSystem.DrawAxisY()
    End Sub

    Public Overridable Function DrawPoints(ByVal pointArray As System.Drawing.Point()) As System.Drawing.Point() Implements ICarSystem.DrawPoints
        CheckIfCritical()
        Return _carSystem.DrawPoints(pointArray)
    End Function

    Public Overridable Function DrawPoints(ByVal pointArray As System.Drawing.Point(), ByVal pen As System.Drawing.Pen) As System.Drawing.Point() Implements ICarSystem.DrawPoints
        CheckIfCritical()
        Return _carSystem.DrawPoints(pointArray, pen)
    End Function

    Public Overridable Function DrawPoints(ByVal pointArray As System.Drawing.Point(), ByVal pen As System.Drawing.Pen, ByVal pointStepped As Boolean) As System.Drawing.Point() Implements ICarSystem.DrawPoints
        CheckIfCritical()
        Return _carSystem.DrawPoints(pointArray, pen, pointStepped)
    End Function

    Public Overridable Function DrawPoints(ByVal pointArray As System.Drawing.Point(), ByVal pen As System.Drawing.Pen, ByVal pointStepped As Boolean, ByVal pointMarked As Boolean) As System.Drawing.Point() Implements ICarSystem.DrawPoints
        CheckIfCritical()
        Return _carSystem.DrawPoints(pointArray, pen, pointStepped, pointMarked)
    End Function

    Public Overridable Function DrawPoints(ByVal pointArray As System.Drawing.Point(), ByVal pen As System.Drawing.Pen, ByVal pointStepped As Boolean, ByVal pointMarked As Boolean, ByVal flags As Core.Classes.OsiFlagCollection, ByVal flagFont As System.Drawing.Font, ByVal flagVisible As Boolean) As System.Drawing.Point() Implements ICarSystem.DrawPoints
        ' This overload, like its OsiPointF counterpart below, has no CheckIfCritical guard. With
        ' no engine the call fails with NullReferenceException instead of ExNullParamException.
        Return _carSystem.DrawPoints(pointArray, pen, pointStepped, pointMarked, flags, flagFont, flagVisible)
    End Function

    Public Overridable Function DrawPoints(ByVal pointArrayF As Core.Structures.OsiPointF()) As System.Drawing.Point() Implements ICarSystem.DrawPoints
        CheckIfCritical()
        Return _carSystem.DrawPoints(pointArrayF)
    End Function

    Public Overridable Function DrawPoints(ByVal pointArrayF As Core.Structures.OsiPointF(), ByVal pen As System.Drawing.Pen) As System.Drawing.Point() Implements ICarSystem.DrawPoints
        CheckIfCritical()
        Return _carSystem.DrawPoints(pointArrayF, pen)
    End Function

    Public Overridable Function DrawPoints(ByVal pointArrayF As Core.Structures.OsiPointF(), ByVal pen As System.Drawing.Pen, ByVal pointStepped As Boolean) As System.Drawing.Point() Implements ICarSystem.DrawPoints
        CheckIfCritical()
        Return _carSystem.DrawPoints(pointArrayF, pen, pointStepped)
    End Function

    Public Overridable Function DrawPoints(ByVal pointArrayF As Core.Structures.OsiPointF(), ByVal pen As System.Drawing.Pen, ByVal pointStepped As Boolean, ByVal pointMarked As Boolean) As System.Drawing.Point() Implements ICarSystem.DrawPoints
        CheckIfCritical()
        Return _carSystem.DrawPoints(pointArrayF, pen, pointStepped, pointMarked)
    End Function

    Public Overridable Function DrawPoints(ByVal pointArrayF As Core.Structures.OsiPointF(), ByVal pen As System.Drawing.Pen, ByVal pointStepped As Boolean, ByVal pointMarked As Boolean, ByVal flags As OsiFlagCollection, ByVal flagFont As System.Drawing.Font, ByVal flagVisible As Boolean) As System.Drawing.Point() Implements ICarSystem.DrawPoints
        Return _carSystem.DrawPoints(pointArrayF, pen, pointStepped, pointMarked, flags, flagFont, flagVisible)
    End Function

    ''' <summary>
    ''' The STpoint overloads also implement IDrawArea.DrawPoints, so a caller holding only the
    ''' IDrawArea interface reaches the same engine calls.
    ''' </summary>
    Public Overridable Function DrawPoints(ByVal pointArray As Core.Structures.STpoint()) As System.Drawing.Point() Implements IDrawArea.DrawPoints, ICarSystem.DrawPoints
        CheckIfCritical()
        Return _carSystem.DrawPoints(pointArray)
    End Function

    Public Overridable Function DrawPoints(ByVal pointArray As Core.Structures.STpoint(), ByVal pen As System.Drawing.Pen) As System.Drawing.Point() Implements IDrawArea.DrawPoints, ICarSystem.DrawPoints
        CheckIfCritical()
        Return _carSystem.DrawPoints(pointArray, pen)
    End Function
    Public Overridable Function DrawPoint(ByVal x As Double, ByVal y As Double) As System.Drawing.Point Implements IDrawArea.DrawPoint, ICarSystem.DrawPoint
        CheckIfCritical()
        Return _carSystem.DrawPoint(x, y)
    End Function

    Public Overridable Function DrawPoint(ByVal x As Double, ByVal y As Double, ByVal text As String) As System.Drawing.Point Implements IDrawArea.DrawPoint, ICarSystem.DrawPoint
        CheckIfCritical()
        Return _carSystem.DrawPoint(x, y, text)
    End Function

    Public Overridable Function DrawLine(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double) As System.Drawing.Point() Implements IDrawArea.DrawLine, ICarSystem.DrawLine
        CheckIfCritical()
        Return _carSystem.DrawLine(x1, y1, x2, y2)
    End Function

    ''' <summary>
    ''' DrawRectangle and FillRectangle are not Overridable, so derived controls cannot intercept
    ''' them, unlike most drawing members here.
    ''' </summary>
    Public Function DrawRectangle(ByVal xRange As Core.Structures.RangeF, ByVal yRange As Core.Structures.RangeF) As System.Drawing.Rectangle Implements IDrawArea.DrawRectangle, ICarSystem.DrawRectangle
        CheckIfCritical()
        Return _carSystem.DrawRectangle(xRange, yRange)
    End Function

    Public Function FillRectangle(ByVal rect As System.Drawing.Rectangle) As System.Drawing.Rectangle Implements IDrawArea.FillRectangle, ICarSystem.FillRectangle
        CheckIfCritical()
        Return _carSystem.FillRectangle(rect)
    End Function
    Public Function FillRectangle(ByVal xRange As Core.Structures.RangeF, ByVal yRange As Core.Structures.RangeF) As System.Drawing.Rectangle Implements IDrawArea.FillRectangle, ICarSystem.FillRectangle
        CheckIfCritical()
        Return _carSystem.FillRectangle(xRange, yRange)
    End Function

    Public Overridable Sub DrawGridsX() Implements ICarSystem.DrawGridsX
        CheckIfCritical()
        _carSystem.DrawGridsX()
    End Sub
    Public Overridable Sub DrawGridsY() Implements ICarSystem.DrawGridsY
        CheckIfCritical()
        _carSystem.DrawGridsY()
    End Sub
    Public Sub DrawGrids() Implements IDrawArea.DrawGrids, ICarSystem.DrawGrids
        CheckIfCritical()
        _carSystem.DrawGrids()
    End Sub

    Public Sub DrawGrids(ByVal gridsX() As Double, ByVal drawPen As System.Drawing.Pen) Implements IDrawArea.DrawGrids, ICarSystem.DrawGrids
        CheckIfCritical()
        _carSystem.DrawGrids(gridsX, drawPen)
    End Sub

    Public Sub DrawGrids(ByVal drawPen As System.Drawing.Pen) Implements IDrawArea.DrawGrids, ICarSystem.DrawGrids
        CheckIfCritical()
        _carSystem.DrawGrids(drawPen)
    End Sub

    ''' <summary>
    ''' Returns the centered rectangle
    ''' </summary>
    Public Overridable Function DrawTitleX() As System.Drawing.Rectangle Implements ICarSystem.DrawTitleX
        CheckIfCritical()
        Return _carSystem.DrawTitleX()
    End Function
    ''' <summary>
    ''' Returns the centered rectangle
    ''' </summary>
    Public Overridable Function DrawTitleY() As System.Drawing.Rectangle Implements ICarSystem.DrawTitleY
        CheckIfCritical()
        Return _carSystem.DrawTitleY()
    End Function

    ''' <summary>
    ''' Factory used once, by the constructor; derived controls override it to supply another
    ''' ICarSystem. Returning Nothing leaves the control without an engine, and the constructor then
    ''' throws when it sets the display formats.
    ''' </summary>
    Public Overridable Function CreateCarSystem() As ICarSystem
        Return New CarSystemClass
    End Function
    ''' <summary>
    ''' Swaps the engine without a guard, without disposing the previous one and without copying its
    ''' ranges. Nothing is accepted and makes the control critical. CopyRangeDataFromCarSystemImpl
    ''' can carry the ranges over from the old engine.
    ''' </summary>
    Public Sub SetCarSysImpl(ByVal value As ICarSystem) Implements INTERFACEs.ICarSystemControl.SetCarSysImpl
        _carSystem = value
    End Sub
    Public Sub SetRenderer(ByVal value As Object) Implements ICarSystem.SetRenderer
        ' No CheckIfCritical guard: without an engine this throws NullReferenceException.
        _carSystem.SetRenderer(value)
    End Sub

    Public Overridable Sub SetCarSysBounds(ByVal value As System.Drawing.Rectangle) Implements ICarSystem.SetCarSysBounds
        CheckIfCritical()
        ' Sets where the engine draws; CopyClip switches it to the bitmap area and back.
        _carSystem.SetCarSysBounds(value)
    End Sub

    Public Overridable Sub SetGraphics(ByVal g As System.Drawing.Graphics) Implements ICarSystem.SetGraphics
        CheckIfCritical()
        ' OnPaint and CopyClip set this to the current Graphics, and OnPaint resets it to Nothing
        ' afterwards. The g property exposes whatever is currently set.
        _carSystem.SetGraphics(g)
    End Sub

    Public Overridable Sub SetCarSysBackColor(ByVal value As System.Drawing.Color) Implements ICarSystem.SetCarSysBackColor
        CheckIfCritical()
        _carSystem.SetCarSysBackColor(value)
    End Sub

    Public Overridable Function Contains(ByVal x As Double, ByVal y As Double) As Boolean Implements ICarSystem.Contains
        CheckIfCritical()
        Return _carSystem.Contains(x, y)
    End Function

    Public Overridable Function Contains(ByVal p As Core.Structures.OsiPointF) As Boolean Implements ICarSystem.Contains
        CheckIfCritical()
        Return _carSystem.Contains(p)
    End Function

    Public Overridable Function SetRangeX(ByVal value As RangeF) As Boolean Implements ICarSystem.SetRangeX
        CheckIfCritical()
        Return _carSystem.SetRangeX(value)
    End Function

    Public Overridable Function SetRangeX(ByVal value As Range) As Boolean Implements ICarSystem.SetRangeX
        CheckIfCritical()
        Return _carSystem.SetRangeX(value)
    End Function

    Public Overridable Function SetRangeY(ByVal value As Range) As Boolean Implements ICarSystem.SetRangeY
        CheckIfCritical()
        Return _carSystem.SetRangeY(value)
    End Function

    Public Overridable Sub SetRangeXgridCount(ByVal value As Integer) Implements ICarSystem.SetRangeXgridCount
        CheckIfCritical()
        _carSystem.SetRangeXgridCount(value)
    End Sub
    Public Overridable Sub SetRangeXgridUserStep(ByVal value As Double) Implements ICarSystem.SetRangeXgridUserStep
        CheckIfCritical()
        _carSystem.SetRangeXgridUserStep(value)
    End Sub
    Public Overridable Sub SetRangeYgridUserStep(ByVal value As Double) Implements ICarSystem.SetRangeYgridUserStep
        CheckIfCritical()
        _carSystem.SetRangeYgridUserStep(value)
    End Sub

    Public Overridable Sub SetRangeXtext(ByVal value As String) Implements ICarSystem.SetRangeXtext
        CheckIfCritical()
        ' The text is compared before the engine changes it, so the event fires only on a real
        ' change. VB string inequality treats Nothing and an empty string as equal, so changing
        ' from Nothing to "" raises nothing.
        Dim shouldRaiseRangeTextChanged As Boolean = _
            RangeXtext <> value
        _carSystem.SetRangeXtext(value)
        If shouldRaiseRangeTextChanged = True Then
            OnRangeTextChanged(New CarSystemEventArgs(Me, Axis.X))
        End If

    End Sub

    Public Overridable Function SetRangeXunit(ByVal value As String) As Boolean Implements ICarSystem.SetRangeXunit
        CheckIfCritical()
        ' Unlike the text setters, the event here depends on the engine's Boolean result, not on a
        ' comparison made by this control.
        If _carSystem.SetRangeXunit(value) = True Then
            OnRangeUnitChanged(New CarSystemEventArgs(Me, Axis.X))
            Return True
        Else
            Return False
        End If
    End Function

    Public Overridable Function SetRangeYunit(ByVal value As String) As Boolean Implements ICarSystem.SetRangeYunit
        CheckIfCritical()
        If _carSystem.SetRangeYunit(value) = True Then
            OnRangeUnitChanged(New CarSystemEventArgs(Me, Axis.Y))
            Return True
        Else
            Return False
        End If
    End Function
    Public Overridable Sub SetRangeXbackColor(ByVal value As System.Drawing.Color) Implements ICarSystem.SetRangeXbackColor
        CheckIfCritical()
        ' Range colours, start dates, scaling data, tick options and text alignment are reached
        ' through the engine's IScaling view rather than through ICarSystem.
        DirectCast(_carSystem, IScaling).SetRangeXbackColor(value)
    End Sub
    Public Overridable Sub SetRangeYbackColor(ByVal value As System.Drawing.Color) Implements ICarSystem.SetRangeYbackColor
        CheckIfCritical()
        DirectCast(_carSystem, IScaling).SetRangeYbackColor(value)
    End Sub
    Public Overridable Function SetRangeY(ByVal value As Core.Structures.RangeF) As Boolean Implements ICarSystem.SetRangeY
        CheckIfCritical()
        Return _carSystem.SetRangeY(value)
    End Function

    Public Overridable Sub SetRangeYgridCount(ByVal value As Integer) Implements ICarSystem.SetRangeYgridCount
        CheckIfCritical()
        _carSystem.SetRangeYgridCount(value)
    End Sub

    Public Overridable Sub SetRangeYtext(ByVal value As String) Implements ICarSystem.SetRangeYtext
        CheckIfCritical()
        Dim shouldRaiseRangeTextChanged As Boolean = _
             RangeYtext <> value
        _carSystem.SetRangeYtext(value)
        If shouldRaiseRangeTextChanged = True Then
            OnRangeTextChanged(New CarSystemEventArgs(Me, Axis.Y))
        End If
    End Sub
    ''' <param name="value"></param>
    ''' <remarks>In carSystem range</remarks>
    Public Overridable Function GetPositionX(ByVal value As Double) As Double Implements ICarSystem.GetPositionX
        ' Position and axis-value conversions are pure forwards; this control adds no scaling of
        ' its own.
        CheckIfCritical()
        Return _carSystem.GetPositionX(value)
    End Function

    ''' <param name="value"></param>
    ''' <remarks> In carSystem range</remarks>
    Public Overridable Function GetPositionY(ByVal value As Double) As Double Implements ICarSystem.GetPositionY
        CheckIfCritical()
        Return _carSystem.GetPositionY(value)
    End Function

    ''' <param name="xPosition"></param>
    ''' <remarks>In carSystem Range</remarks>
    Public Overridable Function GetCarSysX(ByVal xPosition As Double) As Double Implements ICarSystem.GetCarSysX
        CheckIfCritical()
        Return _carSystem.GetCarSysX(xPosition)
    End Function
    ''' <param name="yPosition"></param>
    ''' <remarks> In carSystem Range  </remarks>
    Public Overridable Function GetCarSysY(ByVal yPosition As Double) As Double Implements ICarSystem.GetCarSysY
        CheckIfCritical()
        Return _carSystem.GetCarSysY(yPosition)
    End Function

    ''' <summary>
    ''' Grid arrays come straight from the engine. DrawScalingX and DrawScalingY fall back to these
    ''' when no grids are passed.
    ''' </summary>
    Public Function GetGridsY() As Double() Implements IDrawArea.GetGridsY, ICarSystem.GetGridsY
        CheckIfCritical()
        Return _carSystem.GetGridsY()
    End Function

    Public Function GetGridsY(ByVal griduserStep As Double) As Double() Implements IDrawArea.GetGridsY, ICarSystem.GetGridsY
        CheckIfCritical()
        Return _carSystem.GetGridsY(griduserStep)
    End Function

    Public Function GetGridsX() As Double() Implements IDrawArea.GetGridsX, ICarSystem.GetGridsX
        CheckIfCritical()
        Return _carSystem.GetGridsX()
    End Function

    Public Function GetGridsX(ByVal griduserStep As Double) As Double() Implements IDrawArea.GetGridsX, ICarSystem.GetGridsX
        CheckIfCritical()
        Return _carSystem.GetGridsX(griduserStep)
    End Function
    Public Function GetGridX() As Double Implements IDrawArea.GetGridX, ICarSystem.GetGridX
        CheckIfCritical()
        Return _carSystem.GetGridX()
    End Function
    Public Function GetGridY() As Double Implements IDrawArea.GetGridY, ICarSystem.GetGridY
        CheckIfCritical()
        Return _carSystem.GetGridY()
    End Function
    ''' <param name="limitIfOutOfRange"></param>
    ''' <returns>In carSystem range</returns>
    Private Function GetMousePointEx(ByVal control As System.Windows.Forms.Control, Optional ByVal limitIfOutOfRange As Boolean = False, Optional ByVal round As Boolean = False) As Core.Structures.OsiPointF Implements ICarSystem.GetMousePoint
        ' ICarSystem's version takes any control as the mouse reference; the public GetMousePoint
        ' below always passes this control.
        CheckIfCritical()
        Return _carSystem.GetMousePoint(control, limitIfOutOfRange, round)
    End Function
    ''' <param name="limitIfOutOfRange"></param>
    ''' <returns>In carSystem range</returns>
    Public Overridable Function GetMousePoint(Optional ByVal limitIfOutOfRange As Boolean = False, Optional ByVal round As Boolean = False) As Core.Structures.OsiPointF Implements INTERFACEs.ICarSystemControl.GetMousePoint
        CheckIfCritical()
        Return _carSystem.GetMousePoint(Me, limitIfOutOfRange, round)
    End Function

    Public Overridable Sub DrawEmpty(ByVal carSysBackColor As System.Drawing.Color) Implements ICarSystem.DrawEmpty
        CheckIfCritical()
        _carSystem.DrawEmpty(carSysBackColor)
    End Sub

    Public Overridable Sub DrawAxis(ByVal drawPen As System.Drawing.Pen) Implements ICarSystem.DrawAxis
        CheckIfCritical()
        _carSystem.DrawAxis(drawPen)
    End Sub

    Public Overridable Sub DrawAxisX(ByVal drawPen As System.Drawing.Pen) Implements ICarSystem.DrawAxisX
        CheckIfCritical()
        _carSystem.DrawAxisX(drawPen)
    End Sub

    Public Overridable Sub DrawAxisY(ByVal drawPen As System.Drawing.Pen) Implements ICarSystem.DrawAxisY
        CheckIfCritical()
        _carSystem.DrawAxisY(drawPen)
    End Sub

    Public Overridable Function DrawPoint(ByVal x As Double, ByVal y As Double, ByVal drawPen As System.Drawing.Pen) As System.Drawing.Point Implements ICarSystem.DrawPoint
        CheckIfCritical()
        Return _carSystem.DrawPoint(x, y, drawPen)
    End Function

    Public Overridable Function DrawPoint(ByVal x As Double, ByVal y As Double, ByVal text As String, ByVal drawPen As System.Drawing.Pen) As System.Drawing.Point Implements ICarSystem.DrawPoint
        CheckIfCritical()
        Return _carSystem.DrawPoint(x, y, text, drawPen)
    End Function

    Public Overridable Function DrawPoint(ByVal x As Double, ByVal y As Double, ByVal text As String, ByVal pen As System.Drawing.Pen, ByVal backGroundColor As System.Drawing.Color) As System.Drawing.Point Implements ICarSystem.DrawPoint
        CheckIfCritical()
        Return _carSystem.DrawPoint(x, y, text, pen, backGroundColor)
    End Function

    Public Overridable Function DrawLine(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal drawPen As System.Drawing.Pen) As System.Drawing.Point() Implements ICarSystem.DrawLine
        CheckIfCritical()
        Return _carSystem.DrawLine(x1, y1, x2, y2, drawPen)
    End Function

    Public Overridable Function DrawZone(ByVal xRange As Core.Structures.RangeF, ByVal yRange As Core.Structures.RangeF, ByVal brush As System.Drawing.Brush) As System.Drawing.Rectangle Implements ICarSystem.DrawZone
        CheckIfCritical()
        Return _carSystem.DrawZone(xRange, yRange, brush)
    End Function

    Public Overridable Function DrawZone(ByVal xRange As Core.Structures.RangeF, ByVal yRange As Core.Structures.RangeF, ByVal startColor As System.Drawing.Color, ByVal endColor As System.Drawing.Color, ByVal linearGradientMode As System.Drawing.Drawing2D.LinearGradientMode) As System.Drawing.Rectangle Implements ICarSystem.DrawZone
        CheckIfCritical()
        Return _carSystem.DrawZone(xRange, yRange, startColor, endColor, linearGradientMode)
    End Function

    Public Overridable Function DrawZone(ByVal xRange As Core.Structures.RangeF, ByVal yRange As Core.Structures.RangeF) As System.Drawing.Rectangle Implements ICarSystem.DrawZone
        CheckIfCritical()
        Return _carSystem.DrawZone(xRange, yRange)
    End Function

    Public Function FillRectangle(ByVal rect As System.Drawing.Rectangle, ByVal brush As System.Drawing.Brush) As System.Drawing.Rectangle Implements IDrawArea.FillRectangle, ICarSystem.FillRectangle
        CheckIfCritical()
        Return _carSystem.FillRectangle(rect, brush)
    End Function

    Public Function DrawRectangle(ByVal xRange As Core.Structures.RangeF, ByVal yRange As Core.Structures.RangeF, ByVal drawPen As System.Drawing.Pen) As System.Drawing.Rectangle Implements IDrawArea.DrawRectangle, ICarSystem.DrawRectangle
        CheckIfCritical()
        Return _carSystem.DrawRectangle(xRange, yRange, drawPen)
    End Function
    Public Function FillRectangle(ByVal xRange As Core.Structures.RangeF, ByVal yRange As Core.Structures.RangeF, ByVal brush As System.Drawing.Brush) As System.Drawing.Rectangle Implements IDrawArea.FillRectangle, ICarSystem.FillRectangle
        CheckIfCritical()
        Return _carSystem.FillRectangle(xRange, yRange, brush)
    End Function

    Public Overridable Function DrawImage(ByVal image As System.Drawing.Bitmap, ByVal xRange As Core.Structures.RangeF, ByVal yRange As Core.Structures.RangeF) As System.Drawing.Rectangle Implements ICarSystem.DrawImage
        CheckIfCritical()
        Return _carSystem.DrawImage(image, xRange, yRange)
    End Function

    Public Function DrawLogo(ByVal logo As System.Drawing.Bitmap, ByVal textAlign As System.Drawing.ContentAlignment) As System.Drawing.Rectangle Implements ICarSystem.DrawLogo
        CheckIfCritical()
        Return _carSystem.DrawLogo(logo, textAlign)
    End Function

    Public Overridable Sub DrawGridsX(ByVal grids() As Double, ByVal drawPen As System.Drawing.Pen) Implements ICarSystem.DrawGridsX
        CheckIfCritical()
        _carSystem.DrawGridsX(grids, drawPen)
    End Sub

    Public Overridable Sub DrawGridsY(ByVal grids() As Double, ByVal drawPen As System.Drawing.Pen) Implements ICarSystem.DrawGridsY
        CheckIfCritical()
        _carSystem.DrawGridsY(grids, drawPen)
    End Sub

    Public Overridable Sub DrawGridsX(ByVal drawPen As System.Drawing.Pen) Implements ICarSystem.DrawGridsX
        CheckIfCritical()
        _carSystem.DrawGridsX(drawPen)
    End Sub

    Public Overridable Sub DrawGridsY(ByVal drawPen As System.Drawing.Pen) Implements ICarSystem.DrawGridsY
        CheckIfCritical()
        _carSystem.DrawGridsY(drawPen)
    End Sub

    Public Overridable Function DrawMousePoint(ByVal drawPen As System.Drawing.Pen, Optional ByVal round As Boolean = False) As System.Drawing.Point Implements INTERFACEs.ICarSystemControl.DrawMousePoint
        ' The public mouse-drawing overloads pass this control as the reference control. The
        ' private ones further down implement ICarSystem and accept any control.
        CheckIfCritical()
        Return _carSystem.DrawMousePoint(Me, drawPen, round)
    End Function
    Public Overridable Function DrawMouseCross(ByVal drawPen As System.Drawing.Pen, Optional ByVal round As Boolean = False) As System.Drawing.Point Implements INTERFACEs.ICarSystemControl.DrawMouseCross
        CheckIfCritical()
        Return _carSystem.DrawMouseCross(Me, drawPen, round)
    End Function
    Public Overridable Function DrawMouseXaxis(ByVal drawPen As System.Drawing.Pen, Optional ByVal round As Boolean = False) As System.Drawing.Point Implements INTERFACEs.ICarSystemControl.DrawMouseXaxis
        CheckIfCritical()
        Return _carSystem.DrawMouseXaxis(Me, drawPen, round)
    End Function
    Public Overridable Function DrawMouseYaxis(ByVal drawPen As System.Drawing.Pen, Optional ByVal round As Boolean = False) As System.Drawing.Point Implements INTERFACEs.ICarSystemControl.DrawMouseYaxis
        CheckIfCritical()
        Return _carSystem.DrawMouseYaxis(Me, drawPen, round)
    End Function

    Private Function DrawMousePoint(ByVal control As System.Windows.Forms.Control, ByVal drawPen As System.Drawing.Pen, Optional ByVal round As Boolean = False) As System.Drawing.Point Implements ICarSystem.DrawMousePoint
        CheckIfCritical()
        Return _carSystem.DrawMousePoint(control, drawPen, round)
    End Function

    Private Function DrawMouseCross(ByVal control As System.Windows.Forms.Control, ByVal drawPen As System.Drawing.Pen, Optional ByVal round As Boolean = False) As System.Drawing.Point Implements ICarSystem.DrawMouseCross
        CheckIfCritical()
        Return _carSystem.DrawMouseCross(control, drawPen, round)
    End Function

    Private Function DrawMouseXaxis(ByVal control As System.Windows.Forms.Control, ByVal drawPen As System.Drawing.Pen, Optional ByVal round As Boolean = False) As System.Drawing.Point Implements ICarSystem.DrawMouseXaxis
        CheckIfCritical()
        Return _carSystem.DrawMouseXaxis(control, drawPen, round)
    End Function

    Private Function DrawMouseYaxis(ByVal control As System.Windows.Forms.Control, ByVal drawPen As System.Drawing.Pen, Optional ByVal round As Boolean = False) As System.Drawing.Point Implements ICarSystem.DrawMouseYaxis
        CheckIfCritical()
        Return _carSystem.DrawMouseYaxis(control, drawPen, round)
    End Function

    ''' <summary>
    ''' DrawZoomNet takes OsiPointF corners and DrawZoomPxl takes integer Point corners; both return
    ''' the rectangle the engine reports.
    ''' </summary>
    Public Overridable Function DrawZoomNet(ByVal p1 As Core.Structures.OsiPointF, ByVal p2 As Core.Structures.OsiPointF) As System.Drawing.Rectangle Implements ICarSystem.DrawZoomNet
        CheckIfCritical()
        Return _carSystem.DrawZoomNet(p1, p2)
    End Function

    Public Overridable Function DrawZoomPxl(ByVal p1 As System.Drawing.Point, ByVal p2 As System.Drawing.Point) As System.Drawing.Rectangle Implements ICarSystem.DrawZoomPxl
        CheckIfCritical()
        Return _carSystem.DrawZoomPxl(p1, p2)
    End Function

    Public Overridable Function DrawZoomNet(ByVal p1 As Core.Structures.OsiPointF, ByVal p2 As Core.Structures.OsiPointF, ByVal textForeColor As System.Drawing.Color, ByVal backColor As System.Drawing.Color) As System.Drawing.Rectangle Implements ICarSystem.DrawZoomNet
        CheckIfCritical()
        Return _carSystem.DrawZoomNet(p1, p2, textForeColor, backColor)
    End Function

    Public Overridable Function DrawZoomPxl(ByVal p1 As System.Drawing.Point, ByVal p2 As System.Drawing.Point, ByVal textForeColor As System.Drawing.Color, ByVal backColor As System.Drawing.Color) As System.Drawing.Rectangle Implements ICarSystem.DrawZoomPxl
        CheckIfCritical()
        Return _carSystem.DrawZoomPxl(p1, p2, textForeColor, backColor)
    End Function

    ''' <summary>
    ''' Start dates are set through the IScaling view. With no engine, the matching getters report
    ''' DateTime.MinValue.
    ''' </summary>
    Public Overridable Sub SetRangeXstartDate(ByVal value As System.DateTime) Implements ICarSystem.SetRangeXstartDate
        CheckIfCritical()
        DirectCast(_carSystem, IScaling).SetRangeXstartDate(value)
    End Sub

    Public Overridable Sub SetRangeYstartDate(ByVal value As System.DateTime) Implements ICarSystem.SetRangeYstartDate
        CheckIfCritical()
        DirectCast(_carSystem, IScaling).SetRangeYstartDate(value)
    End Sub
#End Region

    <DebuggerNonUserCode()> _
    Public Overridable Sub PerformLanguageChanged() Implements ICarSystemControl.PerformLanguageChanged, IDrawArea.PerformLanguageChanged
        ' Raises _LanguageChanged again with the current language even when it has not changed,
        ' for subscribers that must refresh their texts on demand.
        OnLanguageChanged(New LanguageChangedEventArgs(Language))
    End Sub

    Private _Language As ILanguage
    Public Overridable Sub SetLanguage(ByVal value As ILanguage) Implements ILanguageProperty.SetLanguage

        ' Reference equality: passing the same ILanguage again raises nothing, so
        ' PerformLanguageChanged is the way to force a refresh.
        If _Language Is value Then Exit Sub
        _Language = value
        OnLanguageChanged(New LanguageChangedEventArgs(value))
    End Sub

    Event _LanguageChanged(ByVal sender As Object, ByVal e As LanguageChangedEventArgs) Implements ILanguageProperty._LanguageChanged
    Protected Overridable Sub OnLanguageChanged(ByVal e As LanguageChangedEventArgs)
        RaiseEvent _LanguageChanged(Me, e)
    End Sub
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Overridable ReadOnly Property Language() As ILanguage Implements ILanguageProperty.Language
        Get
            Return _Language
        End Get
    End Property

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overridable Sub OnPrePaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' Raised first in OnPaint_pre_paint_post, while the engine already holds the paint
        ' Graphics. Subscribers can therefore draw through the engine before the base PictureBox
        ' paint runs.
        RaiseEvent _PrePaint(Me, e)
    End Sub
    Event _PrePaint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Implements ICarSystemControl._PrePaint
    Public Overridable ReadOnly Property Renderer() As Object Implements ICarSystem.Renderer
        Get
            ' The getters in this block share one fallback. With no engine they return Nothing,
            ' which for value types becomes the type's default: 0 for Integer and Double, False
            ' for Boolean, Color.Empty, and DateTime.MinValue.
            If IsCritical() Then Return Nothing
            Return _carSystem.Renderer
        End Get
    End Property

    Public Overridable ReadOnly Property RangeX() As Core.Structures.RangeF Implements ICarSystem.RangeX
        Get
            If IsCritical() Then Return Nothing
            Return _carSystem.RangeX
        End Get
    End Property

    Public Overridable ReadOnly Property RangeYgridCount() As Integer Implements ICarSystem.RangeYgridCount
        Get
            If IsCritical() Then Return Nothing
            Return _carSystem.RangeYgridCount
        End Get
    End Property

    Public Overridable ReadOnly Property RangeXgridCount() As Integer Implements ICarSystem.RangeXgridCount
        Get
            If IsCritical() Then Return Nothing
            Return _carSystem.RangeXgridCount
        End Get
    End Property

    Public Overridable ReadOnly Property RangeXgridUserStep() As Double Implements ICarSystem.RangeXgridUserStep
        Get
            If IsCritical() Then Return Nothing
            Return _carSystem.RangeXgridUserStep
        End Get
    End Property

    ''' <summary>
    ''' The getter returns False with no engine. The setter goes through SetRangeXgridAuto, which
    ''' throws in that case, and its result is dropped.
    ''' </summary>
    Public Overridable Property RangeXgridAuto() As Boolean Implements ICarSystem.RangeXgridAuto
        Get
            If IsCritical() Then Return False
            Return _carSystem.RangeXgridAuto
        End Get
        Set(ByVal value As Boolean)
            SetRangeXgridAuto(value)
        End Set
    End Property

    Public Overridable Function SetRangeXgridAuto(ByVal value As Boolean) As Boolean Implements ICarSystem.SetRangeXgridAuto
        CheckIfCritical()
        Return _carSystem.SetRangeXgridAuto(value)
    End Function

    Public Overridable Property RangeYgridAuto() As Boolean Implements ICarSystem.RangeYgridAuto
        Get
            If IsCritical() Then Return False
            Return _carSystem.RangeYgridAuto
        End Get
        Set(ByVal value As Boolean)
            SetRangeYgridAuto(value)
        End Set
    End Property

    Public Overridable Function SetRangeYgridAuto(ByVal value As Boolean) As Boolean Implements ICarSystem.SetRangeYgridAuto
        CheckIfCritical()
        Return _carSystem.SetRangeYgridAuto(value)
    End Function

    Public Overridable ReadOnly Property RangeYgridUserStep() As Double Implements ICarSystem.RangeYgridUserStep
        Get
            If IsCritical() Then Return Nothing
            Return _carSystem.RangeYgridUserStep
        End Get
    End Property

    Public Overridable ReadOnly Property RangeXtext() As String Implements ICarSystem.RangeXtext
        Get
            If IsCritical() Then Return Nothing
            Return _carSystem.RangeXtext
        End Get
    End Property

    Public Overridable ReadOnly Property RangeY() As Core.Structures.RangeF Implements ICarSystem.RangeY
        Get
            If IsCritical() Then Return Nothing
            Return _carSystem.RangeY
        End Get
    End Property

    Public Overridable ReadOnly Property RangeYtext() As String Implements ICarSystem.RangeYtext
        Get
            If IsCritical() Then Return Nothing
            Return _carSystem.RangeYtext
        End Get
    End Property

    Public Overridable ReadOnly Property RangeYunit() As String Implements ICarSystem.RangeYunit
        Get
            If IsCritical() Then Return Nothing
            Return _carSystem.RangeYunit
        End Get
    End Property

    Public Overridable ReadOnly Property RangeXunit() As String Implements ICarSystem.RangeXunit
        Get
            If IsCritical() Then Return Nothing
            Return _carSystem.RangeXunit
        End Get

    End Property

    Public Overridable ReadOnly Property RangeXbackColor() As Color Implements ICarSystem.RangeXbackColor
        Get
            If IsCritical() Then Return Nothing
            Return DirectCast(_carSystem, IScaling).RangeXbackColor
        End Get
    End Property

    Public Overridable ReadOnly Property RangeXforeColor() As Color Implements ICarSystem.RangeXforeColor
        Get
            If IsCritical() Then Return Nothing
            Return DirectCast(_carSystem, IScaling).RangeXforeColor
        End Get
    End Property

    Public Overridable ReadOnly Property RangeYforeColor() As Color Implements ICarSystem.RangeYforeColor
        Get
            If IsCritical() Then Return Nothing
            Return DirectCast(_carSystem, IScaling).RangeYforeColor
        End Get
    End Property

    Public Overridable ReadOnly Property RangeYbackColor() As Color Implements ICarSystem.RangeYbackColor
        Get
            If IsCritical() Then Return Nothing
            Return DirectCast(_carSystem, IScaling).RangeYbackColor
        End Get
    End Property

    Public Overridable ReadOnly Property CarSysBounds() As System.Drawing.Rectangle Implements ICarSystem.CarSysBounds
        Get
            ' Empty with no engine. CopyClip and trydrawErrorMessage read this to find the drawing
            ' area.
            If IsCritical() Then Return Nothing
            Return _carSystem.CarSysBounds
        End Get
    End Property
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Overridable ReadOnly Property CarSystemImpl() As ICarSystem Implements ICarSystemControl.CarSystemImpl
        Get
            Return _carSystem
        End Get
    End Property

    Public Overridable ReadOnly Property g() As System.Drawing.Graphics Implements ICarSystem.g
        Get
            ' The Graphics the engine currently holds. It is set only during OnPaint and CopyClip,
            ' and OnPaint's Finally resets it to Nothing, so outside a paint this is normally
            ' Nothing.
            If IsCritical() Then Return Nothing
            Return _carSystem.g
        End Get
    End Property

    Public Overridable ReadOnly Property CarSysBackColor() As System.Drawing.Color Implements ICarSystem.CarSysBackColor
        Get
            If IsCritical() Then Return Nothing
            Return _carSystem.CarSysBackColor
        End Get
    End Property

    Public Overridable ReadOnly Property RangeXstartDate() As System.DateTime Implements ICarSystem.RangeXstartDate
        Get
            If IsCritical() Then Return Nothing
            Return DirectCast(_carSystem, IScaling).RangeXstartDate
        End Get
    End Property

    Public Overridable ReadOnly Property RangeYstartDate() As System.DateTime Implements ICarSystem.RangeYstartDate
        Get
            If IsCritical() Then Return Nothing
            Return DirectCast(_carSystem, IScaling).RangeYstartDate
        End Get
    End Property

    Public Overridable ReadOnly Property ClipBackColor() As System.Drawing.Color Implements ICarSystem.ClipBackColor
        Get
            ' With no engine, the base BackColor stands in; SetClipBackColor always keeps it in
            ' step.
            If IsCritical() Then Return MyBase.BackColor
            Return _carSystem.ClipBackColor
        End Get
    End Property
    ''' <summary>
    ''' BackColor is rerouted to the engine: reads return ClipBackColor, and writes go to
    ''' SetClipBackColor, which updates both the base control and the engine.
    ''' </summary>
    <Browsable(True)> _
    <EditorBrowsable(System.ComponentModel.EditorBrowsableState.Always)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Overrides Property BackColor() As Color Implements System.Drawing.ITransparentImage.BackColor
        Get
            Return Me.ClipBackColor
        End Get
        Set(ByVal value As Color)
            SetClipBackColor(value)
        End Set
    End Property
    Public Overridable Sub SetClipBackColor(ByVal value As System.Drawing.Color) Implements System.Drawing.ITransparentImage.SetClipBackColor, ICarSystem.SetClipBackColor
        ' The base colour is set first, even without an engine, so the PictureBox background and
        ' BackColorChanged stay in step with the engine.
        MyBase.BackColor = value
        If IsCritical() Then Exit Sub
        _carSystem.SetClipBackColor(value)
    End Sub

    Public Overridable ReadOnly Property CarSysForeColor() As System.Drawing.Color Implements ICarSystem.CarSysForeColor
        Get
            ' Falls back to the base ForeColor, which SetCarSysForeColor always sets.
            If IsCritical() Then Return MyBase.ForeColor
            Return _carSystem.CarSysForeColor
        End Get
    End Property
    ''' <summary>
    ''' ForeColor follows the same scheme as BackColor: reads go to CarSysForeColor and writes to
    ''' SetCarSysForeColor.
    ''' </summary>
    <Browsable(True)> _
    <EditorBrowsable(System.ComponentModel.EditorBrowsableState.Always)> _
    <DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    Public Overrides Property ForeColor() As System.Drawing.Color Implements IDrawArea.ForeColor
        Get
            Return CarSysForeColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            SetCarSysForeColor(value)
        End Set
    End Property

    Public Overridable Sub SetCarSysForeColor(ByVal value As System.Drawing.Color) Implements ICarSystem.SetCarSysForeColor
        ' As in SetClipBackColor: base first, then the engine only when one exists.
        MyBase.ForeColor = value
        If IsCritical() Then Exit Sub
        _carSystem.SetCarSysForeColor(value)
    End Sub

    ''' <summary>
    ''' ICarSystem.Font reports the engine's font, whereas the public Font property below returns
    ''' the base font. SetFont keeps the two equal as long as the font is changed only through it.
    ''' </summary>
    Private ReadOnly Property ICarSystem_Font() As System.Drawing.Font Implements ICarSystem.Font
        Get
            If IsCritical() Then Return MyBase.Font
            Return _carSystem.Font
        End Get
    End Property
    ''' <summary>
    ''' Reads return the base font directly; writes go through SetFont so the engine receives the
    ''' same font.
    ''' </summary>
    <Browsable(True)> _
    <EditorBrowsable(System.ComponentModel.EditorBrowsableState.Always)> _
    <DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    Public Overrides Property Font() As System.Drawing.Font Implements IDrawArea.Font
        Get
            Return MyBase.Font
        End Get
        Set(ByVal value As System.Drawing.Font)
            SetFont(value)
        End Set
    End Property

    Public Overridable Sub SetFont(ByVal value As System.Drawing.Font) Implements ICarSystem.SetFont
        ' The base font is set first, so the control's font changes even with no engine. The
        ' constructor's Font = Font assignment relies on this path to seed the engine.
        MyBase.Font = value
        If IsCritical() Then Exit Sub
        _carSystem.SetFont(value)
    End Sub
    ''' <summary>
    ''' Shadows the base AutoSize. It reports the engine's AutoSize, or the base value with no
    ''' engine, and is read-only here; changes go through SetAutoSize.
    ''' </summary>
    Public Shadows ReadOnly Property AutoSize() As Boolean Implements ICarSystem.AutoSize
        Get
            If IsCritical() Then Return MyBase.AutoSize
            Return _carSystem.AutoSize
        End Get
    End Property
    Public Overridable Sub SetAutoSize(ByVal value As Boolean) Implements ICarSystem.SetAutoSize
        ' A clip copy (CopyClip, CopyChannelTotalViewClip) switches AutoSize off and back while it
        ' draws into a bitmap: only the engine takes it then. Resizing or invalidating the control
        ' on screen would repaint it, and the overview strip copies again on every viewer paint.
        If CopyingClip AndAlso Not IsCritical() Then
            _carSystem.SetAutoSize(value)
            Exit Sub
        End If

        ' Outside a copy, the base PictureBox AutoSize changes first, then the engine's. Without
        ' an engine only the base changes, and the SizeMode refresh below is skipped.
        MyBase.AutoSize = value
        If IsCritical() Then Exit Sub
        _carSystem.SetAutoSize(value)

        'This allows to repaint the picturebox and calculate the SizeMOde property as in its OnPaint()
        Me.SizeMode = Windows.Forms.PictureBoxSizeMode.Normal
        Me.SizeMode = Windows.Forms.PictureBoxSizeMode.StretchImage

    End Sub

    Public ReadOnly Property CarSysPadding() As System.Windows.Forms.Padding Implements ICarSystem.CarSysPadding
        Get
            If IsCritical() Then Return Nothing
            Return _carSystem.CarSysPadding
        End Get
    End Property
    ''' <summary>
    ''' The shadowed Padding always reads back as an empty Padding, whatever was set, and is hidden
    ''' from the designer and serializer. Setting it moves the engine's padding; the base control's
    ''' padding is not changed.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Browsable(False)> _
    Public Shadows Property Padding() As Padding Implements IImagePadding.Padding
        Get
            Return Nothing
        End Get
        Set(ByVal value As Padding)
            SetCarSysPadding(value)
        End Set
    End Property
    Public Overridable Sub SetCarSysPadding(ByVal value As Windows.Forms.Padding) Implements ICarSystem.SetCarSysPadding, IImagePadding.SetPadding
        ' Unlike most setters, this one does nothing without an engine rather than throwing.
        If IsCritical() Then Exit Sub
        _carSystem.SetCarSysPadding(value)
    End Sub

    Public Overridable ReadOnly Property RangeXdata() As ScalingData Implements INTERFACEs.IScaling.RangeXdata
        Get
            ' Each read builds a new ScalingData from this control's own getters. With no engine
            ' it returns Nothing before any of them run.
            If IsCritical() Then Return Nothing
            ' The grid user step is passed as it is, fractional steps included. RangeX is
            ' passed for both range arguments.
            Dim data = New ScalingData(0, RangeX, RangeX, RangeXunit, _
                                                RangeXgridCount, _
                                                RangeXgridUserStep, _
                                                RangeXforeColor, _
                                                RangeXbackColor, _
                                                RangeXstartDate, _
                                                RangeXreversed, RangeXtextAlign, RangeXticksOption, RangeXtext, RangeXdisplayFormat, False)

            Return data
        End Get
    End Property

    Sub SetRangeXdata(ByVal value As ScalingData) Implements ICarSystem.SetRangeXdata
        CheckIfCritical()
        ' The engine applies the whole X scaling description in one call; RangeXdata builds the
        ' matching value for reading.
        DirectCast(_carSystem, IScaling).SetRangeXdata(value)
    End Sub

    Sub SetRangeYdata(ByVal value As ScalingData) Implements ICarSystem.SetRangeYdata
        CheckIfCritical()
        DirectCast(_carSystem, IScaling).SetRangeYdata(value)
    End Sub

    Sub CopyRangeDataFromCarSystemImpl(ByVal carSystemImpl As ICarSystem) Implements ICarSystem.CopyRangeDataFromCarSystemImpl
        CheckIfCritical()
        ' Asks this control's engine to copy range data from another engine, for example after
        ' SetCarSysImpl replaced the engine and the old ranges should be kept.
        DirectCast(_carSystem, IScaling).CopyRangeDataFromCarSystemImpl(carSystemImpl)
    End Sub
    Public Overridable ReadOnly Property RangeYdata() As ScalingData Implements INTERFACEs.IScaling.RangeYdata
        Get
            If IsCritical() Then Return Nothing
            ' Same field order as RangeXdata, built from the Y getters.
            Dim data = New ScalingData(0, _
                                             RangeY, RangeY, RangeYunit, RangeYgridCount, RangeYgridUserStep, RangeYforeColor, RangeYbackColor, RangeYstartDate, RangeYreversed, RangeYtextAlign, RangeYticksOption, RangeYtext, RangeYdisplayFormat, False)
            Return data
        End Get
    End Property

    Public Overrides Sub Refresh() Implements INTERFACEs.ICarSystemControl.Refresh
        ' Called from a worker thread, Refresh marshals itself onto the UI thread with a blocking
        ' Invoke. There InvokeRequired is False, so the Else branch repaints. Exceptions from
        ' Invoke or from the marshalled refresh go to HandleException, whose result is ignored, so
        ' they do not reach the caller.
        If Me.InvokeRequired = True Then
            Try
                Me.Invoke(New System.Threading.ThreadStart(AddressOf Me.Refresh))
            Catch ex As Exception
                HandleException(Me, ex)
            End Try
        Else
            MyBase.Refresh()
        End If
    End Sub
    ''' <summary>
    ''' Refresh only 1 time at define interval ms
    ''' usefullness in the case of a display of values very fast
    ''' </summary>
    ''' <param name="interval"></param>
    Public Overridable Overloads Sub Refresh(ByVal interval As Integer) Implements INTERFACEs.ICarSystemControl.Refresh
        ' Throttle example: Refresh(100) at t=0 sets _refreshDate to t+100 ms and repaints. A
        ' second Refresh(100) at t=40 returns without repainting, and one at t=120 repaints and
        ' moves _refreshDate to t+220. Calls dropped inside the window are never replayed. A
        ' different interval, say 50, passes at once and restarts the window. An interval of 0 or
        ' less always repaints without touching the stored values.
        If interval > 0 Then
            If _refreshInterval = interval _
                AndAlso _refreshDate > DateTime.Now Then Return
            _refreshInterval = interval
            _refreshDate = DateTime.Now.AddMilliseconds(RefreshInterval)
        End If
        Me.Refresh()
    End Sub
    ''' <summary>
    ''' Earliest time at which Refresh(interval) may repaint again; the next field holds the
    ''' interval it was computed from. Both start at their defaults, so the first throttled call
    ''' always repaints.
    ''' </summary>
    Private _refreshDate As Date
    Private _refreshInterval As Integer

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public ReadOnly Property RefreshInterval() As Integer Implements INTERFACEs.ICarSystemControl.RefreshInterval
        Get
            Return _refreshInterval
        End Get
    End Property

    ''' <summary>
    ''' Raises the System.Windows.Forms.Control.Paint event.
    ''' </summary>
    ''' <param name="e">A System.Windows.Forms.PaintEventArgs that contains the event data.</param>
    Protected NotOverridable Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' NotOverridable, so every paint, on screen or in CopyClip, passes through the same error
        ' capture; derived controls hook OnPaint_pre_paint_post instead.
        Try

            ' Once a paint has failed, every later paint skips drawing and only shows the stored
            ' error. _paintErrorMsg is private and assigned only in the Catch below, so the
            ' control stays in that state.
            If Not String.IsNullOrEmpty(_paintErrorMsg) Then Exit Sub
            ' Lends this paint's Graphics to the engine, so the forwarding drawing members used by
            ' paint handlers draw on it.
            SetGraphics(e.Graphics)
            OnPaint_pre_paint_post(e)

        Catch ex As Exception
            ' The full exception text, stack trace included, is recorded before HandleException
            ' runs, so the message is shown even when the exception counts as handled.
            _paintErrorMsg = ex.ToString
            HandleException(Me, ex)
        Finally
            SetGraphics(Nothing) 'Required, it is a bug
            ' Runs on every paint, failed or not, and draws nothing while no error is stored. It
            ' draws straight on e.Graphics, not through the engine, whose Graphics was just taken
            ' back.
            trydrawErrorMessage(e)
        End Try
    End Sub
    ''' <summary>
    ''' Raises pre paint, paint and post paint. 
    ''' </summary>
    ''' <param name="e"></param>
    Protected Overridable Sub OnPaint_pre_paint_post(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' Order matters: _PrePaint subscribers draw first, then the base PictureBox paint draws
        ' its image and raises Paint. A stretched image can therefore cover what _PrePaint drew.
        OnPrePaint(e)

        MyBase.OnPaint(e)

    End Sub

    Private _paintErrorMsg As String
    ''' <summary>
    ''' Loaded once per control from the project resources, and released with BitmapEx.Delete when
    ''' Dispose is called with disposing True.
    ''' </summary>
    Private _PaintErrorImg As Bitmap = My.Resources.Error_32
    Private Sub trydrawErrorMessage(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' Nothing is drawn without a stored message or a usable error image.
        If String.IsNullOrEmpty(_paintErrorMsg) OrElse Not BitmapEx.IsNotEmptyOrNull(_PaintErrorImg) Then Exit Sub

        ' The left 50 pixels of CarSysBounds hold the error image and the rest holds the text.
        ' With bounds (0, 0, 400, 200) and a 30 by 30 image, the text area runs from x 50 to 400
        ' (width 350). The image goes at (10, 85), since (50 - 30) / 2 = 10 and (200 - 30) / 2 =
        ' 85. The point named center is thus the image's top-left corner, placed so the image is
        ' centred in its strip.
        Dim bounds As Rectangle = CarSysBounds
        Dim rectErrorImg As Rectangle = bounds
        rectErrorImg.Width = 50
        bounds.Location = New Point(bounds.Location.X + rectErrorImg.Width, bounds.Location.Y)
        bounds.Width -= rectErrorImg.Width
        Dim center As New Point
        center.X = CInt(rectErrorImg.Location.X + (rectErrorImg.Width - _PaintErrorImg.Width) / 2.0)
        center.Y = CInt(rectErrorImg.Location.Y + (rectErrorImg.Height - _PaintErrorImg.Height) / 2.0)
        e.Graphics.DrawImage(_PaintErrorImg, center)
        Using sf As New StringFormat
            sf.LineAlignment = StringAlignment.Center
            ' Every line break is doubled to space out the lines of the exception text. The text
            ' is vertically centred in its area and drawn in red with the control's font.
            e.Graphics.DrawString(_paintErrorMsg.Replace(vbCrLf, vbCrLf & vbCrLf), Font, Brushes.Red, bounds, sf)
        End Using

    End Sub

    Private Sub DaldatorCarSystemControl_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint

    End Sub
#Region "Resize and copy clip"
    Private Sub DALDATORCarSystemControl_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' With no engine the resize is ignored. Otherwise the engine's clip rectangle tracks the
        ' control size minus one, so 300 by 200 gives Rectangle(0, 0, 299, 199).
        If IsCritical() = True Then Exit Sub
        _carSystem.SetClipRectangle(New Rectangle(0, 0, Me.Width - 1, Me.Height - 1))

    End Sub
    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        Try
            ' IsResizing reports True for the whole base OnResize, including Resize subscribers
            ' such as the handler above. The Finally clears it even if a subscriber throws.
            _isResizing = True
            MyBase.OnResize(e)
        Finally
            _isResizing = False
        End Try
    End Sub
    Private _isResizing As Boolean
    Public Overridable ReadOnly Property IsResizing() As Boolean Implements INTERFACEs.ICarSystemControl.IsResizing
        Get
            Return _isResizing
        End Get
    End Property
#End Region

#Region "Cross Language only SetLanguage (These methods should be used internally for CarSysControl only)"

    ''' <summary>
    ''' Reversal flags are plain forwards; the getters below return False with no engine.
    ''' </summary>
    Public Overridable Sub SetRangeXreversed(ByVal value As Boolean) Implements ICarSystem.SetRangeXreversed
        CheckIfCritical()
        _carSystem.SetRangeXreversed(value)

    End Sub
    Public Overridable Sub SetRangeYreversed(ByVal value As Boolean) Implements ICarSystem.SetRangeYreversed
        CheckIfCritical()
        _carSystem.SetRangeYreversed(value)

    End Sub

    Public Overridable ReadOnly Property RangeXreversed() As Boolean Implements ICarSystem.RangeXreversed
        Get
            If IsCritical() Then Return Nothing
            Return _carSystem.RangeXreversed
        End Get

    End Property
    Public Overridable ReadOnly Property RangeYreversed() As Boolean Implements ICarSystem.RangeYreversed
        Get
            If IsCritical() Then Return Nothing
            Return _carSystem.RangeYreversed
        End Get

    End Property

    ''' <summary>
    ''' Tick options and text alignment are set through the engine's IScaling view; the matching
    ''' getters further down return defaults when no engine is set.
    ''' </summary>
    Public Overridable Sub SetRangeXticksOption(ByVal value As ScalingTickOption) Implements IScaling.SetRangeXticksOption
        CheckIfCritical()
        Dim scaling As IScaling = DirectCast(_carSystem, IScaling)
        scaling.SetRangeXticksOption(value)
    End Sub
    Public Overridable Sub SetRangeYticksOption(ByVal value As ScalingTickOption) Implements IScaling.SetRangeYticksOption
        CheckIfCritical()
        Dim scaling As IScaling = DirectCast(_carSystem, IScaling)
        scaling.SetRangeYticksOption(value)
    End Sub

#End Region
#Region "Cross Language"

    Public Overridable Sub SetRangeXtextAlign(ByVal value As System.Drawing.ContentAlignment) Implements IScaling.SetRangeXtextAlign
        CheckIfCritical()
        Dim scaling As IScaling = DirectCast(_carSystem, IScaling)
        scaling.SetRangeXtextAlign(value)
    End Sub
    Public Overridable Sub SetRangeYtextAlign(ByVal value As System.Drawing.ContentAlignment) Implements IScaling.SetRangeYtextAlign
        CheckIfCritical()
        Dim scaling As IScaling = DirectCast(_carSystem, IScaling)
        scaling.SetRangeYtextAlign(value)
    End Sub
    ''' <summary>
    ''' Scale and tick drawing in this region forwards to the same IScaling view. The overloads with
    ''' a grids array pass positions chosen by the caller, such as those from GetGridsX or
    ''' GetGridsY.
    ''' </summary>
    Public Overridable Sub DrawRangeXscaling() Implements IScaling.DrawRangeXscaling
        CheckIfCritical()
        Dim scaling As IScaling = DirectCast(_carSystem, IScaling)
        scaling.DrawRangeXscaling()
    End Sub

    Public Overridable Sub DrawRangeYscaling() Implements IScaling.DrawRangeYscaling
        CheckIfCritical()
        Dim scaling As IScaling = DirectCast(_carSystem, IScaling)
        scaling.DrawRangeYscaling()
    End Sub

    Public Overridable Sub DrawRangeXscaling(ByVal textForeColor As System.Drawing.Color, ByVal textAlign As System.Drawing.ContentAlignment) Implements IScaling.DrawRangeXscaling
        CheckIfCritical()
        Dim scaling As IScaling = DirectCast(_carSystem, IScaling)
        scaling.DrawRangeXscaling(textForeColor, textAlign)
    End Sub

    Public Overridable Sub DrawRangeXscaling(ByVal textForeColor As System.Drawing.Color) Implements IScaling.DrawRangeXscaling
        CheckIfCritical()
        Dim scaling As IScaling = DirectCast(_carSystem, IScaling)
        scaling.DrawRangeXscaling(textForeColor)
    End Sub

    Public Overridable Sub DrawRangeXscaling(ByVal textForeColor As System.Drawing.Color, ByVal backColor As System.Drawing.Color, ByVal textAlign As System.Drawing.ContentAlignment) Implements IScaling.DrawRangeXscaling
        CheckIfCritical()
        Dim scaling As IScaling = DirectCast(_carSystem, IScaling)
        scaling.DrawRangeXscaling(textForeColor, backColor, textAlign)
    End Sub

    Public Overridable Sub DrawRangeXscaling(ByVal grids() As Double, ByVal textForeColor As System.Drawing.Color, ByVal backColor As System.Drawing.Color, ByVal textAlign As System.Drawing.ContentAlignment) Implements IScaling.DrawRangeXscaling
        CheckIfCritical()
        Dim scaling As IScaling = DirectCast(_carSystem, IScaling)
        scaling.DrawRangeXscaling(grids, textForeColor, backColor, textAlign)
    End Sub

    Public Overridable Sub DrawRangeYscaling(ByVal textForeColor As System.Drawing.Color, ByVal textAlign As System.Drawing.ContentAlignment) Implements IScaling.DrawRangeYscaling
        CheckIfCritical()
        Dim scaling As IScaling = DirectCast(_carSystem, IScaling)
        scaling.DrawRangeYscaling(textForeColor, textAlign)
    End Sub

    Public Overridable Sub DrawRangeYscaling(ByVal textForeColor As System.Drawing.Color) Implements IScaling.DrawRangeYscaling
        CheckIfCritical()
        Dim scaling As IScaling = DirectCast(_carSystem, IScaling)
        scaling.DrawRangeYscaling(textForeColor)
    End Sub

    Public Overridable Sub DrawRangeYscaling(ByVal grids() As Double, ByVal textForeColor As System.Drawing.Color, ByVal backColor As System.Drawing.Color, ByVal textAlign As System.Drawing.ContentAlignment) Implements IScaling.DrawRangeYscaling
        CheckIfCritical()
        Dim scaling As IScaling = DirectCast(_carSystem, IScaling)
        scaling.DrawRangeYscaling(grids, textForeColor, backColor, textAlign)
    End Sub

    Public Overridable Sub DrawRangeYscaling(ByVal textForeColor As System.Drawing.Color, ByVal backColor As System.Drawing.Color, ByVal textAlign As System.Drawing.ContentAlignment) Implements IScaling.DrawRangeYscaling
        CheckIfCritical()
        Dim scaling As IScaling = DirectCast(_carSystem, IScaling)
        scaling.DrawRangeYscaling(textForeColor, backColor, textAlign)
    End Sub

    Public Overridable Sub DrawRangeXticks(ByVal color As System.Drawing.Color) Implements IScaling.DrawRangeXticks
        CheckIfCritical()
        Dim scaling As IScaling = DirectCast(_carSystem, IScaling)
        scaling.DrawRangeXticks(color)
    End Sub

    Public Overridable Sub DrawRangeYticks(ByVal color As System.Drawing.Color) Implements IScaling.DrawRangeYticks
        CheckIfCritical()
        Dim scaling As IScaling = DirectCast(_carSystem, IScaling)
        scaling.DrawRangeYticks(color)
    End Sub
    Public Sub DrawRangeXticks(ByVal color As System.Drawing.Color, ByVal tickOption As Enums.ScalingTickOption) Implements IScaling.DrawRangeXticks
        CheckIfCritical()
        Dim scaling As IScaling = DirectCast(_carSystem, IScaling)
        scaling.DrawRangeXticks(color, tickOption)
    End Sub
    Public Sub DrawRangeXticks(ByVal grids() As Double, ByVal color As System.Drawing.Color, ByVal tickOption As Enums.ScalingTickOption) Implements IScaling.DrawRangeXticks
        CheckIfCritical()
        Dim scaling As IScaling = DirectCast(_carSystem, IScaling)
        scaling.DrawRangeXticks(grids, color, tickOption)
    End Sub

    Public Sub DrawRangeYticks(ByVal color As System.Drawing.Color, ByVal tickOption As Enums.ScalingTickOption) Implements IScaling.DrawRangeYticks
        CheckIfCritical()
        Dim scaling As IScaling = DirectCast(_carSystem, IScaling)
        scaling.DrawRangeYticks(color, tickOption)
    End Sub
    Public Sub DrawRangeYticks(ByVal grids() As Double, ByVal color As System.Drawing.Color, ByVal tickOption As Enums.ScalingTickOption) Implements IScaling.DrawRangeYticks
        CheckIfCritical()
        Dim scaling As IScaling = DirectCast(_carSystem, IScaling)
        scaling.DrawRangeYticks(grids, color, tickOption)
    End Sub
    ''' <summary>
    ''' Label and tick rectangle queries return the engine's layout without drawing. The Size
    ''' overloads take a minimum size, which DrawScalingXy uses for its minimum label height and
    ''' width.
    ''' </summary>
    Public Overridable Function GetRangeXlabelsRectArray(ByVal grids() As Double, ByVal textTemplate As String) As System.Drawing.Rectangle() Implements IScaling.GetRangeXlabelsRectArray
        CheckIfCritical()
        Dim scaling As IScaling = DirectCast(_carSystem, IScaling)
        Return scaling.GetRangeXlabelsRectArray(grids, textTemplate)
    End Function

    Public Overridable Function GetRangeXlabelsRectArray() As System.Drawing.Rectangle() Implements IScaling.GetRangeXlabelsRectArray
        CheckIfCritical()
        Dim scaling As IScaling = DirectCast(_carSystem, IScaling)
        Return scaling.GetRangeXlabelsRectArray()
    End Function

    Public Overridable Function GetRangeYlabelsRectArray(ByVal grids() As Double, ByVal textTemplate As String) As System.Drawing.Rectangle() Implements IScaling.GetRangeYlabelsRectArray
        CheckIfCritical()
        Dim scaling As IScaling = DirectCast(_carSystem, IScaling)
        Return scaling.GetRangeYlabelsRectArray(grids, textTemplate)
    End Function

    Public Overridable Function GetRangeYlabelsRectArray() As System.Drawing.Rectangle() Implements IScaling.GetRangeYlabelsRectArray
        CheckIfCritical()
        Dim scaling As IScaling = DirectCast(_carSystem, IScaling)
        Return scaling.GetRangeYlabelsRectArray()
    End Function

    Public Overridable Function GetRangeXlabelRect() As System.Drawing.Rectangle Implements IScaling.GetRangeXlabelRect
        CheckIfCritical()
        Dim scaling As IScaling = DirectCast(_carSystem, IScaling)
        Return scaling.GetRangeXlabelRect()
    End Function

    Public Overridable Function GetRangeYlabelRect() As System.Drawing.Rectangle Implements IScaling.GetRangeYlabelRect
        CheckIfCritical()
        Dim scaling As IScaling = DirectCast(_carSystem, IScaling)
        Return scaling.GetRangeYlabelRect()
    End Function
    Public Overridable Function GetRangeXlabelSize(ByVal minSize As System.Drawing.Size) As System.Drawing.Size Implements IScaling.GetRangeXlabelSize
        CheckIfCritical()
        Dim scaling As IScaling = DirectCast(_carSystem, IScaling)
        Return scaling.GetRangeXlabelSize(minSize)
    End Function
    Public Overridable Function GetRangeYlabelSize(ByVal minSize As System.Drawing.Size) As System.Drawing.Size Implements IScaling.GetRangeYlabelSize
        CheckIfCritical()
        Dim scaling As IScaling = DirectCast(_carSystem, IScaling)
        Return scaling.GetRangeYlabelSize(minSize)
    End Function
    Public Overridable Function GetRangeXticksRectArray() As System.Drawing.Rectangle() Implements IScaling.GetRangeXticksRectArray
        CheckIfCritical()
        Dim scaling As IScaling = DirectCast(_carSystem, IScaling)
        Return scaling.GetRangeXticksRectArray()
    End Function

    Public Overridable Function GetRangeXticksRectArray(ByVal grids() As Double) As System.Drawing.Rectangle() Implements IScaling.GetRangeXticksRectArray
        CheckIfCritical()
        Dim scaling As IScaling = DirectCast(_carSystem, IScaling)
        Return scaling.GetRangeXticksRectArray(grids)
    End Function
    Public Overridable Function GetRangeYticksRectArray() As System.Drawing.Rectangle() Implements IScaling.GetRangeYticksRectArray
        CheckIfCritical()
        Dim scaling As IScaling = DirectCast(_carSystem, IScaling)
        Return scaling.GetRangeYticksRectArray()
    End Function

    Public Overridable Function GetRangeYticksRectArray(ByVal grids() As Double) As System.Drawing.Rectangle() Implements IScaling.GetRangeYticksRectArray
        CheckIfCritical()
        Dim scaling As IScaling = DirectCast(_carSystem, IScaling)
        Return scaling.GetRangeYticksRectArray(grids)
    End Function

    Public Overridable Function GetRangeXticksRectArray(ByVal grids() As Double, ByVal tickOption As Enums.ScalingTickOption) As System.Drawing.Rectangle() Implements IScaling.GetRangeXticksRectArray
        CheckIfCritical()
        Dim scaling As IScaling = DirectCast(_carSystem, IScaling)
        Return scaling.GetRangeXticksRectArray(grids, tickOption)
    End Function

    Public Overridable Function GetRangeYticksRectArray(ByVal grids() As Double, ByVal tickOption As Enums.ScalingTickOption) As System.Drawing.Rectangle() Implements IScaling.GetRangeYticksRectArray
        CheckIfCritical()
        Dim scaling As IScaling = DirectCast(_carSystem, IScaling)
        Return scaling.GetRangeYticksRectArray(grids, tickOption)
    End Function
    ''' <summary>
    ''' Exposes the engine typed as IScaling, or Nothing with no engine; it goes through the
    ''' overridable CarSystemImpl.
    ''' </summary>
    Public Overridable ReadOnly Property ScalingImpl() As IScaling
        Get
            If IsCritical() Then Return Nothing
            Return CarSystemImpl
        End Get
    End Property

    Public Overridable ReadOnly Property RangeXtextAlign() As System.Drawing.ContentAlignment Implements IScaling.RangeXtextAlign
        Get
            ' With no engine, Nothing converts to ContentAlignment value 0, which matches no named
            ' alignment, since the named members start at TopLeft = 1.
            If IsCritical() Then Return Nothing
            Dim scaling As IScaling = DirectCast(_carSystem, IScaling)
            Return scaling.RangeXtextAlign
        End Get
    End Property
    Public Overridable ReadOnly Property RangeYtextAlign() As System.Drawing.ContentAlignment Implements IScaling.RangeYtextAlign
        Get
            If IsCritical() Then Return Nothing
            Dim scaling As IScaling = DirectCast(_carSystem, IScaling)
            Return scaling.RangeYtextAlign
        End Get
    End Property
    Public Overridable ReadOnly Property RangeXticksOption() As ScalingTickOption Implements IScaling.RangeXticksOption
        Get
            If IsCritical() Then Return Nothing
            Dim scaling As IScaling = DirectCast(_carSystem, IScaling)
            Return scaling.RangeXticksOption
        End Get
    End Property

    Public Overridable ReadOnly Property RangeYticksOption() As ScalingTickOption Implements IScaling.RangeYticksOption
        Get
            If IsCritical() Then Return Nothing
            Dim scaling As IScaling = DirectCast(_carSystem, IScaling)
            Return scaling.RangeYticksOption
        End Get
    End Property

#End Region

    Public Overridable Sub DrawScalingXy() Implements INTERFACEs.ICarSystemControl.DrawScalingXy
        ' Shortest form: current back, fore and CarSys colours, transparent label backgrounds, the
        ' engine's current text alignment and tick options, no minimum label sizes, tick thickness
        ' 10 and no logo.
        DrawScalingXy(Me.BackColor, Me.ForeColor, Me.CarSysBackColor, Color.Transparent, Color.Transparent, RangeXtextAlign, RangeXticksOption, 0, RangeYtextAlign, RangeYticksOption, 0, 10, Nothing)
    End Sub
    Public Overridable Sub DrawScalingXy(ByVal logo As Bitmap, ByVal logoAlign As ContentAlignment) Implements INTERFACEs.ICarSystemControl.DrawScalingXy
        DrawScalingXy(Me.BackColor, Me.ForeColor, Me.CarSysBackColor, Color.Transparent, Color.Transparent, RangeXtextAlign, RangeXticksOption, 0, RangeYtextAlign, RangeYticksOption, 0, 10, logo, logoAlign)

    End Sub
    Public Overridable Sub DrawScalingXy(ByVal xTicksOption As ScalingTickOption, ByVal yTicksOption As ScalingTickOption) Implements INTERFACEs.ICarSystemControl.DrawScalingXy
        ' Same defaults, except that the tick options come from the caller instead of the engine.
        DrawScalingXy(Me.BackColor, Me.ForeColor, Me.CarSysBackColor, Color.Transparent, Color.Transparent, RangeXtextAlign, xTicksOption, 0, RangeYtextAlign, yTicksOption, 0, 10, Nothing)
    End Sub

    Public Overridable Sub DrawScalingXy(ByVal clipBackColor As Color, ByVal textForeColor As Color, ByVal carSysBackColor As Color, ByVal xScalingBackColor As Color, ByVal yScalingBackColor As Color, _
        Optional ByVal xTextAlign As ContentAlignment = ContentAlignment.MiddleCenter, Optional ByVal xTicksOption As ScalingTickOption = ScalingTickOption.None, Optional ByVal xMinimumSizeHeight As Integer = 0, _
        Optional ByVal yTextAlign As ContentAlignment = ContentAlignment.MiddleCenter, Optional ByVal yTicksOption As ScalingTickOption = ScalingTickOption.None, Optional ByVal yMinimumSizeWidth As Integer = 0, Optional ByVal tickThick As Integer = 10, _
        Optional ByVal logo As Bitmap = Nothing, Optional ByVal logoAlign As ContentAlignment = ContentAlignment.TopRight) Implements INTERFACEs.ICarSystemControl.DrawScalingXy

        ' Nothing gives an all-zero Padding. Applying it first makes CarSysBounds the whole
        ' drawing area, from which every band below is measured. Each later padding adds cs_pad,
        ' so a non-zero value here would shift all bands together.
        Dim cs_pad As Padding = Nothing
        Me.SetCarSysPadding(cs_pad)
        Dim bounds = Me.CarSysBounds

        ' Label sizes come from the engine, with at least the requested minimum height for X
        ' labels and minimum width for Y labels.
        Dim labelsXsize As Size = Me.GetRangeXlabelSize(New Size(0, xMinimumSizeHeight))
        Dim labelsYsize As Size = Me.GetRangeYlabelSize(New Size(yMinimumSizeWidth, 0))
        Dim tickThickness = tickThick
        ' GetTickThick turns each tick option into the thickness of the large and small tick rows;
        ' an option it does not list yields 0 for both.
        Dim xTicksLargeThickness = GetTickThick(xTicksOption, tickThickness, ScalingTickOption.Large)
        Dim xTicksSmallThickness = GetTickThick(xTicksOption, tickThickness, ScalingTickOption.Small)
        Dim yTicksLargeThickness = GetTickThick(yTicksOption, tickThickness, ScalingTickOption.Large)
        Dim yTicksSmallThickness = GetTickThick(yTicksOption, tickThickness, ScalingTickOption.Small)

        ' These are the Y band's width and the X band's height: tick rows plus labels. With
        ' SmallAndLarge ticks of 10, Y labels 40 wide and X labels 20 high, the Y band is 10 + 10
        ' + 40 = 60 wide and the X band 10 + 10 + 20 = 40 high.
        Dim yScalingXSize = yTicksLargeThickness + yTicksSmallThickness + labelsYsize.Width
        Dim xScalingYSize = xTicksLargeThickness + xTicksSmallThickness + labelsXsize.Height

        ' Paddings are (left, top, right, bottom). Continuing the example with a 400 by 300 area:
        ' X ticks and labels share (60, 260, 0, 0), the bottom 40 rows right of the Y band. Y
        ' ticks get (0, 0, 340, 40), the left 60 columns above the X band. Y labels get (10, 0,
        ' 350, 40), a 40-wide column after the large ticks. The plot area gets (60, 0, 0, 40),
        ' which is 340 by 260.
        Dim xTicksPadding = cs_pad + New Padding(yScalingXSize, bounds.Height - xScalingYSize, 0, 0)
        Dim xScalingPadding = cs_pad + New Padding(yScalingXSize, bounds.Height - xScalingYSize, 0, 0)
        Dim yScalingTicksPadding = cs_pad + New Padding(0, 0, bounds.Width - yScalingXSize, xScalingYSize)
        Dim yScalingPadding = cs_pad + New Padding(yTicksLargeThickness, 0, bounds.Width - labelsYsize.Width - yTicksLargeThickness, xScalingYSize)
        Dim carSysInnerPadding = cs_pad + New Padding(yScalingXSize, 0, 0, xScalingYSize)

        ' Drawing order: background over the whole area, then the logo, then the plot area with
        ' grids and axes, then labels and ticks for Y and then X. Each band helper restores the
        ' padding it found.
        DrawScalingXy_Empty(cs_pad, clipBackColor)
        DrawScalingXy_Logo(logo, logoAlign)

        DrawScalingXy_CarSysInner(carSysInnerPadding, carSysBackColor, textForeColor)
        DrawScalingXy_yScaling(yScalingPadding, yScalingBackColor, textForeColor, yTextAlign)
        DrawScalingXy_yTicks(yScalingTicksPadding, textForeColor, yTicksOption)
        DrawScalingXy_xScaling(xScalingPadding, xScalingBackColor, textForeColor, xTextAlign)
        DrawScalingXy_xTicks(xTicksPadding, textForeColor, xTicksOption)

        ' Runs last and, unlike the band helpers, leaves the engine padding at the plot area and
        ' narrows the Graphics clip to it. Drawing done after DrawScalingXy therefore lands inside
        ' the plot area.
        DrawScalingXy_Paint(carSysInnerPadding)

    End Sub

    Protected Overridable Sub DrawScalingXy_Empty(ByVal vCarSysPadding As Padding, ByVal backColor As Color)
        ' Fills the area under vCarSysPadding, which is the whole area when called from
        ' DrawScalingXy; the padding is applied before the fill and again after it.
        SetCarSysPadding(vCarSysPadding)
        DrawEmpty(backColor)
        SetCarSysPadding(vCarSysPadding)
    End Sub
    Protected Overridable Sub DrawScalingXy_Logo(ByVal image As Bitmap, ByVal textAlign As ContentAlignment)
        ' Drawn right after the background, so the plot area and bands drawn later can cover the
        ' logo where they overlap.
        DrawLogo(image, textAlign)

    End Sub
    Protected Overridable Sub DrawScalingXy_yScaling(ByVal scalingYlabelsPadding As Padding, ByVal backColor As Color, ByVal textForeColor As Color, ByVal textAlign As ContentAlignment)
        ' Save, apply the band padding, draw, restore: every band helper follows this pattern, so
        ' each leaves the padding as it found it.
        Dim saveOldPadding = CarSysPadding
        SetCarSysPadding(scalingYlabelsPadding)
        DrawEmpty(backColor)
        ' DrawEmpty fills the label background, and the same colour is passed to the label
        ' drawing.
        DrawRangeYscaling(textForeColor, backColor, textAlign)
        SetCarSysPadding(saveOldPadding)
    End Sub
    Protected Overridable Sub DrawScalingXy_yTicks(ByVal scalingYticksPadding As Padding, ByVal textForeColor As Color, ByVal tickOption As ScalingTickOption)
        Dim saveOldPadding = CarSysPadding
        SetCarSysPadding(scalingYticksPadding)
        DrawRangeYticks(textForeColor, tickOption)
        SetCarSysPadding(saveOldPadding)
    End Sub
    Protected Overridable Sub DrawScalingXy_xScaling(ByVal rangeXscalingPadding As Padding, ByVal backColor As Color, ByVal textForeColor As Color, ByVal textAlign As ContentAlignment)
        Dim saveOldPadding = CarSysPadding
        SetCarSysPadding(rangeXscalingPadding)
        DrawEmpty(backColor)
        DrawRangeXscaling(textForeColor, backColor, textAlign)
        SetCarSysPadding(saveOldPadding)
    End Sub
    Protected Overridable Sub DrawScalingXy_xTicks(ByVal rangeXticksPadding As Padding, ByVal textForeColor As Color, ByVal tickOption As ScalingTickOption)
        Dim saveOldPadding = CarSysPadding
        SetCarSysPadding(rangeXticksPadding)
        DrawRangeXticks(textForeColor, tickOption)
        SetCarSysPadding(saveOldPadding)
    End Sub
    Protected Overridable Sub DrawScalingXy_Paint(ByVal paintPadding As Padding)
        SetCarSysPadding(paintPadding)
        ' Read after the padding change, so paintBounds is the plot area.
        Dim paintBounds = Me.CarSysBounds
        ' Outside a paint or a copy, the engine holds no Graphics. The padding still changes, but
        ' no clip is applied.
        If g Is Nothing Then Exit Sub
        ' IntersectClip can only narrow the existing clip, and the narrowed clip stays in force
        ' for the rest of this Graphics' use.
        g.IntersectClip(paintBounds)
    End Sub
    Protected Overridable Sub DrawScalingXy_CarSysInner(ByVal carSysInnerPadding As Padding, ByVal backColor As Color, ByVal textForeColor As Color)
        Dim oldpadding = CarSysPadding
        SetCarSysPadding(carSysInnerPadding)

        DrawEmpty(backColor)
        ' Grid pens use the text colour at alpha 20, and the axis pen uses it at alpha 10 with
        ' width 3, so grids and axes stay faint behind the data. Each Pen is disposed by its Using
        ' block.
        Using p As New Pen(Color.FromArgb(20, textForeColor))
            DrawGridsX(p)
        End Using
        Using p As New Pen(Color.FromArgb(20, textForeColor))
            DrawGridsY(p)
        End Using
        Using p As New Pen(Color.FromArgb(10, textForeColor), 3)
            DrawAxisX(p)
            DrawAxisY(p)
        End Using
        SetCarSysPadding(oldpadding)
    End Sub
    ''' <summary>
    ''' Maps a tick option and a tick row (Large or Small) to that row's thickness. With thickness
    ''' 10: SmallAndLarge gives 10 for both rows, Large gives 10 and 0, Small gives 0 and 10, and
    ''' None gives 0 and 0. Any other option, or a row other than Large or Small, leaves the Select
    ''' without a Return, so the function yields the Integer default 0.
    ''' </summary>
    Protected Function GetTickThick(ByVal tickOption As ScalingTickOption, ByVal tickThick As Integer, ByVal curTickOption As ScalingTickOption) As Integer
        Select Case tickOption
            Case ScalingTickOption.SmallAndLarge
                Return tickThick
            Case ScalingTickOption.Large
                Select Case curTickOption
                    Case ScalingTickOption.Large
                        Return tickThick
                    Case ScalingTickOption.Small
                        Return 0
                End Select
            Case ScalingTickOption.Small
                Select Case curTickOption
                    Case ScalingTickOption.Large
                        Return 0
                    Case ScalingTickOption.Small
                        Return tickThick
                End Select
            Case ScalingTickOption.None
                Return 0
        End Select
    End Function

    Public Overridable Sub DrawScalingX(ByVal textForeColor As Color, ByVal backColor As Color, Optional ByVal grids() As Double = Nothing, Optional ByVal ticksOption As ScalingTickOption = ScalingTickOption.Near, Optional ByVal textAlign As ContentAlignment = ContentAlignment.MiddleCenter) Implements INTERFACEs.ICarSystemControl.DrawScalingX

        ' With no grids given, the engine's current X grid positions are used, so labels and ticks
        ' line up with DrawGridsX.
        If grids Is Nothing Then
            grids = Me.GetGridsX()
        End If
        ' Unlike DrawScalingXy, no padding is changed. The whole current engine area is cleared to
        ' backColor, labels are drawn over it on a transparent background, and ticks use the Near
        ' option unless told otherwise.
        Me.DrawEmpty(backColor)
        Me.DrawRangeXscaling(grids, textForeColor, Color.Transparent, textAlign)
        Me.DrawRangeXticks(grids, textForeColor, ticksOption)
    End Sub

    Public Overridable Sub DrawScalingY(ByVal textForeColor As Color, ByVal backColor As Color, Optional ByVal grids() As Double = Nothing, Optional ByVal ticksOption As ScalingTickOption = ScalingTickOption.Near, Optional ByVal textAlign As ContentAlignment = ContentAlignment.MiddleCenter) Implements INTERFACEs.ICarSystemControl.DrawScalingY

        ' Mirrors DrawScalingX for the Y axis, falling back to the engine's Y grid positions.
        If grids Is Nothing Then
            grids = Me.GetGridsY()
        End If
        Me.DrawEmpty(backColor)
        Me.DrawRangeYscaling(grids, textForeColor, Color.Transparent, textAlign)
        Me.DrawRangeYticks(grids, textForeColor, ticksOption)
    End Sub

#Region "RangeXspread"
    Public Overridable Property RangeXspread() As RangeF Implements ICarSystem.RangeXspread
        Get
            ' The getter is guarded, but the setter and SetRangeXspread are not; with no engine
            ' they fail with NullReferenceException. All three go through the overridable
            ' CarSystemImpl.
            If IsCritical() Then Return Nothing
            Return CarSystemImpl.RangeXspread
        End Get
        Set(ByVal value As RangeF)
            CarSystemImpl.RangeXspread = value
        End Set
    End Property

    Public Overridable Sub SetRangeXspread(ByVal value As RangeF) Implements ICarSystem.SetRangeXspread
        CarSystemImpl.SetRangeXspread(value)
    End Sub
#End Region

#Region "Text"
    ''' <summary>
    ''' Shadows the base Text only to implement IDrawArea and ICarSystemControl. It reads and writes
    ''' the base value unchanged, as SetText does.
    ''' </summary>
    Public Overridable Shadows Property Text() As String Implements IDrawArea.Text, INTERFACEs.ICarSystemControl.Text
        Get
            Return MyBase.Text
        End Get
        Set(ByVal value As String)
            MyBase.Text = value
        End Set
    End Property
#End Region
#Region "ImageBase"
    Public Overridable Sub SetText(ByVal value As String) Implements INTERFACEs.ICarSystemControl.SetText
        MyBase.Text = value
    End Sub

    ''' <summary>
    ''' Holds the same tab page as _tabpage. As a WithEvents field, it binds the handler that
    ''' rebuilds the document name when the tab text changes.
    ''' </summary>
    Private WithEvents _tabPage_CopyClipDocumentName As ITabpage
    Private _copyClipDocumentName As String
    Private Sub ctrCopyClipDocumentName()
        Dim dn = My.Application.Info.AssemblyName
        Dim dv = My.Application.Info.Version.ToString
        Dim docText = String.Empty
        If TabPage IsNot Nothing Then
            docText = TabPage.Text
        End If
        ' IIf evaluates both branches and returns an Object; String.Format turns the chosen one
        ' into text.
        Me.CopyClipDocumentName = String.Format("{0}{1}{2}{3}", dn, dv, IIf(String.IsNullOrEmpty(docText), "", " - "), docText)
    End Sub
    Friend Sub disposeCopyClipDocumentName()
        _tabPage_CopyClipDocumentName = Nothing
    End Sub
    ''' <summary>
    ''' Rebuilds the name whenever the bound tab page raises _TextChanged.
    ''' </summary>
    Private Sub _tabPage_CopyClipDocumentName__TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _tabPage_CopyClipDocumentName._TextChanged
        ctrCopyClipDocumentName()
    End Sub
    Private _tabpage As ITabpage

    ''' <summary>
    ''' And for (saveAs)
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Overridable Property CopyClipDocumentName() As String Implements ICarSystemControl.CopyClipDocumentName
        Get
            Return _copyClipDocumentName
        End Get
        Set(ByVal value As String)
            SetCopyClipDocumentName(value)
        End Set
    End Property
    Public Overridable Function SetCopyClipDocumentName(ByVal value As String) As Boolean Implements ICarSystemControl.SetCopyClipDocumentName
        ' Stores the value in every case and reports whether it differed. VB string comparison
        ' treats Nothing and an empty string as equal, so switching between them reports False.
        Dim reset = _copyClipDocumentName <> value
        _copyClipDocumentName = value
        Return reset
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Overridable Property TabPage() As ITabpage Implements ICarSystemControl.TabPage
        Get
            Return _tabpage
        End Get
        Set(ByVal value As ITabpage)
            SetTabPage(value)
        End Set
    End Property

    Public Overridable Sub SetTabPage(ByVal value As ITabpage) Implements ICarSystemControl.SetTabPage
        ' Both fields receive the same tab page, and the WithEvents assignment moves the
        ' _TextChanged binding to it. The document name is not rebuilt here, only at the next tab
        ' text change. The previous tab page is not disposed, while Dispose disposes whichever one
        ' is current.
        _tabpage = value
        _tabPage_CopyClipDocumentName = value
    End Sub

    Public Overridable Sub SetStateTabpage(ByVal tabpageSettings As OsiTabpageSettings, Optional ByVal isTempo As Boolean = False) Implements ICarSystemControl.SetStateTabpage
    End Sub
    Public Overridable Sub SetStateTabpage() Implements ICarSystemControl.SetStateTabpage
    End Sub
#End Region
End Class
