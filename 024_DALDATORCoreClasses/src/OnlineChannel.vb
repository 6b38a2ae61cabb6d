' Keeps a running average of a channel's incoming samples and draws it as a vertical bar with a
' rotated value label, in a strip at the right edge of the channel's plot area. SetSample feeds
' each unflagged value into the average builder, while flagged values may clear the average and
' hide the label. DrawBar converts the pixel strip into data x through getBulkRangeX, paints a
' faint zone, then a gradient bar from zero to the average, then a haloed label through
' drawRotatedString. The ITrendChannel image members are inert stubs returning Nothing or False.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Structures

Public Class OnlineChannel
    Inherits OsiChannel
    Implements IOnlineChannel, ITrendChannel

#Region "Members"

    ''' <summary>
    ''' Created on the first sample when none was assigned; disposed together with the channel.
    ''' </summary>
    Private _avgBuilder As IAvgBuilder
    Private _avg As Single
    ''' <summary>
    ''' Set by HideBar, after which DrawBar paints only the background zone; the next unflagged
    ''' sample clears it.
    ''' </summary>
    Private _drawBar_hideValue As Boolean
    ''' <summary>
    ''' X range used to map bar pixels to data coordinates and back, kept apart from the channel's
    ''' own ranges.
    ''' </summary>
    Private _bar_fixed_rangeX As RangeF

#End Region 'Members

    ''' <summary>
    ''' The builder must implement IDisposable, otherwise the cast throws.
    ''' </summary>
    Private Sub OnlineChannel_Disposed(ByVal sender As Object, ByVal e As System.EventArgs)
        If _avgBuilder IsNot Nothing Then
            CType(_avgBuilder, IDisposable).Dispose()
        End If
        _avgBuilder = Nothing
    End Sub

    Public ReadOnly Property yCurAvg As Single Implements IOnlineChannel.yCurAvg
        Get
            Return _avg
        End Get
    End Property

    Public Property AvgBuilder As IAvgBuilder Implements INTERFACEs.IOnlineChannel.AvgBuilder
        Get
            Return _avgBuilder
        End Get
        Set(ByVal value As IAvgBuilder)
            SetAvgBuilder(value)
        End Set
    End Property

    ''' <summary>
    ''' Returns True when a different instance is stored; the previous builder is not disposed.
    ''' </summary>
    Public Overridable Function SetAvgBuilder(ByVal value As IAvgBuilder) As Boolean Implements INTERFACEs.IOnlineChannel.SetAvgBuilder
        SetAvgBuilder = Not (value Is _avgBuilder)
        _avgBuilder = value
    End Function

    Public Overrides Sub SetSample(ByVal x As Double, ByVal y As Single)
        If _avgBuilder Is Nothing Then
            ' Created lazily, with AvgMode.Moving and 210 as arguments, so that GetAvg and
            ' ClearAvg have a builder to work on.
            Me.AvgBuilder = New AvgBuilder(AvgMode.Moving, 210)
        End If

        ' Flag values never enter the average. A flag marked bar-visible leaves the last average
        ' showing, and any other flag clears it and hides the label. The base receives the sample
        ' in every case.
        If Flags.Contains(y) Then
            If Not Flags.Flag(y).OnlineBarVisible Then
                ResetBar()
                HideBar()
            End If
        Else
            _avg = CSng(_avgBuilder.GetAvg(y))
            _drawBar_hideValue = False
        End If

        MyBase.SetSample(x, y)
    End Sub

    Public Overrides Sub ShiftSamples(ByVal curDate As DateTime)
        MyBase.ShiftSamples(curDate)
    End Sub

    <Obsolete("Replace it with ResetBar")>
    Public Overridable Sub ClearAvg() Implements IOnlineChannel.ClearAvg
        _avg = 0
        ' Needs an existing builder; ResetBar reaches here from SetSample only after the builder
        ' has been created.
        _avgBuilder.Clear()
    End Sub

    Public Overridable Sub ResetBar() Implements INTERFACEs.IOnlineChannel.ResetBar
        CType(Me, IOnlineChannel).ClearAvg()
    End Sub

    Public Overridable Sub HideBar() Implements INTERFACEs.IOnlineChannel.HideBar
        _drawBar_hideValue = True
    End Sub

    Public Function DrawBar(ByVal fillColor As Color, Optional ByVal barAlign As OnlineBarAlign = OnlineBarAlign.Left, Optional ByVal barText As String = "", Optional ByVal barFont As Font = Nothing, Optional ByVal barWidth As Integer = 10, Optional ByVal barOffset As Integer = 0, Optional ByVal barGradientMode As LinearGradientMode = LinearGradientMode.Vertical) As Boolean Implements IOnlineChannel.DrawBar
        If barFont Is Nothing Then
            barFont = Me.Font
        End If

        ' E.g. a barWidth of 0 gives an empty range; then nothing is drawn and False is returned.
        Dim bulkRangeX As RangeF = getBulkRangeX(barWidth, barOffset)
        If bulkRangeX.Diff() = 0 Then Return False

        ' An alpha-10 background over the whole Y range marks the strip even when no value is
        ' shown.
        Using b As New SolidBrush(Color.FromArgb(10, Pen.Color))
            CType(Me.Renderer, CarSystemRenderer).DrawZone(Me.g, b, Me.CarSysBounds, _bar_fixed_rangeX, RangeY, bulkRangeX, RangeY)
        End Using

        If _drawBar_hideValue Then Return True

        ' The zone is drawn before this check, so a channel without points still shows its strip
        ' but returns False.
        If PointCount = 0 Then Return False

        Dim barRangeY As RangeF
        Dim negative As Boolean
        ' The bar always spans zero to the average; only the negative flag, taken from the raw
        ' current value yCur, differs between the branches.
        If yCur > 0 Then
            barRangeY = New RangeF(0, yCurAvg)
            negative = False
        Else
            barRangeY = New RangeF(0, yCurAvg)
            negative = True
        End If
        Dim positive As Boolean = Not negative

        Dim startColor As Color = fillColor
        Dim endColor As Color = Color.FromArgb(50, fillColor.R, fillColor.G, fillColor.B)

        ' Start and end colours swap exactly when the sign of yCur and the direction of RangeY
        ' disagree; a yCur of 0 satisfies either direction, so it never swaps.
        If Not (yCur >= 0 AndAlso RangeY.Diff() > 0 OrElse yCur <= 0 AndAlso RangeY.Diff() < 0) Then
            Dim swapColor As Color = startColor
            startColor = endColor
            endColor = swapColor
        End If

        Dim barBounds As Rectangle = CType(Me.Renderer, CarSystemRenderer).DrawZone(Me.g, startColor, endColor, barGradientMode, Me.CarSysBounds, _bar_fixed_rangeX, Me.RangeYzoom, bulkRangeX, barRangeY)
        endColor = Nothing
        startColor = Nothing

        If String.IsNullOrEmpty(barText) Then Return True

        Dim textWidth As Integer = TextRenderer.MeasureText(barText, barFont).Width
        Dim zoomRangeY As RangeF = Me.RangeYzoom
        ' The anchor is the bar's left pixel and the pixel row of the average.
        Dim textLocation As New Point(CInt(CType(Me.Renderer, CarSystemRenderer).GetPositionX(Me.CarSysBounds, _bar_fixed_rangeX, bulkRangeX.Min)), CInt(CType(Me.Renderer, CarSystemRenderer).GetPositionY(Me.CarSysBounds, zoomRangeY, barRangeY.Max)))

        ' In these cases the label moves up by its own length; that length counts vertically
        ' because the text is drawn rotated.
        If negative AndAlso RangeY.Diff() > 0 OrElse positive AndAlso RangeY.Diff() < 0 Then
            textLocation.Y -= textWidth
        End If

        ' When the bar is shorter than the label, the label shifts by the excess, e.g. a 40 px
        ' label on a 25 px bar shifts 15 px: downward in the same cases as above, upward
        ' otherwise.
        If barBounds.Height < textWidth Then
            If negative AndAlso RangeY.Diff() > 0 OrElse positive AndAlso RangeY.Diff() < 0 Then
                textLocation.Y += textWidth - barBounds.Height
            Else
                textLocation.Y -= textWidth - barBounds.Height
            End If
        End If

        Dim textSize As Size = TextRenderer.MeasureText(barText, barFont)
        ' Clamped into the plot height, using the text width as the vertical extent; e.g. a height
        ' of 200 and a 40 px label allow Y from 0 to 159.
        If textLocation.Y < 0 Then
            textLocation.Y = 0
        ElseIf textLocation.Y > Me.CarSysBounds.Height - textSize.Width - 1 Then
            textLocation.Y = Me.CarSysBounds.Height - textSize.Width - 1
        End If

        Dim outline As Integer = 1
        Dim penColor As Color = Pen.Color
        ' The pen colour is borrowed for the halo brush and restored after drawing.
        Pen.Color = fillColor

        Using haloBrush As Brush = Pen.Brush
            ' Nine copies offset by up to one pixel in each direction form a coloured outline; the
            ' white text drawn last sits in the middle.
            For dx As Integer = -outline To outline
                For dy As Integer = -outline To outline
                    drawRotatedString(New Rectangle(0, 0, barWidth, 0), barText, barFont, New Point(textLocation.X + dx + outline, textLocation.Y + dy), haloBrush)
                Next
            Next
        End Using

        drawRotatedString(New Rectangle(0, 0, barWidth, 0), barText, barFont, New Point(textLocation.X + outline, textLocation.Y), Brushes.White)

        Pen.Color = penColor
        Return True
    End Function

    Private Sub drawRotatedString(ByVal rect As Rectangle, ByVal s As String, ByVal sFont As Font, ByVal sLoaction As Point, ByVal foreColor As Brush)
        ' Only the -90 case runs, because the angle is fixed.
        sLoaction.X += 1
        sLoaction.Y += 1

        Dim angle As Integer = -90
        Dim textSize As SizeF = Me.g.MeasureString(s, sFont)

        Select Case angle
            Case 90
                sLoaction.X = CInt(sLoaction.X + textSize.Height)
            Case -90
                ' Centres the text across the bar width, then moves the origin down by the text
                ' length, so text rotated by -90 reads upward and ends at the requested Y. E.g.
                ' barWidth 15 and text height 13: X gains 1 from the first step and 1 from
                ' centring, then loses 1, net +1.
                sLoaction.X = CInt(sLoaction.X + (rect.Width - textSize.Height) / 2.0F)
                sLoaction.X -= 1
                sLoaction.Y = CInt(sLoaction.Y + textSize.Width)
            Case 180
                sLoaction.X = CInt(sLoaction.X + textSize.Width)
                sLoaction.Y = CInt(sLoaction.Y + textSize.Height)
            Case -180
                sLoaction.X = CInt(sLoaction.X - textSize.Width)
                sLoaction.Y = CInt(sLoaction.Y - textSize.Height)
            Case 270
                sLoaction.Y = CInt(sLoaction.Y + textSize.Width)
            Case -270
                sLoaction.Y = CInt(sLoaction.Y - textSize.Width)
        End Select

        Me.g.TranslateTransform(sLoaction.X, sLoaction.Y)
        Me.g.RotateTransform(angle)
        Me.g.DrawString(s, sFont, foreColor, 0.0F, 0.0F)
        Me.g.RotateTransform(360 - angle)
        Me.g.TranslateTransform(sLoaction.X * -1, sLoaction.Y * -1)
        ' ResetTransform leaves g at identity, whatever transform it had before the call.
        Me.g.ResetTransform()
    End Sub

    Private Function getBulkRangeX(ByVal barWidth As Integer, ByVal barOffset As Integer) As RangeF
        Dim pixelRange As RangeF
        Dim bulkRange As RangeF
        Dim fixedRangeX As RangeF = _bar_fixed_rangeX
        Dim carRenderer As CarSystemRenderer = CType(Me.Renderer, CarSystemRenderer)
        Dim bounds As Rectangle = Me.CarSysBounds

        ' E.g. Right 500, width 15 and offset 30 give pixels 455 to 470, which GetCarSysX then
        ' converts to data x.
        pixelRange.Min = bounds.Right - barWidth - barOffset
        pixelRange.Max = bounds.Right - barOffset

        bulkRange.Min = carRenderer.GetCarSysX(bounds, fixedRangeX, CInt(pixelRange.Min), False)
        bulkRange.Max = carRenderer.GetCarSysX(bounds, fixedRangeX, CInt(pixelRange.Max), False)

        carRenderer = Nothing
        Return bulkRange
    End Function

    Public Overrides Function ToString() As String
        ' Lists and designers show the channel by its Y range text.
        Return Me.RangeYtext
    End Function

#Region "from ITrendChannel"

    ''' <summary>
    ''' Explicit interface members kept private; calls through ITrendChannel reach these empty
    ''' bodies, which return Nothing or False.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), EditorBrowsable(EditorBrowsableState.Never), Browsable(False), Obsolete("Accessing invalid", True)>
    Private Sub ITrendChannel_DrawImage() Implements ITrendChannel.DrawImage
    End Sub

    <Browsable(False), EditorBrowsable(EditorBrowsableState.Never), Obsolete("Accessing invalid", True), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Private ReadOnly Property ITrendChannel_Image As Bitmap Implements ITrendChannel.Image
        Get
            Return Nothing
        End Get
    End Property

    <Obsolete("Accessing invalid", True), Browsable(False), EditorBrowsable(EditorBrowsableState.Never), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Private Sub ITrendChannel_InvalidateImage() Implements ITrendChannel.InvalidateImage
    End Sub

    <Browsable(False), Obsolete("Accessing invalid", True), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), EditorBrowsable(EditorBrowsableState.Never)>
    Private Sub ITrendChannel_Refresh() Implements ITrendChannel.Refresh
    End Sub

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Obsolete("Accessing invalid", True), EditorBrowsable(EditorBrowsableState.Never), Browsable(False)>
    Private Function ITrendChannel_RefreshImage() As Bitmap Implements ITrendChannel.RefreshImage
        Return Nothing
    End Function

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False), EditorBrowsable(EditorBrowsableState.Never), Obsolete("Accessing invalid", True)>
    Private ReadOnly Property ITrendChannel_RefreshImageRequired As Boolean Implements ITrendChannel.RefreshImageRequired
        Get
            Return False
        End Get
    End Property

    <Browsable(False), EditorBrowsable(EditorBrowsableState.Never), Obsolete("Accessing invalid", True), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Private Sub ITrendChannel_SetSample(ByVal [date] As DateTime, ByVal value As Single) Implements ITrendChannel.SetSample
    End Sub

#End Region 'from ITrendChannel

End Class
