' Three Windows Forms controls that each follow a pi6000Control: a label that paints the wanted
' and actual pyro temperatures, a vertical track bar whose value becomes the wanted temperature,
' and a bar that fills up to the device's current Ycur value. Each control holds the controller in
' a WithEvents field and reaches the pi6000 through it, so a null controller yields a null pi6000
' in every control. The display and the bar repaint on _SetState. The track bar rebuilds its range
' on _Connected and _Disconnected.
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.Classes
Imports DALDATOR.Core.Enums
Imports System.Threading

Namespace Classes
''' <summary>Shows the actual pyro temperature.
''' </summary>
Public Class pi6000Display
  Inherits Label

#Region "Member"
  ''' <summary>
  ''' Because the field is WithEvents, assigning a new controller through the property moves the
  ''' Handles subscriptions to it.
  ''' </summary>
  Friend WithEvents _pi6000Control As pi6000Control
#End Region

#Region "MemberInits"
  Friend _temperarureWantedForeColor As Color
    Friend _temperarureActiveForeColor As Color
#End Region

  Sub New()
    MyBase.New

    Size = New Size(296, 81)
    BackColor = Color.Black
    ForeColor = Color.White
    TemperarureWantedForeColor = Color.Gray
    TemperarureActiveForeColor = Color.GreenYellow
  End Sub
#Region "PaintEvents"
  ''' <summary>
  ''' Repaints on each controller state change, on the thread that raises the event.
  ''' </summary>
  Private Sub _pi6000ManualController__SetState(ByVal sender As Object, ByVal e As System.EventArgs) Handles _pi6000Control._SetState
    Refresh()
  End Sub
  ''' <summary>
  ''' Builds up to five strings from the device state. Numbers appear only when the device is
  ''' connected, running and not waiting. While waiting, only "WAIT" shows in the lower right. When
  ''' disconnected or stopped, all strings stay empty and nothing visible is drawn. A missing
  ''' controller draws a centred placeholder instead.
  ''' </summary>
  Private Sub pi6000Display_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
    Dim lsNothing As String = ""
    Dim lsTop As String = ""
    Dim lsMiddle As String = ""

    Dim lsTopS As String = ""
    Dim lsMiddleS As String = ""

    Dim lsTemperatureUnit As String = ""

    Using LCDBrush As New SolidBrush(Color.Black)

      Using LCDLarge As New Font("DS-Digital", 30, FontStyle.Bold)
        Using LCDSmall As New Font("DS-Digital", 15, FontStyle.Bold)
          Using lsf As New StringFormat()
            If pi6000 Is Nothing Then
              lsNothing = "<pi6000ManualController=null>"
            Else
              If pi6000.Connected Then
                If pi6000.Running Then
                  If pi6000.bWAIT Then
                    lsMiddle = "WAIT"
                  Else
                    lsMiddleS = "PYR"
                    lsTopS = "WTD"

                    lsTop = pi6000.TemperatureWanted.ToString("0.0")
                    lsMiddle = pi6000.TemperatureActual.ToString("0.0")
                    lsTemperatureUnit = pi6000.TemperatureUnit
                  End If
                End If
              End If
            End If


            Dim lrect As Rectangle

            lrect = e.ClipRectangle
            ' Shrinks the text area by 30 px so the unit, drawn at lrect.Right, fits beside the
            ' numbers. For a full 296-wide repaint, values end at x=266 and the unit starts there.
            lrect.Width = lrect.Width - 30

            ' The top row (label, wanted value, unit) uses the wanted colour.
            LCDBrush.Color = TemperarureWantedForeColor

            If Not String.IsNullOrEmpty(lsNothing) Then

              lsf.Alignment = StringAlignment.Center
              lsf.LineAlignment = StringAlignment.Center

              e.Graphics.DrawString(lsNothing, Font, LCDBrush, lrect, lsf)
              ' The placeholder replaces the normal layout, so the brush and fonts are released
              ' here without drawing the rows.
              Exit Sub
            End If

            lsf.Alignment = StringAlignment.Near
            lsf.LineAlignment = StringAlignment.Near
            e.Graphics.DrawString(lsTopS, LCDLarge, LCDBrush, lrect, lsf)

            lsf.Alignment = StringAlignment.Far
            lsf.LineAlignment = StringAlignment.Near
            e.Graphics.DrawString(lsTop, LCDLarge, LCDBrush, lrect, lsf)

            e.Graphics.DrawString(lsTemperatureUnit, LCDSmall, LCDBrush, lrect.Right, lrect.Top + 6)

            ' The bottom row (PYR, actual value, unit) switches to the active colour.
            LCDBrush.Color = TemperarureActiveForeColor

            lsf.Alignment = StringAlignment.Near
            lsf.LineAlignment = StringAlignment.Far
            e.Graphics.DrawString(lsMiddleS, LCDLarge, LCDBrush, lrect, lsf)

            lsf.Alignment = StringAlignment.Far
            lsf.LineAlignment = StringAlignment.Far
            e.Graphics.DrawString(lsMiddle, LCDLarge, LCDBrush, lrect, lsf)

            ' Offsets the small unit 40 px up from the bottom so it sits beside the large
            ' bottom-aligned value.
            e.Graphics.DrawString(lsTemperatureUnit, LCDSmall, LCDBrush, lrect.Right, lrect.Bottom - 40)
          End Using
        End Using
      End Using
    End Using
  End Sub
#End Region

#Region "Properties"
  Public Property pi6000Control() As pi6000Control
    Get
      Return _pi6000Control
    End Get
    Set(ByVal value As pi6000Control)
      _pi6000Control = value
      Refresh()
    End Set
  End Property

  Public ReadOnly Property pi6000() As pi6000
    Get
      If pi6000Control Is Nothing Then
        Return Nothing
      Else
        Return pi6000Control.pi6000
      End If
    End Get
  End Property


  ''' <summary>
  ''' Each colour setter repaints at once, including the calls made from the constructor.
  ''' </summary>
  Public Property TemperarureWantedForeColor() As Color
    Get
      Return _temperarureWantedForeColor
    End Get
    Set(ByVal value As Color)
      _temperarureWantedForeColor = value
      Refresh()
    End Set
  End Property

  Public Property TemperarureActiveForeColor() As Color
    Get
      Return _temperarureActiveForeColor
    End Get
    Set(ByVal value As Color)
      _temperarureActiveForeColor = value
      Refresh()
    End Set
  End Property
#End Region

#Region "Hide Properties for designer"
  ''' <summary>
  ''' The getter always reports an empty string, while the setter still stores the value in the base
  ''' label.
  ''' </summary>
  Public Overrides Property Text() As String
    Get
      Return String.Empty
    End Get
    Set(ByVal value As String)
      MyBase.Text = value
    End Set
  End Property
  ''' <summary>
  ''' The getter always reports False, so callers never see auto-sizing, although the base value is
  ''' still set.
  ''' </summary>
  Public Overrides Property AutoSize() As Boolean
    Get
      Return False
    End Get
    Set(ByVal value As Boolean)
      MyBase.AutoSize = value
    End Set
  End Property

#End Region
End Class
''' <summary>
''' A vertical track bar whose position is written to the controller's WantedTemperature. Its range
''' follows the device's PyroSubRange while connected.
''' </summary>
Public Class pi6000WantedTempTrackBar
  Inherits TrackBar

#Region "Member"
  Friend WithEvents _pi6000Control As pi6000Control
    ''' <summary>
    ''' Set while the range is rebuilt in code, so the resulting ValueChanged events are not pushed
    ''' to the device as wanted temperatures.
    ''' </summary>
    Friend _bIgnoreEvent As Boolean
#End Region

#Region "MemberInits"
    Friend _temperarureWantedForeColor As Color
    Friend _temperarureActiveForeColor As Color

#End Region

  Sub New()
    MyBase.New

    Orientation = Windows.Forms.Orientation.Vertical
    Size = New Size(45, 312)
    TickStyle = Windows.Forms.TickStyle.Both
  End Sub
#Region "PaintEvents"

  Private Sub _pi6000Control__SetState(ByVal sender As Object, ByVal e As System.EventArgs) Handles _pi6000Control._SetState

  End Sub
#End Region
  Private Sub _pi6000Control__Connected(ByVal sender As Object, ByVal e As System.EventArgs) Handles _pi6000Control._Connected
    ' Invoke runs the handler on the control's UI thread, which is required before changing the
    ' track bar.
    Invoke(New ThreadStart(AddressOf handle__pi6000Control__Connected))
  End Sub

  Private Sub _pi6000Control__Disconnected(ByVal sender As Object, ByVal e As System.EventArgs) Handles _pi6000Control._Disconnected
    Invoke(New ThreadStart(AddressOf handle__pi6000Control__Disconnected))
  End Sub

  Private Sub _pi6000Control__ManualOperatingStarted(ByVal sender As Object, ByVal e As System.EventArgs) Handles _pi6000Control._ManualOperatingStarted
    ' When manual operation starts, the current slider position is sent as the wanted temperature
    ' without the user having to move it.
    Invoke(New ThreadStart(AddressOf handle__pi6000TrackBar_ValueChanged))
  End Sub

  Private Sub pi6000TrackBar_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ValueChanged
    ' User moves pass through. Changes made inside the Connected and Disconnected handlers are
    ' dropped.
    If _bIgnoreEvent Then Exit Sub
    handle__pi6000TrackBar_ValueChanged()
  End Sub

  Private Sub handle__pi6000Control__Connected()
    Try

      _bIgnoreEvent = True

      ' Resets the bar to PyroSubRange and places it at that range's minimum.
      InitTrackBar(Me, pi6000.PyroSubRange.Min, pi6000.PyroSubRange)

    Finally
      ' Finally clears the flag even if InitTrackBar throws, so later user input is not silently
      ' ignored.
      _bIgnoreEvent = False
    End Try
  End Sub

  Private Sub handle__pi6000Control__Disconnected()
    Try

      _bIgnoreEvent = True

      ' With no device, the bar falls back to a fixed 0..10 range at 0.
      InitTrackBar(Me, 0, New Range(0, 10))

    Finally
      _bIgnoreEvent = False
    End Try
  End Sub

  Private Sub handle__pi6000TrackBar_ValueChanged()
    If pi6000Control Is Nothing Then Exit Sub

    ' TrackBar.Value is an Integer, so wanted temperatures change in whole steps.
    _pi6000Control.pi6000Parameters.WantedTemperature = Value
  End Sub

#Region "Properties"
  Public Property pi6000Control() As pi6000Control
    Get
      Return _pi6000Control
    End Get
    Set(ByVal value As pi6000Control)
      _pi6000Control = value
    End Set
  End Property

  Public ReadOnly Property pi6000() As pi6000
    Get
      If pi6000Control Is Nothing Then
        Return Nothing
      Else
        Return pi6000Control.pi6000
      End If
    End Get
  End Property


  ''' <summary>
  ''' True only when a controller is set and its device is both connected and running.
  ''' </summary>
  ReadOnly Property pi6000TrackBarEnabled() As Boolean
    Get
      If pi6000Control Is Nothing Then
        Return False
      End If
      If Not pi6000Control.pi6000Connected Then
        Return False
      End If
      Return pi6000Control.pi6000Running
    End Get
  End Property

#End Region

End Class
End Namespace
Namespace Classes
''' <summary>
''' A single vertical bar that fills from 0 up to the device's Ycur on a 0..100 scale, repainting on
''' each controller state change.
''' </summary>
Public Class pi6000IOUTBar
  Inherits DALDATOR.Core.Classes.DaldatorCarSystemControl

#Region "Member"
  Friend WithEvents _pi6000Control As pi6000Control
#End Region

#Region "MemberInits"


#End Region

  Sub New()
    MyBase.New

    ' X spans 0..1 so one filled rectangle covers the full width.
    SetRangeX(New Range(0, 1))
    SetRangeY(New Range(0, 100))

    BorderStyle = BorderStyle.None
  End Sub
#Region "PaintEvents"
  Private Sub _carSystem_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
    Dim ldoubleY As Double

    If Not pi6000 Is Nothing Then
      ldoubleY = pi6000.Ycur
    End If

    ' If there is no device, ldoubleY stays 0 and the bar is drawn empty.
    FillRectangle(RangeX, New RangeF(0, ldoubleY), Brushes.Green)

    ' Subtracting 1 keeps the right and bottom border lines inside the control.
    e.Graphics.DrawRectangle(Pens.DarkGreen, 0, 0, Me.Width - 1, Me.Height - 1)

    DrawScalingY(Color.DarkGreen, Color.Transparent, Nothing, ScalingTickOption.Max0Min, ContentAlignment.MiddleCenter)
  End Sub

  Private Sub _pi6000Control__SetState(ByVal sender As Object, ByVal e As System.EventArgs) Handles _pi6000Control._SetState
    ' Marshals the repaint onto the UI thread, since _SetState may arrive on another thread.
    Invoke(New ThreadStart(AddressOf handle__pi6000Control__SetState))
  End Sub

  Private Sub handle__pi6000Control__SetState()
    Refresh(210)
  End Sub
#End Region

#Region "Properties"
  Public Property pi6000Control() As pi6000Control
    Get
      Return _pi6000Control
    End Get
    Set(ByVal value As pi6000Control)
      _pi6000Control = value
    End Set
  End Property

  Public ReadOnly Property pi6000() As pi6000
    Get
      If pi6000Control Is Nothing Then
        Return Nothing
      Else
        Return pi6000Control.pi6000
      End If
    End Get
  End Property

#End Region

End Class
End Namespace
