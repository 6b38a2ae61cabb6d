' Draws live channels as trend lines and, optionally, a strip of vertical value bars along the
' right edge of the plot, with comment files switched off. Each paint first runs the bar layout
' with drawing suppressed, to learn how wide the strip must be. It then narrows the plot area of
' the viewer and of every channel by that width, lets the base paint run, clears the strip and
' draws the bars for real. The Paint handler draws channel traces group by group so that the
' selected group lands on top, and finishes with the zoom net. The _ignoreDrawBar flag and the
' shared padding are the state these steps depend on.
Imports System.ComponentModel
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Structures
Imports System.Drawing.Drawing2D

Public Class DaldatorPointStreamTrendViewerOnline
    Inherits DALDATOR.Core.Classes.DaldatorPointStreamTrendViewerComment
    Implements INTERFACEs.IPointStreamViewerOnline

#Region "Members"

    ''' <summary>
    ''' Backing flag for ShowBars; while it is False, paintBars returns 0, so no strip is reserved
    ''' and no bars are drawn.
    ''' </summary>
    Private _ShowBars As Boolean

    ''' <summary>
    ''' True only during the measuring pass in OnPaint_pre_paint_post; drawBar then returns True
    ''' without touching the Graphics, so paintBars can compute the strip width without painting.
    ''' </summary>
    Private _ignoreDrawBar As Boolean

#End Region 'Members

#Region "Ables"

#Region "Constructor"

#End Region 'Constructor

#Region "Creation"

    ''' <summary>
    ''' Bars start visible and cursors hidden; SetShowBars only stores the flag, so the first paint
    ''' picks it up.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        SetShowBars(True)

        SetShowCursors(False)
    End Sub

    ''' <summary>
    ''' Channels the base creates through this factory are OnlineChannel instances, which paintBars
    ''' and DrawChannels need in order to draw bars and marked points; other channel types get no
    ''' bar and are drawn with the plain DrawChannel.
    ''' </summary>
    Protected Overrides Function CreateOsiChannel() As INTERFACEs.IOsiChannel
        Return New OnlineChannel()
    End Function

#End Region 'Creation

#End Region 'Ables

#Region "Cursor"

#End Region 'Cursor

#Region "Comments"

    ''' <summary>
    ''' Comment loading and saving are disabled for this viewer: the Obsolete error attribute stops
    ''' compiled callers that use this type, and the empty bodies return False.
    ''' </summary>
    <Obsolete("Accessing is invalid", True), EditorBrowsable(EditorBrowsableState.Never), Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overrides Function LoadCommentFile() As Boolean

    End Function

    <Obsolete("Accessing is invalid", True)> _
    <EditorBrowsable(EditorBrowsableState.Never)> _
    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overrides Function LoadCommentFile(ByVal commentsFile As String) As Boolean

    End Function

    <Obsolete("Accessing is invalid", True), EditorBrowsable(EditorBrowsableState.Never), Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overrides Function SaveCommentFile() As Boolean

    End Function

#End Region ' Comments

#Region "Pre Create _g Image"

    ''' <summary>
    ''' Padding is reset to zero before measuring because getBulkRangeX places bars relative to the
    ''' right edge of CarSysBounds, and the padding moves that edge.
    ''' </summary>
    Protected Overrides Sub OnPaint_pre_paint_post(ByVal e As System.Windows.Forms.PaintEventArgs)

        Const testOffset As Integer = 0

        setPadding_bars(testOffset)

        SetGraphics(e.Graphics)
        Dim barsWidth As Integer
        Try
            ' Try/Finally puts the flag back even if measuring throws; otherwise every later
            ' drawBar call would skip drawing.
            _ignoreDrawBar = True
            barsWidth = paintBars(Me.SelectedChannelFocused, True)
        Finally
            _ignoreDrawBar = False
        End Try

        ' With bars hidden or no visible online channels the width is 0, so the padding stays zero
        ' and the plot keeps its full width.
        If barsWidth > 0 Then
            setPadding_channels(barsWidth, testOffset)
        End If

        MyBase.OnPaint_pre_paint_post(e)

        If barsWidth > 0 Then

            '###

            Dim r = Me.CarSysBounds

            Using b As New SolidBrush(Me.BackColor)
                ' Erases the strip to the right of the narrowed plot, as wide as the right
                ' padding, so the bars are drawn on plain background rather than over what the
                ' base paint left there.
                e.Graphics.FillRectangle(b, New Rectangle(r.Right + 1, r.Top, Me.CarSysPadding.Right, r.Height))
            End Using

            '###
            setPadding_bars(testOffset)
            ' Bars are positioned against the full-width bounds, so the padding returns to zero
            ' before the real pass. Afterwards the Graphics is cleared, so no reference to the
            ' paint event's Graphics is kept, and the channel padding is restored so the narrowed
            ' plot stays in effect between paints.
            SetGraphics(e.Graphics)
            paintBars(Me.SelectedChannelFocused, True)
            SetGraphics(Nothing)

            '###
            setPadding_channels(barsWidth, testOffset)

        End If

    End Sub

    '===============================================================

    Private Sub setPadding_bars(ByVal testOffset As Integer)
        Me.setViewerPadding(New Padding(testOffset))
    End Sub

    ''' <summary>
    ''' The right padding reserves barsWidth pixels; e.g. three bars 15 px wide with offset 0 give
    ''' Padding(0, 0, 45, 0).
    ''' </summary>
    Private Sub setPadding_channels(ByVal barsWidth As Integer, ByVal testOffset As Integer)
        Me.setViewerPadding(New Padding(testOffset, testOffset, barsWidth + testOffset, testOffset))
    End Sub

#End Region 'Pre Create _g Image

    '========================================================================================================

    Private Sub _OsiControl_Paint(sender As Object, e As PaintEventArgs) Handles MyBase.Paint

        ' The group holding the active selected channel is drawn last, so its traces lie above the
        ' other group; with no selection the Unknown group goes underneath and the Unique group on
        ' top.
        Dim selectedChannel As IOsiChannel = Me.SelectedChannel(UniqueState.Active)
        Dim selectedChannelFocused As Boolean = Me.SelectedChannelFocused

        If selectedChannel Is Nothing Then
            DrawChannels(UniqueState.Unknown, False, False)
            DrawChannels(UniqueState.Unique, True, selectedChannelFocused)
        Else
            Select Case selectedChannel.Unique

                Case UniqueState.Unknown
                    DrawChannels(UniqueState.Unique, False, selectedChannelFocused)
                    ' The double negation reduces to "focused AndAlso Not SameScalingSelected":
                    ' the foreground group is dimmed to light pens only while the selection has
                    ' focus and no same-scaling channel of that group is selected.
                    DrawChannels(UniqueState.Unknown, True, Not (Not selectedChannelFocused OrElse Me.SameScalingSelected(UniqueState.Unknown)))

                Case UniqueState.Unique
                    DrawChannels(UniqueState.Unknown, False, selectedChannelFocused)
                    DrawChannels(UniqueState.Unique, True, Not (Not selectedChannelFocused OrElse Me.SameScalingSelected(UniqueState.Unique)))

            End Select
        End If

        selectedChannel = Nothing


        '-
        DrawDemoControlZoomNet()
        '-

    End Sub

    '========================================================================================================
    Private Sub setViewerPadding(ByVal value As Padding)
        ' The viewer and each channel share one padding so their bounds line up; every channel
        ' must implement ICarSystem or the cast throws.
        Me.SetCarSysPadding(value)

        For Each v As IOsiChannel In Me.AllOsiChannels
            CType(v, ICarSystem).SetCarSysPadding(value)
        Next
    End Sub

    '========================================================================================================
    Public Overridable Sub DrawDemoControlZoomNet()
        ' Calls the base zoom net directly because this class's DrawTrendControlZoomNet override
        ' does nothing; the net is therefore drawn from the Paint handler after all channel
        ' traces.
        MyBase.DrawTrendControlZoomNet()
    End Sub

    Public Overrides Sub DrawTrendControlZoomNet()
        ' Do nothing!
    End Sub

    '========================================================================================================
    Private Sub DrawChannels(ByVal unique As UniqueState, ByVal foreChannels As Boolean, ByVal useLightPen As Boolean)
        ' Unselected channels are drawn first and selected ones second, so selected traces are
        ' never covered.
        DrawChannels(unique, foreChannels, useLightPen, False)
        DrawChannels(unique, foreChannels, useLightPen, True)
    End Sub

    '========================================================================================================
    Private Function paintBars(ByVal useLightPen As Boolean, ByVal drawSelected As Boolean) As Integer
        ' Each bar is as wide as the font's line height, measured from a single space; the total
        ' is that height times the number of visible online channels, e.g. 15 px × 3 = 45.
        If Not ShowBars Then Return 0

        Dim _CopyingClip As Boolean = CopyingClip
        Dim _Zoomed As Boolean = Zoomed

        ' Messen der eigentlichen Breite der Kanalbenennung!
        Dim spaceSize As SizeF = g.MeasureString(" ", Font)
        Dim channelHeightText As Integer = CType(spaceSize.Height, Integer)

        Dim barsWidth As Integer = 0
        Dim channelsSpacing As Integer = 0


        Dim selectedChannel As IOsiChannel = Me.SelectedChannel(UniqueState.Active)

        ' Aufbau der Kanal-Farbzuordnung
        Dim channelColors As New List(Of Color)
        Dim channelList As New List(Of IOsiChannel)

        Dim channel As IOsiChannel

        For Each channel In Me.OsiChannels(UniqueState.Active)
            If CType(channel, Control).Visible AndAlso TypeOf channel Is DALDATOR.Core.Classes.OnlineChannel Then
                Dim channelColor As Color
                If useLightPen Then
                    ' Full colour goes to the selected channel itself and, when the selected
                    ' channel is its group's same-scaling channel, to every channel of that group;
                    ' all others get the light pen.
                    If channel Is selectedChannel OrElse selectedChannel IsNot Nothing AndAlso selectedChannel Is Me.SameScalingChannel(channel.Unique) AndAlso channel.Unique = selectedChannel.Unique Then
                        channelColor = channel.Pen.Color
                    Else
                        channelColor = channel.LightPen.Color
                    End If
                Else
                    channelColor = channel.Pen.Color
                End If
                channelList.Add(channel)
                channelColors.Add(channelColor)
            End If
        Next

        ' Zeichnen
        Dim index As Integer

        ' After reversing, index 0 is the last active channel and gets offset 0, the right edge;
        ' with channels A, B, C and height 15, C sits at offset 0, B at 15 and A at 30, so the
        ' bars read left to right in channel order.
        channelList.Reverse()
        channelColors.Reverse()

        For index = channelList.Count - 1 To 0 Step -1
            drawBar(channelList(index), channelColors(index), channelHeightText, (channelHeightText + channelsSpacing) * index)
        Next

        barsWidth = (channelHeightText + channelsSpacing) * channelList.Count + channelsSpacing

        selectedChannel = Nothing

        channelList.Clear()
        channelList = Nothing

        channelColors.Clear()
        channelColors = Nothing

        Return barsWidth

    End Function

    Private Sub DrawChannels(ByVal unique As UniqueState, ByVal foreChannels As Boolean, ByVal useLightPen As Boolean, ByVal drawSelected As Boolean)

        Dim channelsSpacing As Integer = 0


        ' The active selected channel always gets its full pen, even in a light-pen pass; other
        ' online channels follow useLightPen, and non-online channels use their plain DrawChannel.
        Dim selectedChannel As IOsiChannel = Me.SelectedChannel(UniqueState.Active)

        Dim channelCount As Integer = 0
        Dim channelHeight As Integer = 15

        ' Zeichnen
        For Each channel As IOsiChannel In Me.OsiChannels(unique)
            If CType(channel, Control).Visible Then
                If channel.Selected = drawSelected Then
                    If TypeOf channel Is DALDATOR.Core.Classes.OnlineChannel Then
                        ' Den Kanal zeichnen
                        With CType(channel, IOnlineChannel)
                            If channel Is selectedChannel Then
                                .DrawChannel(.PointMarked, False)
                            Else
                                .DrawChannel(.PointMarked, useLightPen)
                            End If
                        End With
                    Else
                        channel.DrawChannel()
                    End If
                End If
                channelCount += 1

            End If

        Next

        selectedChannel = Nothing

    End Sub


    Public Sub DrawBars(Optional ByVal barWidth As Integer = 10) Implements INTERFACEs.IPointStreamViewerOnline.DrawBars
        DrawBars(UniqueState.Active, barWidth)
    End Sub

    ''' <summary>
    ''' The offset advances for every channel in the group, including non-online ones that drawBar
    ''' skips, so those leave a gap; e.g. with width 10, the third channel gets offset 20 and covers
    ''' Right-30 to Right-20.
    ''' </summary>
    Public Sub DrawBars(ByVal unique As UniqueState, Optional ByVal barWidth As Integer = 10) Implements INTERFACEs.IPointStreamViewerOnline.DrawBars
        Dim _CopyingClip As Boolean = CopyingClip

        Dim channelIndex As Integer = 0
        For Each channel As IOsiChannel In Me.OsiChannels(unique)
            drawBar(channel, barWidth, channelIndex * barWidth)
            channelIndex += 1
        Next

    End Sub

    Private Function drawBar(ByVal channel As IOsiChannel, ByVal barWidth As Integer, ByVal barOffset As Integer) As Boolean
        If Not TypeOf channel Is IOnlineChannel Then Return False

        Dim fillColor As System.Drawing.Color
        ' Full pen colour when the channel, or a same-scaling channel of its group, is selected;
        ' otherwise alpha 25, so unselected bars stay faint.
        If channel.Selected Then
            fillColor = channel.Pen.Color
        ElseIf Me.SameScalingSelected(channel.Unique) Then
            fillColor = channel.Pen.Color
        Else
            fillColor = Color.FromArgb(25, channel.Pen.Color)
        End If

        Return drawBar(channel, fillColor, barWidth, barOffset)
    End Function

    Private Function drawBar(ByVal channel As IOsiChannel, ByVal fillColor As System.Drawing.Color, ByVal barWidth As Integer, ByVal barOffset As Integer) As Boolean
        If Not TypeOf channel Is IOnlineChannel Then Return False
        Dim onlineChannel As IOnlineChannel = CType(channel, IOnlineChannel)

        ' The type check comes first, so the measuring pass still returns False for non-online
        ' channels.
        If _ignoreDrawBar Then Return True

        ' The label is the average with two decimals followed directly by the RangeYunit text,
        ' e.g. 3.14159 becomes 3.14 plus the unit.
        Return onlineChannel.DrawBar(fillColor, OnlineBarAlign.Left, String.Format("{0}{1}", onlineChannel.yCurAvg.ToString("0.00"), onlineChannel.RangeYunit), Me.Font, barWidth, barOffset)
    End Function

    ''' <summary>
    ''' Returns True when the value changed; it only stores the flag, and the next paint picks it
    ''' up.
    ''' </summary>
    Public Function SetShowBars(ByVal value As Boolean) As Boolean Implements INTERFACEs.IPointStreamViewerOnline.SetShowBars
        SetShowBars = Not _ShowBars = value
        _ShowBars = value
    End Function

    ''' <summary>
    ''' Always reports success, since this viewer does not load comment files.
    ''' </summary>
    Public Overrides ReadOnly Property IsLoadSuccess As Boolean
        Get
            Return True
        End Get
    End Property

#Region "from IPointStreamViewerOnline"

    Public Overridable Property ShowBars As Boolean Implements IPointStreamViewerOnline.ShowBars
        Get
            Return _ShowBars
        End Get
        Set(ByVal value As Boolean)
            SetShowBars(value)
        End Set
    End Property

#End Region 'from IPointStreamViewerOnline
End Class
