' Ties a stream data logger to the control's life cycle. When channels are created it builds the
' logger and opens its file, when the control closes it releases the logger, and on each sample it
' hands the data to the save path picked by the online data's save mode. Nothing is written unless
' the logger exists, is open and online data is present.
Option Explicit On
Option Strict On


Imports DALDATOR.Core.EventArgs
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.INTERFACEs


Partial Public Class DaldatorOsiControl

#Region "Datalogging"

    Private Sub ctrDataLogger()

    End Sub

    Private Sub disposeDataLogger()
        ' The template is disposed only if it implements IDisposable. In that case the reference
        ' is cleared too, so a second call does nothing.
        If DataLoggerTemplate IsNot Nothing AndAlso TypeOf DataLoggerTemplate Is IDisposable Then
            DirectCast(DataLoggerTemplate, IDisposable).Dispose()
            DataLoggerTemplate = Nothing
        End If
    End Sub


    Private Sub DaldatorOsiControl__ChannelsCreated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me._ChannelsCreated
        ' Set-up runs only when data logging is supported, in the order create, per-sample,
        ' auto-save.
        If Not DataLoggingSupported Then Return
        onOpened_DataLogger_create()
        onOpened_DataLogger_eachSample()
        onOpened_DataLogger_autoSave()
    End Sub

    Private Sub Me__Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me._Closed
        If _dataLogger Is Nothing Then Return
        onClosed_DataLogger_release()
        onClosed_DataLogger_eachSample()
        onClosed_DataLogger_autoSave()
    End Sub

    Private Sub Me__Sampled(ByVal sender As Object, ByVal e As OsiChannelSampleEventArgs) Handles Me._Sampled
        OnSampled_RangeXsynchronized(e)
        ' The range synchronisation above runs for every sample, even when no logger is active.
        If _dataLogger Is Nothing Then Return
        If Not _dataLogger.IsOpen Then Return
        If OnlineData Is Nothing Then Return

        Select Case OnlineData.SaveFileMode
            Case OsiSaveFileMode.AutoSave
                saveAuto(sender, e)

            Case OsiSaveFileMode.SaveSample
                saveSample(sender, e)
        End Select
    End Sub

    Private Sub onOpened_DataLogger_create()
        'throw exception if null variable
        If Not DataLoggingSupported Then Return

        ' An existing logger is kept, so repeated channel creation does not open a second file.
        If _dataLogger IsNot Nothing Then Return
        _dataLogger = CreateDataLogger()

        If _dataLogger Is Nothing Then Throw New ExNullParamException("DataLogger")

        Try
            _dataLogger.OpenStreamWriter(Me, OnlineData.SaveFullFilename)
        Catch ex As Exception
            ' The field is cleared before the failed logger is disposed, so the rest of the
            ' control sees no logger. The caller gets an ArgumentException that carries the
            ' original message.
            Dim failedLogger As IPointStreamDataLogger = _dataLogger
            _dataLogger = Nothing
            failedLogger.Dispose()
            Throw New ArgumentException("Data logger can not be started. Reason:" & ex.Message)
        End Try

        onOpened_DataLogger_writeHeader()
    End Sub

    Private Sub onOpened_DataLogger_writeHeader()
        'write header
        If OsiChannelCount = 0 Then Return
        ' The header's start and end are both the first channel's X start date, with a count of 0.
        ' With no channels no header is written.
        Dim start As Date = OsiChannel(0).RangeXstartDate
        Dim [end] As Date = start
        _dataLogger.WriteStreamHeader(Me, DirectCast(OnlineData, OsiOpenData), 0, start, [end])
    End Sub


#End Region


End Class
