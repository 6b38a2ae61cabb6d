' Declares the shared state fields that the other parts of ImpacosiControl read and set, such as
' the opening mode flags and the remembered channel selection.
Namespace DALDATOR.Framework.Core.Classes
    ''' <summary>
    ''' The fields ImpacosiControl's pieces use, declared as in the Osi control they were split from.
    ''' </summary>
    Partial Public Class ImpacosiControl
        Private _pause As Pause
        Private _channelSelectedEventEnabled As Boolean
        Private _autoSave_missedCounter As Integer
        Private _SelectingChannel As Boolean
        Private _spreadSampleCalled As Boolean
        ''' <summary>
        ''' SelectedChannel returns this directly for the always state.
        ''' </summary>
        Private _lastSelectedChannel As IOsiChannel
        ''' <summary>
        ''' Set to True by the Open overload that takes online data.
        ''' </summary>
        Private _isOnline As Boolean
        ''' <summary>
        ''' Set to True by the offline Open, which then derives _isHistory from HistoryData after
        ''' SetOfflineData.
        ''' </summary>
        Private _isOffline As Boolean
        Private _isHistory As Boolean
        Private _selectedChannelFocused As Boolean
        Private _isDemo As Boolean
        Private _isClosing As Boolean
        Private _ignoreEvent As Boolean
        Protected _RangeXsynchronized As Boolean
        Private _OsiChannelTemplate As IOsiChannel
        Private _EmptyChannel As OsiEmptyChannel
        Private _set_tabPageSetting_isTempo As Boolean
        Private _dataLoggerTemplate As IPointStreamDataLogger
        Private _OsiChannelAllCollection As OsiChannelAllCollection
    End Class
End Namespace
