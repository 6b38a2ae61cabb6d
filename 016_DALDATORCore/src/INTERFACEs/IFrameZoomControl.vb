Imports System
Imports DALDATOR.Core.Enums

Namespace INTERFACEs

    ''' <summary>
    ''' Zoom view tied to one IFrameDisplay. Each side has a setter for the other:
    ''' SetFrameDisplayImpl here and SetFrameZoomControl on IFrameDisplay.
    ''' </summary>
    Public Interface IFrameZoomControl
        Inherits IBaseClassEx

#Region "Frimedisplay"

        ' Setzt das FrameDisplay für dieses Display----------------------------------
        Sub SetFrameDisplayImpl(ByVal vFrameDisplayImpl As IFrameDisplay)

#End Region

#Region "FrameDisplay-, Zoomcontrol- und Zoomform-Position aktualisieren"

        Sub UpdateZoomArea()

        Sub ShowZoom()

        Sub HideZoom()
#End Region

#Region "ZoomFactor"

        ' Setzt den Zoomfaktor
        Sub SetZoomFactor(ByVal value As Integer)

#End Region

#Region "ZoomTargetPointMode"

        ''' <summary>
        ''' The zoom factor and target point mode are read-only properties below, changed only
        ''' through these two setters.
        ''' </summary>
        Sub SetZoomTargetPointMode(ByVal value As ZoomTargetPointMode)

#End Region

#Region "Eigenschaften"

        '------------------------------------------------------------------------------
        ' Eigenschaften des Controls
        '------------------------------------------------------------------------------
        ' ZoomFactor bestimmt das zoomen des Bildes.
        ReadOnly Property ZoomFactor() As Integer

        ' Zielpunkt des Zooms
        ReadOnly Property ZoomTargetPointMode() As ZoomTargetPointMode

        ' Gibt an, ob das FrameZoom aktuell angezeigt wird oder nicht
        ReadOnly Property ZoomVisible() As Boolean

        ' Referenz auf das Control nach außen geben
        ReadOnly Property FrameZoomControl() As IFrameZoomControl

        ' Interface des zugewiesenen Kanals zurückgeben
        ReadOnly Property FrameDisplayImpl() As IFrameDisplay

#End Region

    End Interface

End Namespace
