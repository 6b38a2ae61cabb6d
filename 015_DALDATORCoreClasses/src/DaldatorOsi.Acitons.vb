' Pushes axis settings from the control down to its oscilloscope channels. Most X and Y setters
' loop over OsiChannels and give every channel the same value, while text, alignment, ticks, zoom
' enabling and refresh only defer to the zoom-control base. A Y range goes either to every channel
' or, for the left or right side, to the single channel that ScalingChannel picks, which prefers a
' selected same-scaling channel. Pixel-space Y ranges skip the channels and go straight to the
' base control, and RangeXstepped is read back from the first channel, falling back to the
' settings channel.
Option Explicit On
Option Strict On


Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Structures
Imports System
Imports System.ComponentModel


Partial Public Class DaldatorOsiControl : Inherits DaldatorZoomControl
    Implements IOsiControl, ICsharpOsiControl, IFotGraphControl

#Region "Actions"

#Region "RangeX"

    'all gets
    '(all) sets



#Region "OBSOLETE - use channels"
    ''' <summary>
    ''' Almost every property's set method is located in DaldatorCarSystemControl, but all get methods in OsiChannel.
    ''' XValues can not be set to swags because the set mehods need to be commited for all channels. OsiChannels are 
    ''' responsible for storage of values and the CarSysControl do the work +  does not really knows of it.
    ''' On the other hand values of RangeX between two Channels are similar, especially when supporting test sequence.
    ''' This set methods will commit a value to all osiChannels. Hence it is easier to overwrite this kind of properties.
    ''' this methods could be called from osiChannelCollection object or by caling osiChannel.class(datacollection).rangeX = ...
    ''' </summary>
    ''' <remarks></remarks>
#End Region

    ''' <summary>
    ''' Reports True if at least one channel accepted the unit. The non-short-circuit Or still calls
    ''' SetRangeXunit on every channel after the first True, so all channels get the unit. With no
    ''' channels the result is False.
    ''' </summary>
    Public Overrides Function SetRangeXunit(value As String) As Boolean Implements INTERFACEs.IOsiControl.SetRangeXunit
        Dim retVal As Boolean = False

        For Each channel As IOsiChannel In OsiChannels
            retVal = retVal Or channel.SetRangeXunit(value)
        Next

        Return retVal

    End Function


    ''' <summary>
    ''' Hidden from the designer, IntelliSense and serialization. The value only reaches the base
    ''' control and is not passed on to the channels.
    ''' </summary>
    <EditorBrowsableAttribute(EditorBrowsableState.Never)>
    <BrowsableAttribute(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overrides Sub SetRangeXzoomMinDif(value As Integer) Implements INTERFACEs.IOsiControl.SetRangeXzoomMinDif
        MyBase.SetRangeXzoomMinDif(value)
    End Sub

    Public Overrides Sub SetRangeXreversed(value As Boolean) Implements INTERFACEs.IOsiControl.SetRangeXreversed
        For Each channel As IOsiChannel In Me.OsiChannels
            channel.SetRangeXreversed(value)
        Next
    End Sub


    Public Overrides Sub SetRangeXstartDate(value As DateTime) Implements INTERFACEs.IOsiControl.SetRangeXstartDate
        For Each osiChannel As IOsiChannel In OsiChannels
            osiChannel.SetRangeXstartDate(value)
        Next
    End Sub


    ''' <summary>
    ''' The settings channel, when present, gets the same grid step as the data channels, so it
    ''' stays in line with them.
    ''' </summary>
    Public Overrides Sub SetRangeXgridUserStep(value As Double) Implements INTERFACEs.IOsiControl.SetRangeXgridUserStep
        For Each channel As IOsiChannel In OsiChannels
            channel.SetRangeXgridUserStep(value)
        Next

        If _settingsChannel IsNot Nothing Then
            _settingsChannel.SetRangeXgridUserStep(value)
        End If

    End Sub

    'all sets
    '(all) get none
    Public Overridable Sub SetRangeXstepped(value As Boolean) Implements INTERFACEs.IOsiControl.SetRangeXstepped
        For Each osiChannel As IOsiChannel In OsiChannels
            osiChannel.SetRangeXstepped(value)
        Next

        ' As with the grid step, the settings channel is kept in step with the data channels when
        ' it exists.
        If _settingsChannel IsNot Nothing Then _settingsChannel.SetRangeXstepped(value)
    End Sub

    Public ReadOnly Property _
       RangeXstepped() As Boolean Implements IOsiControl.RangeXstepped
        Get
            ' The loop returns on its first pass, so the value comes from the first channel alone.
            ' The other channels are assumed to match, because the setter above gives them all the
            ' same value.
            For Each osiChannel As IOsiChannel In OsiChannels
                Return osiChannel.RangeXstepped
            Next

            If _settingsChannel IsNot Nothing Then Return _settingsChannel.RangeXstepped

            ' Reached only when there are no channels and no settings channel; Nothing converts to
            ' False for a Boolean.
            Return Nothing
        End Get

    End Property


#Region "RangeY"

    ''' <summary>
    ''' Without a side given, the range goes to all channels returned by
    ''' OsiChannels(UniqueState.All).
    ''' </summary>
    Public Overrides Function SetRangeY(value As RangeF) As Boolean Implements INTERFACEs.IOsiControl.SetRangeY
        Return SetRangeY(value, UniqueState.All)
    End Function

    Public Overloads Function SetRangeY(value As RangeF, unique As UniqueState) As Boolean Implements INTERFACEs.IOsiControl.SetRangeY
        ' Returning Nothing from a Boolean function yields False, so here and in the early exits
        ' below False means nothing was changed.
        If OsiChannels Is Nothing Then Return Nothing

        'for scaling Channels - check state
        Select Case unique

            Case UniqueState.All
                'do not check
            Case UniqueState.Left, UniqueState.Right
                Dim channel As IOsiChannel = ScalingChannel(unique)
                If channel Is Nothing Then Return Nothing
                ' For one side, a range equal to the current one ends the call before
                ' SetRangeYtotalClip runs, so an unchanged range causes no clip update and no
                ' channel call.
                If channel.RangeY = value Then Return Nothing 'once try was set for rangeY but no change has to be submitted 
        End Select


        ' The total clip is updated before any channel receives the new range.
        SetRangeYtotalClip()

        Select Case unique
            Case UniqueState.All
                Dim state As Boolean = False
                ' Or rather than OrElse, so every channel gets the range even after one has
                ' already reported a change. The result is True if any channel changed.
                For Each channel As IOsiChannel In OsiChannels(unique)
                    state = state Or channel.SetRangeY(value)
                Next
                Return state

            Case UniqueState.Left, UniqueState.Right
                Dim channel As IOsiChannel = ScalingChannel(unique)
                If channel Is Nothing Then Return Nothing

                Return channel.SetRangeY(value)

        End Select
    End Function


    Public Overridable ReadOnly Property LeftScalingChannel As IOsiChannel Implements INTERFACEs.IOsiControl.LeftScalingChannel
        Get
            Return ScalingChannel(UniqueState.Left)
        End Get
    End Property

    Public Overridable ReadOnly Property RightScalingChannel As IOsiChannel Implements INTERFACEs.IOsiControl.RightScalingChannel
        Get
            Return ScalingChannel(UniqueState.Right)
        End Get
    End Property

    ''' <summary>
    ''' Resolution order: if same scaling for all channels is on, the all-channel is returned for
    ''' any side, including All. Otherwise All is rejected, and for Left or Right the side's
    ''' same-scaling channel wins if it is selected, else the channel that SelectedChannel reports
    ''' for that side.
    ''' </summary>
    Protected Overridable ReadOnly Property ScalingChannel(unique As UniqueState) As IOsiChannel Implements INTERFACEs.IOsiControl.ScalingChannel
        Get

            If SameScalingForAllChannelsEnabled Then
                Return SameScalingChannel(UniqueState.All)
            End If

            ' Only reached when same scaling for all is off, so asking for All without it is
            ' treated as a caller error.
            If unique = UniqueState.All Then Throw New ArgumentException("You can find out the current selected scalings channel for the right or the left site but not both.", unique.ToString)

            If SameScalingChannel(unique).Selected Then
                Return SameScalingChannel(unique)
            End If

            Return SelectedChannel(unique)
        End Get
    End Property

    ''' <summary>
    ''' Order of RangeArray:
    ''' 1: osiChannel(0)...
    ''' 2: osiChannel(n)  n=osiChABCount - 1
    ''' 3: sameChannelScaling-Left
    ''' 4: sameChannelScaling-Right
    ''' 5: sameChannelScaling-All 
    ''' returns nothing if one of rangeX and rageY source (channels) is nothing
    ''' </summary>
    Public Overridable ReadOnly Property RangeArray As RangeF() Implements INTERFACEs.IOsiControl.RangeArray
        Get
            ' Any missing source makes the whole array Nothing instead of a partial one.
            If _osiChannelCollection Is Nothing Then Return Nothing
            If _sameScalingChannel_left Is Nothing Then Return Nothing
            If _sameScalingChannel_right Is Nothing Then Return Nothing
            If _sameScalingChannel_all Is Nothing Then Return Nothing

            ' Its length is OsiChannelCount + 3. For example, two channels give five entries:
            ' channel 0, channel 1, then the left, right and all same-scaling ranges, each taken
            ' from RangeYbase.
            Dim retList As New List(Of RangeF)
            Dim channel As IOsiChannel
            For i As Integer = 0 To OsiChannelCount - 1
                channel = OsiChannel(i)
                retList.Add(OsiChannel(i).RangeYbase)
                channel = Nothing
            Next

            retList.Add(SameScalingChannel(UniqueState.Left).RangeYbase)
            retList.Add(SameScalingChannel(UniqueState.Right).RangeYbase)
            retList.Add(SameScalingChannel(UniqueState.All).RangeYbase)


            Return retList.ToArray
        End Get
    End Property

    ''' <summary>
    ''' A range with a positive Diff is reversed before it reaches the base control. The base
    ''' SetRangeY is called, not this class's channel-distributing override, so no channel is
    ''' touched.
    ''' </summary>
    Public Overridable Function SetRangeYpixel(value As RangeF) As Boolean Implements INTERFACEs.IOsiControl.SetRangeYpixel

        If value.Diff > 0 Then value = value.Reverse
        Return MyBase.SetRangeY(value)
    End Function

    Public Overridable Function SetRangeYzoomPixel(value As RangeF) As Boolean Implements INTERFACEs.IOsiControl.SetRangeYzoomPixel
        If value.Diff > 0 Then value = value.Reverse
        ' The cast to IZoomControl makes the call go through the interface implementation rather
        ' than through a same-named member of this class.
        Return DirectCast(Me, IZoomControl).SetRangeYzoom(value)
    End Function

    Public Overridable Property RangeYpixel As RangeF Implements INTERFACEs.IOsiControl.RangeYpixel
        Get
            ' Reads the control's own base Y range, not any channel's range.
            Return MyBase.RangeY
        End Get
        Set(value As RangeF)
            SetRangeYpixel(value)
        End Set
    End Property

    Public Overridable Property RangeYzoomPixel As RangeF Implements INTERFACEs.IOsiControl.RangeYzoomPixel
        Get
            Return MyBase.RangeYzoom
        End Get
        Set(value As RangeF)
            SetRangeYzoomPixel(value)
        End Set
    End Property


    ''' <summary>
    ''' Passes a channel's total-range change on as the control's own event, reusing the channel's
    ''' event args.
    ''' </summary>
    Private Sub OnChannelRangeTotalChanged(sender As Object, e As EventArgs.AxisEventArgs)
        OnRangeTotalChanged(e)
    End Sub

    ''' <summary>
    ''' Passes a channel's overridden-Y-range change on at control level in the same way.
    ''' </summary>
    Private Sub OnChannelRangeYoverridedChanged(sender As Object, e As EventArgs.AxisEventArgs)
        OnRangeYoverridedChanged(e)
    End Sub

#End Region


    Public Overrides Sub SetRangeYtext(value As String)
        MyBase.SetRangeYtext(value)
    End Sub


    Public Overrides Sub SetRangeYtextAlign(value As System.Drawing.ContentAlignment)
        MyBase.SetRangeYtextAlign(value)
    End Sub

    Public Overrides Sub SetRangeYticksOption(value As ScalingTickOption)
        MyBase.SetRangeYticksOption(value)
    End Sub

    Public Overrides Function SetRangeYzoomEnabled(value As Boolean) As Boolean Implements INTERFACEs.IOsiControl.SetRangeYzoomEnabled
        Return MyBase.SetRangeYzoomEnabled(value)
    End Function


    ''' <summary>
    ''' Unlike the X grid step, the Y grid settings and the Y setters below update only the data
    ''' channels and not the settings channel.
    ''' </summary>
    Public Overrides Sub SetRangeYgridCount(value As Integer) Implements INTERFACEs.IOsiControl.SetRangeYgridCount
        For Each channel As IOsiChannel In OsiChannels
            channel.SetRangeYgridCount(value)
        Next
    End Sub

    Public Overrides Sub SetRangeYtimeSpan(value As TimeSpan) Implements INTERFACEs.IOsiControl.SetRangeYtimeSpan
        For Each channel As IOsiChannel In OsiChannels
            channel.SetRangeYtimeSpan(value)
        Next
    End Sub

    Public Overrides Sub SetRangeYtimeSpan(value As Double) Implements INTERFACEs.IOsiControl.SetRangeYtimeSpan
        For Each channel As IOsiChannel In OsiChannels
            channel.SetRangeYtimeSpan(value)
        Next
    End Sub

    ''' <summary>
    ''' Same rule as the X unit: every channel is called, and the result is True if any of them
    ''' accepted the unit.
    ''' </summary>
    Public Overrides Function SetRangeYunit(value As String) As Boolean Implements INTERFACEs.IOsiControl.SetRangeYunit
        Dim retVal As Boolean = False

        For Each channel As IOsiChannel In OsiChannels
            retVal = retVal Or channel.SetRangeYunit(value)
        Next

        Return retVal

    End Function

    ''' <summary>
    ''' Like the X version, hidden from tooling and applied only to the base control.
    ''' </summary>
    <EditorBrowsableAttribute(EditorBrowsableState.Never)>
    <BrowsableAttribute(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overrides Sub SetRangeYzoomMinDif(value As Integer) Implements INTERFACEs.IOsiControl.SetRangeYzoomMinDif
        MyBase.SetRangeYzoomMinDif(value)
    End Sub
    Public Overrides Sub SetRangeYreversed(value As Boolean) Implements INTERFACEs.IOsiControl.SetRangeYreversed
        For Each channel As IOsiChannel In OsiChannels
            channel.SetRangeYreversed(value)
        Next
    End Sub
    Public Overrides Sub SetRangeYstartDate(value As DateTime) Implements INTERFACEs.IOsiControl.SetRangeYstartDate
        For Each channel As IOsiChannel In OsiChannels
            channel.SetRangeYstartDate(value)
        Next
    End Sub
    Public Overrides Sub SetRangeYgridUserStep(value As Double) Implements INTERFACEs.IOsiControl.SetRangeYgridUserStep
        For Each channel As IOsiChannel In OsiChannels
            channel.SetRangeYgridUserStep(value)
        Next
    End Sub
    Public Overrides Sub Refresh() Implements INTERFACEs.IOsiControl.Refresh

        MyBase.Refresh()

    End Sub


#End Region

#End Region


End Class
