' Common base for zoom menu items. It keeps the car system's zoom interface in a WithEvents field,
' reassigned on every SetCarSystem call, and calls SetState when that control raises a zoom range
' change or a zoom enabled change. Supported requires the car system to be an IZoomControl.
' FunctionEnabled holds the shared check that each derived item runs through MyBase before its own
' test.
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.EventArgs

Namespace DALDATOR.Framework.Core.Classes
    Public MustInherit Class ToolMenuItemCarSystemZoomcore
        Inherits ToolMenuItemCarSystemcore

#Region "Controls"
        ''' <summary>
        ''' Because the field is WithEvents, each assignment detaches the two handlers below from
        ''' the previous control and attaches them to the new one; assigning Nothing leaves none
        ''' attached.
        ''' </summary>
        Private WithEvents _ZoomControl As IZoomControl
#End Region

#Region "Constructor"
        ''' <summary>
        ''' Necessary for Designer useability (don`t delete)
        ''' </summary>
        ''' 
        ''' <remarks></remarks>
        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(carSystem As ICarSystem)
            MyBase.New(carSystem, Nothing)
        End Sub

        Public Sub New(ByVal explorer As IPointStreamViewerExplorer)
            MyBase.New(explorer, Nothing)
        End Sub
#End Region

#Region "Method"

#Region "Overrided"
        Public Overrides Sub SetCarSystem(value As ICarSystemControl)
            MyBase.SetCarSystem(value)

            ' A control that does not implement IZoomControl clears the field, so events from the
            ' previous zoom control stop reaching this item.
            If TypeOf value Is IZoomControl Then
                _ZoomControl = DirectCast(value, IZoomControl)
            Else
                _ZoomControl = Nothing
            End If
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            ' Cleared before the base dispose, so the handlers are detached from the zoom control
            ' first.
            _ZoomControl = Nothing
            MyBase.Dispose(disposing)
        End Sub

        Protected Overrides Sub ShowWaitSignal()
            MyBase.ShowWaitSignal()
        End Sub
#End Region

#Region "Shared"
        ''' <summary>
        ''' Calls the ShowWaitSignal of ToolMenuItemCarSystemcore directly, so a derived class that
        ''' overrides ShowWaitSignal can still reach that version.
        ''' </summary>
        Protected Sub ShowWaitSignalbase()
            MyBase.ShowWaitSignal()
        End Sub
#End Region

#End Region

#Region "Properties"
        Public Overrides ReadOnly Property Supported() As Boolean
            Get
                Return (TypeOf Me.CarSystem Is IZoomControl)
            End Get
        End Property

        Public Overrides ReadOnly Property FunctionEnabled() As Boolean
            Get
                ' Only an offline viewer is examined, and with 0 channels it yields False. Any
                ' other car system, or none at all, gets True here.
                If TypeOf Me.CarSystem Is IPointStreamViewerOffline Then
                    Dim offlineViewer As IPointStreamViewerOffline = CType(Me.CarSystem, IPointStreamViewerOffline)
                    If offlineViewer.OsiChannelCount = 0 Then Return False
                    If offlineViewer.OsiChannel(0).PointCount = 0 Then
                    End If
                End If

                Return True
            End Get
        End Property

#End Region

#Region "Delegates"
        Private Sub _ZoomControl__ZoomRangeChanged(sender As Object, e As AxisEventArgs) Handles _ZoomControl._ZoomRangeChanged
            Me.SetState()
        End Sub

        Private Sub _ZoomControl__ZoomEnabledChanged(sender As Object, e As System.EventArgs) Handles _ZoomControl._ZoomEnabledChanged
            Me.SetState()
        End Sub
#End Region

    End Class
End Namespace
