' Constructs the channel collections and the control's other parts, and tears them down again in
' Dispose. The main collection is created first, and the right and left unique views are built
' over it. Dispose closes the control, which releases the channels, before it disposes those
' collections. SetOnlineData and SetOfflineData swap in new open data and delete the object they
' replace, while ReleaseOpenData clears the mode flags and deletes both. SetGraphics passes the
' Graphics on to every channel after the base control takes it.
Imports DALDATOR.Framework.Database.INTERFACEs
Imports DALDATOR.Framework.Language.INTERFACEs
Imports DALDATOR.Framework.Software.INTERFACEs
Imports DALDATOR.Framework.Core.Controls
Imports DALDATOR.Framework.Core.Classes

Namespace DALDATOR.Framework.Core.Classes

    ''' <summary>
    ''' Zeichnet die Kurvendiagramme.
    ''' </summary>
    <System.ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))> _
    <System.Diagnostics.DebuggerDisplay("{ToString}")> _
    <System.Drawing.ToolboxBitmap("C:\DALDATOR\FrameWork\CarSystemControl\Control\Resources\OsiControl16x16.png")> _
    Public Class DaldatorOsiControl
        Inherits DALDATOR.Framework.Core.Classes.DaldatorZoomControl
        Implements Core.INTERFACEs.IOsiControl
        Implements Core.INTERFACEs.ICsharpOsiControl
        Implements Core.INTERFACEs.IFotGraphControl

        Friend WithEvents _osiChannelCollection As Core.INTERFACEs.IOsiChannelCollection
        Friend WithEvents _osiChannelCollection_right As Core.INTERFACEs.IOsiChannelCollection
        Friend WithEvents _osiChannelCollection_left As Core.INTERFACEs.IOsiChannelCollection
        Public Sub New()
            MyBase.New()
            _linEq = New LinearEq
            ' The two unique views are constructed from this collection, so it must exist first,
            ' and ctrAllChannels comes after them.
            _osiChannelCollection = New OsiChannelCollection(Me)
            _osiChannelCollection_right = New OsiChannelUniqueCollection(_osiChannelCollection, Enums.UniqueState.IsRightUnique)
            _osiChannelCollection_left = New OsiChannelUniqueCollection(_osiChannelCollection, Enums.UniqueState.HasNotUnique)
            ctrAllChannels()
            SetRangeXsynchronized(True)
            SetRangeXzoomEnabled(True)
            ctrSameScalingChannel()
            ctrEmptyChannel()
            ctrSettingChannel()
            ctrDataLogger()
            ctrPause()
            ctrProgressData()
            ctrHistorySync()
        End Sub
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            ' Repeated calls, or a call on an instance without a channel collection, do nothing,
            ' and the base Dispose is skipped too.
            If IsDisposed Then Return
            If OsiChannels Is Nothing Then Return

            IsDisposing = True
            disposePause()
            ' Close runs while the collections still exist, so channels are disposed and the
            ' closing events are raised before the collections themselves are disposed.
            Me.Close()
            OsiChannels.Dispose()
            _osiChannelCollection_right.Dispose()
            _osiChannelCollection_left.Dispose()
            _linEq = Nothing
            disposeSettingChannel()
            disposeDataLogger()
            disposeProgressData()
            disposeSameScalingChannel()
            disposeHistorySync()

            MyBase.Dispose(disposing)
        End Sub

        Protected Overridable Sub ReleaseOpenData()
            _isOffline = False
            _isOnline = False
            _isDemo = False
            _isHistory = False
            OsiOpenData.Delete(_offlineData)
            OsiOpenData.Delete(_onlineData)

        End Sub
        Protected Overridable Function SetOnlineData(ByVal onlineData As OsiOnlineData) As OsiOfflineData
            ' The same instance again must not be deleted.
            If Me._onlineData Is onlineData Then Return OfflineData

            ' The old object is taken off the field before it is deleted, so the field never
            ' refers to deleted data.
            Dim oodOnlineDataError As OsiOnlineData = Me._onlineData
            Me._onlineData = onlineData
            deleteOpenData(oodOnlineDataError)

            Return OfflineData
        End Function
        Protected Overridable Function SetOfflineData(ByVal offlineData As OsiOfflineData) As OsiOfflineData
            ' Same swap as in SetOnlineData, but here the argument itself is returned.
            If Me._offlineData Is offlineData Then Return offlineData

            Dim oodOfflineDataError As OsiOfflineData = Me._offlineData
            Me._offlineData = offlineData
            deleteOpenData(oodOfflineDataError)
            Return offlineData
        End Function

        Protected Sub deleteOpenData(ByRef openData As OsiOpenData)
            ' A Nothing argument is ignored; otherwise TabpageSettings is cleared before the
            ' object is deleted.
            If openData Is Nothing Then Exit Sub

            openData.TabpageSettings = Nothing
            OsiOpenData.Delete(openData)
        End Sub
        Public Overloads Overrides Sub SetGraphics(ByVal g As System.Drawing.Graphics)
            MyBase.SetGraphics(g)

            ' While there is no channel collection, only the base control receives the Graphics.
            If OsiChannels Is Nothing Then Exit Sub
            Dim channelItem As Core.INTERFACEs.IOsiChannel
            For Each channelItem In AllOsiChannels
                channelItem.SetGraphics(g)
            Next
        End Sub

    End Class
End Namespace
