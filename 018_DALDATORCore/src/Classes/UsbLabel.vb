' Draws a label as a row of optional connector ticks, an icon and framed text, and can act as a
' clickable link. When a UsbLabelDataBinder is assigned, Refresh pulls Text, Image and link state
' from it. Every layout property setter calls Refresh, so changing any of them re-reads the binder
' and repaints. OnPaint lays out rectangles from left to right and reuses cached pens and brushes,
' rebuilding them when colors change. IsLink switches the link styling, and a click on a link
' passes the binder's Link to Process.Start.
Imports DALDATOR.Core.INTERFACEs

Namespace Classes
<DebuggerDisplay("{ToString}")> Public Class UsbLabel
    Inherits System.Windows.Forms.Label

    ''' <summary>
    ''' Cached GDI objects. The paint handlers rebuild a brush whenever its color no longer matches,
    ''' and Dispose releases all of them and sets them to Nothing.
    ''' </summary>
    Friend _pen_lines As Pen = New System.Drawing.Pen(Color.Gray)
    Friend _brush_backColor As SolidBrush
    Friend _brush_foreColor As SolidBrush

    Friend _parent_brush_backColor As SolidBrush
    Friend _stringFormat As System.Drawing.StringFormat

    ''' <summary>
    ''' Backing flags for the tick properties. The getters of the three angle ticks also require
    ''' _isTickVisible, which acts as a master switch.
    ''' </summary>
    Dim _isTickVisible As Boolean
    Dim _is090DegreeTickVisible As Boolean
    Dim _is270DegreeTickVisible As Boolean
    Dim _is000DegreeTickVisible As Boolean
    Private _isTextFramed As Boolean
    Private _leftSpaceOffset As Integer
    Private _textPaddingTop As Integer
    Private _textPaddingBottom As Integer
    Private _dataBinder As UsbLabelDataBinder
    Private _nullDegreeTickLength As Integer
    Private _isLeftLineVisible As Boolean
    Private _titleRequiredSpaceCount As Integer
    Private _title As String

    Public Overrides Function ToString() As String
        Return Text
    End Function

    ''' <summary>
    ''' Defaults: ticks on with the 90° and 270° ticks visible, the 0° tick and left line off, frame
    ''' on, tick length 10, and left offset and text padding 0.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.DoubleBuffered = True
        Me.BackColor = Color.LightYellow
        Me.IsTickVisible = True
        Me.Is270DegreeTickVisible = True
        Me.Is090DegreeTickVisible = True
        Me.IsTextFramed = True
        Me.NullDegreeTickLength = 10
        _stringFormat = New StringFormat
        _stringFormat.LineAlignment = StringAlignment.Center
        Me.Padding = New Padding(3)
        setStateButtonBounds()
    End Sub
    ''' <summary>
    ''' Base disposal runs first, then the cached GDI objects are released. OnPaint copes with the
    ''' nulled fields by recreating the pen and brushes.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
        ObjectEx.Dispose(_pen_lines)
        ObjectEx.Dispose(_stringFormat)
        ObjectEx.Dispose(_brush_backColor)
        ObjectEx.Dispose(_brush_foreColor)
        ObjectEx.Dispose(_parent_brush_backColor)
        _pen_lines = Nothing
        _stringFormat = Nothing
        _brush_backColor = Nothing
        _brush_foreColor = Nothing
        _parent_brush_backColor = Nothing
    End Sub
    ''' <summary>
    ''' Text, size and font changes all rerun setStateButtonBounds. Font changes also reapply link
    ''' styling, because a newly assigned font would otherwise carry or drop the underline
    ''' regardless of IsLink.
    ''' </summary>
    Protected Overrides Sub onTextChanged(ByVal e As System.EventArgs)
        MyBase.OnTextChanged(e)
        setStateButtonBounds()
    End Sub


    Protected Overrides Sub OnSizeChanged(ByVal e As System.EventArgs)
        MyBase.OnSizeChanged(e)
        setStateButtonBounds()
    End Sub

    Protected Overrides Sub OnFontChanged(ByVal e As System.EventArgs)
        MyBase.OnFontChanged(e)
        setStateButtonBounds()
        setStateFontStyle()
    End Sub

    Private Sub setStateButtonBounds()

        Dim sizeText As Size = System.Windows.Forms.TextRenderer.MeasureText(Me.Text, Me.Font)


    End Sub

    ''' <summary>
    ''' After the base repaint request, pulls Text, Image and link state from the binder. A
    ''' non-empty Link turns on link styling through IsLink. Without a binder, the label keeps
    ''' whatever values were set directly.
    ''' </summary>
    Public Overrides Sub Refresh()
        MyBase.Refresh()
        If Not Me.DataBinder Is Nothing Then
            Me.Text = Me.DataBinder.Text
            Me.Image = Me.DataBinder.Image
            Me.IsLink = Not String.IsNullOrEmpty(Me.DataBinder.Link)
        End If
    End Sub

    ''' <summary>
    ''' Fills only the clip area, using the parent's BackColor rather than the label's own. Parts
    ''' outside the framed area therefore match the container; the label's BackColor is painted
    ''' later in OnPaint. With no parent and no cached brush, nothing is painted here.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal pevent As System.Windows.Forms.PaintEventArgs)
        If Not Me.Parent Is Nothing Then
            If _parent_brush_backColor Is Nothing OrElse _
            _parent_brush_backColor.Color <> Me.Parent.BackColor Then
                ObjectEx.Dispose(_parent_brush_backColor)
                _parent_brush_backColor = New SolidBrush(Me.Parent.BackColor)
            End If
        End If
        If Not _parent_brush_backColor Is Nothing Then
            pevent.Graphics.FillRectangle(_parent_brush_backColor, pevent.ClipRectangle)
        End If
    End Sub
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        If _pen_lines Is Nothing Then
            _pen_lines = New Pen(Color.Gray)
        End If

        ' Brushes are rebuilt only when the control's color has changed since the last paint, for
        ' example after link styling sets ForeColor to Blue.
        If _brush_backColor Is Nothing OrElse _brush_backColor.Color <> Me.BackColor Then
            ObjectEx.Dispose(_brush_backColor)
            _brush_backColor = New SolidBrush(Me.BackColor)
        End If
        If _brush_foreColor Is Nothing OrElse _brush_foreColor.Color <> Me.ForeColor Then
            ObjectEx.Dispose(_brush_foreColor)
            _brush_foreColor = New SolidBrush(Me.ForeColor)
        End If

        Dim lineLeft As Integer = 0
        Dim lineTop As Integer = 0
        Dim lineRight As Integer = Me.Height
        Dim lineBottom As Integer = Me.Height
        Dim rightSpaceRect As Rectangle
        Dim icoRect As Rectangle
        Dim zeroDegreeTickRect As Rectangle

        Dim textRect As Rectangle
        Dim textRectTitle As Rectangle


        ' rectPadding keeps its default of zero on every side, so the layout below starts at x 0,
        ' y 0 and the control's Padding takes no part in it.
        Dim rectPadding As Padding

        '**************************************************************************
        '    right space Rectangle --links oberen eck bis unteren Rechtioen Eck
        '**************************************************************************
        rightSpaceRect.Location = New Point(rectPadding.Left, _
                                          rectPadding.Top)
        ' The left offset is reserved only while ticks are enabled; with IsTickVisible off, the
        ' tick area starts at x 0.
        If IsTickVisible Then
            rightSpaceRect.Width = LeftSpaceOffset
        End If
        rightSpaceRect.Height = Me.Height

        '**************************************************************************
        '    null degree Tick Rectangle
        '**************************************************************************

        zeroDegreeTickRect.Location = New Point(rightSpaceRect.Right, _
                                          rectPadding.Top)
        ' In the default layout, LeftSpaceOffset 0 and the 0° tick off give a zero-width tick
        ' area. The icon then starts at x 2, and with no image its 16-pixel slot puts the text at
        ' x 18.
        If Is000DegreeTickVisible Then
            zeroDegreeTickRect.Width = NullDegreeTickLength
        End If
        zeroDegreeTickRect.Height = Me.Height


        '**************************************************************************
        '    icon Rectangle
        '************************************************************************** 
        icoRect.Location = New Point(zeroDegreeTickRect.Right + 2, _
                                     rectPadding.Top)
        If Not Me.Image Is Nothing Then
            ' Centers the image vertically: Height 30 and a 16-pixel image give a top of 15 − 8 =
            ' 7.
            icoRect.Location = New Point(icoRect.Left, _
                                  icoRect.Top + ((Me.Height / 2 - Me.Image.Height / 2)))

            icoRect.Width = Me.Image.Width
            icoRect.Height = Me.Image.Height
        Else
            icoRect.Width = 16
            icoRect.Height = 16
        End If

        '**************************************************************************
        '    Text Rectangle
        '************************************************************************** 
        textRect.Location = New Point(icoRect.Right, _
                                  rectPadding.Top)
        textRect.Width = Me.Width - icoRect.Right
        textRect.Height = Me.Height

        textRect = addPaddingTopBottom(textRect)

        ' With a title, the text rectangle is copied for the title, and the text is shifted right
        ' by the measured width of TitleRequiredSpaceCount spaces in the current font. When the
        ' count is 0, textRectTitle stays an empty rectangle.
        If Me.TitleRequiredSpaceCount > 0 Then
            textRectTitle = textRect
            textRect.Location = New Point(textRect.Left + Windows.Forms.TextRenderer.MeasureText(Space(Me.TitleRequiredSpaceCount), Me.Font).Width, textRect.Top)

        End If
        '**************************************************************************
        '    last Rectangle - border + backcolor + text
        '************************************************************************** 
        Dim lastRect As Rectangle
        ' The background and frame rectangle starts at the tick area's right edge, 2 px left of
        ' the icon, and always ends at Width − 3. For example, tick right 0, icon 16 and Width 200
        ' give a text width of 182, so the width is 16 + 182 − 1 = 197. Width and height are
        ' reduced by one because DrawRectangle draws the outline one pixel past them.
        lastRect.Location = New Point(zeroDegreeTickRect.Right, _
                                          rectPadding.Top)
        lastRect.Width = icoRect.Width + textRect.Width - 1
        lastRect.Height = Me.Height - 1
        lastRect = addPaddingTopBottom(lastRect)
        '**************************************************************************
        '    Draw Ticks
        '************************************************************************** 
        Dim zeroDegreeLocationY As Integer = ((zeroDegreeTickRect.Height - 1) / 2)
        ' The 0° tick is a horizontal line at the middle row across the tick area. The 90° and
        ' 270° ticks run down the area's left edge, from the top to that row and from that row to
        ' the bottom, so together they form one full vertical line.
        If Is000DegreeTickVisible Then
            e.Graphics.DrawLine(_pen_lines, _
                    zeroDegreeTickRect.Left, zeroDegreeLocationY, _
                    zeroDegreeTickRect.Right, zeroDegreeLocationY)
        End If
        If Is090DegreeTickVisible Then
            e.Graphics.DrawLine(_pen_lines, _
                   zeroDegreeTickRect.Left, zeroDegreeTickRect.Top, _
                   zeroDegreeTickRect.Left, zeroDegreeLocationY)
        End If
        If Is270DegreeTickVisible Then
            e.Graphics.DrawLine(_pen_lines, _
                    zeroDegreeTickRect.Left, zeroDegreeLocationY, _
                    zeroDegreeTickRect.Left, zeroDegreeTickRect.Bottom)
        End If

        '**************************************************************************
        '    draw filled rectangle
        '************************************************************************** 
        e.Graphics.FillRectangle(_brush_backColor, lastRect)

        '**************************************************************************
        '    draw icon
        '************************************************************************** 

        If IsTextFramed Then
            ' The frame is drawn after the fill so the fill cannot cover it.
            e.Graphics.DrawRectangle(_pen_lines, lastRect)
        End If
        If Not Me.Image Is Nothing Then
            e.Graphics.DrawImage(Me.Image, icoRect)
        End If

        ' For an underlined font with a title gap, the title is followed by that many spaces and
        ' an underscore, so the drawn title string reaches across the gap before the text.
        Dim modiFont As String = Nothing
        If (Me.Font.Style And FontStyle.Underline) = FontStyle.Underline AndAlso _
          Me.TitleRequiredSpaceCount > 0 Then
            modiFont = Space(Me.TitleRequiredSpaceCount) & "_"
        End If
        e.Graphics.DrawString(Me.Title & modiFont, Me.Font, _brush_foreColor, textRectTitle, _stringFormat)
        e.Graphics.DrawString(Me.Text, Me.Font, _brush_foreColor, textRect, _stringFormat)
        modiFont = Nothing
        ' The left line sits at x 0 and spans the full height, independent of the tick settings.
        If IsLeftLineVisible Then
            e.Graphics.DrawLine(_pen_lines, lineLeft, lineTop, lineLeft, lineBottom)
        End If

    End Sub

    ''' <summary>
    ''' Moves the rectangle down by TextPaddingTop and shrinks it by both paddings; for example, top
    ''' 2 and bottom 3 on a height of 30 give y + 2 and height 25.
    ''' </summary>
    Private Function addPaddingTopBottom(ByVal rect As Rectangle) As Rectangle
        rect.Location = New Point(rect.Left, rect.Top + TextPaddingTop)
        rect.Height = rect.Height - (TextPaddingTop + TextPaddingBottom)
        Return rect
    End Function

    ''' <summary>
    ''' Acts only for a link with a bound binder. Any failure, including one from Process.Start, is
    ''' shown through the device manager's ShowException when the binder's device and manager exist,
    ''' and otherwise in a message box.
    ''' </summary>
    Private Sub UsbLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Click
        Try
            If Me.IsLink Then

                Dim binder As UsbLabelDataBinder = Me.DataBinder
                If binder Is Nothing Then Exit Sub

                System.Diagnostics.Process.Start(binder.Link)
            End If
        Catch ex As Exception
            If Not _dataBinder Is Nothing AndAlso _
               Not _dataBinder.usb Is Nothing AndAlso _
               Not _dataBinder.usb.DeviceManager Is Nothing Then
                _dataBinder.usb.DeviceManager.ShowException(ex)
            Else
                MsgBox(ex.Message, MsgBoxStyle.Critical)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' The getter always reports False, while the setter still forwards the value to the base
    ''' label.
    ''' </summary>
    Public Overrides Property AutoSize() As Boolean
        Get
            Return False
        End Get
        Set(ByVal value As Boolean)
            MyBase.AutoSize = value
        End Set
    End Property
    Public Property IsTickVisible() As Boolean
        Get
            Return _isTickVisible
        End Get
        Set(ByVal value As Boolean)
            _isTickVisible = value
            Refresh()
        End Set
    End Property

    Public Property Is090DegreeTickVisible() As Boolean
        Get
            Return IsTickVisible AndAlso _is090DegreeTickVisible
        End Get
        Set(ByVal value As Boolean)
            _is090DegreeTickVisible = value
            Refresh()
        End Set
    End Property

    Public Property Is270DegreeTickVisible() As Boolean
        Get
            Return IsTickVisible AndAlso _is270DegreeTickVisible
        End Get
        Set(ByVal value As Boolean)
            _is270DegreeTickVisible = value
            Refresh()
        End Set
    End Property
    Public Property Is000DegreeTickVisible() As Boolean
        Get
            Return IsTickVisible AndAlso _is000DegreeTickVisible
        End Get
        Set(ByVal value As Boolean)
            _is000DegreeTickVisible = value
            Refresh()
        End Set
    End Property

    Public Property IsTextFramed() As Boolean
        Get
            Return _isTextFramed
        End Get
        Set(ByVal value As Boolean)
            _isTextFramed = value
            Refresh()
        End Set
    End Property
    Public Property LeftSpaceOffset() As Integer
        Get
            Return _leftSpaceOffset
        End Get
        Set(ByVal value As Integer)
            _leftSpaceOffset = value
            Refresh()
        End Set
    End Property

    Public Property TextPaddingTop() As Integer
        Get
            Return _textPaddingTop
        End Get
        Set(ByVal value As Integer)
            _textPaddingTop = value
            Refresh()
        End Set
    End Property

    Public Property TextPaddingBottom() As Integer
        Get
            Return _textPaddingBottom
        End Get
        Set(ByVal value As Integer)
            _textPaddingBottom = value
            Refresh()
        End Set
    End Property
    ''' <summary>
    ''' Assigning a binder does not refresh. Its values appear after the next Refresh, which any
    ''' layout property setter also triggers.
    ''' </summary>
    Public Property DataBinder() As UsbLabelDataBinder
        Get
            Return _dataBinder
        End Get
        Set(ByVal value As UsbLabelDataBinder)
            _dataBinder = value
        End Set
    End Property
    Public Property NullDegreeTickLength() As Integer
        Get
            Return _nullDegreeTickLength
        End Get
        Set(ByVal value As Integer)
            _nullDegreeTickLength = value
            Refresh()
        End Set
    End Property

    Public Property IsLeftLineVisible() As Boolean
        Get
            Return _isLeftLineVisible
        End Get
        Set(ByVal value As Boolean)
            _isLeftLineVisible = value
            Refresh()
        End Set
    End Property

    Public Property TitleRequiredSpaceCount() As Integer
        Get
            Return _titleRequiredSpaceCount
        End Get
        Set(ByVal value As Integer)
            _titleRequiredSpaceCount = value
            Refresh()
        End Set
    End Property
    Public Property Title() As String
        Get
            Return _title
        End Get
        Set(ByVal value As String)
            _title = value
            Me.Refresh()
        End Set
    End Property
    Private _isLink As Boolean

    Public Property IsLink() As Boolean
        Get
            Return _isLink
        End Get
        Set(ByVal value As Boolean)
            ' Skips unchanged values, so repeated Refresh calls do not rebuild the font.
            If _isLink = value Then Exit Property
            _isLink = value
            setStateFontStyle()
        End Set
    End Property
    ''' <summary>
    ''' Reentrancy guard: assigning Font raises OnFontChanged, which calls this method again. The
    ''' flag makes that nested call return at once and is cleared in Finally, even if a setter
    ''' throws.
    ''' </summary>
    Private Sub setStateFontStyle()
        If _setFontIsLink Then Exit Sub
        _setFontIsLink = True

        Try

            If Me.IsLink Then

                Me.Font = New Font(Me.Font, Me.Font.Style Or FontStyle.Underline)
                Me.ForeColor = Color.Blue
                Me.Cursor = Cursors.Hand
            Else

                ' Removing the underline in two steps works whatever the current style: Or forces
                ' the bit on and Xor then clears it. For example, Bold plus Underline and plain
                ' Bold both end as Bold.
                Me.Font = New Font(Me.Font, Me.Font.Style Or FontStyle.Underline)
                Me.Font = New Font(Me.Font, Me.Font.Style Xor FontStyle.Underline)
                Me.ForeColor = Color.Black
                Me.Cursor = Cursors.Default
            End If
        Finally
            _setFontIsLink = False
        End Try
    End Sub

    Dim _setFontIsLink As Boolean
End Class
End Namespace
