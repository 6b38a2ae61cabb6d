' Writes channel samples through a data logger in two ways. SaveRamToFile pauses the control,
' blocks the point arrays and streams the chosen RAM range of every channel into a new file;
' SaveRamToFileAsync runs it on a thread-pool thread. saveSample and saveAuto handle live samples
' and append to the already opened _dataLogger, rewriting its header as the count grows. Those two
' share _sampleCounter, _nextUpdateDate and _autoSave_missedCounter, and saveAuto shifts the point
' arrays after each flush.
Option Explicit On
Option Compare Binary

Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.Structures
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.EventArgs

Namespace DALDATOR.Framework.Core.Classes
Partial Public Class DaldatorOsiControl
#Region "History"
	''' <summary>
	''' Saves history file asynchronously.
	''' </summary>
	''' <param name="fullFilename">The [.impHistory] filename to save.</param>
	Public Overridable Sub SaveRamToFileAsync(ByVal fullFilename As String) Implements INTERFACEs.IOsiControl.SaveRamToFileAsync
		' This file has no Option Strict On, which lets a method taking String serve as the
		' thread-pool callback; the filename travels as the state object.
		Threading.ThreadPool.QueueUserWorkItem(AddressOf SaveRamToFileAsyncMethod, fullFilename)
	End Sub
	''' <summary>
	''' Saves history file asynchronously method definition.
	''' </summary>
	''' <param name="fullFilename">The [.impHistory] filename to save.</param>
	Private Sub SaveRamToFileAsyncMethod(ByVal fullFilename As String)
		Try
			Me.SaveRamToFile(fullFilename)
		Catch ex As Exception
			' Catching here keeps a save failure from escaping the pool thread; the user sees the
			' message instead.
			MsgBox(ex.Message, MsgBoxStyle.Critical)
		End Try
	End Sub
	''' <summary>
	''' Saves history file.
	''' </summary>
	''' <param name="fullFilename">The [.impHistory] filename to save.</param>
	''' <returns>True on successful save.</returns>
	Public Overridable Function SaveRamToFile(ByVal fullFilename As String) As Boolean Implements INTERFACEs.IOsiControl.SaveRamToFile
		If Not IsOpen Then Throw New ExOsiClosedException

		' Pausing and blocking are undone in Finally, and the earlier pause state is restored even
		' when the save throws.
		Dim prevPaused As Boolean = Paused
		Dim counter As Integer
		Try
			Me.Paused = True
			BlockPointArrays()

			Using PointStreamDatalogger As INTERFACEs.IPointStreamDataLogger = CreateDataLogger()

				If PointStreamDatalogger Is Nothing Then
					Throw New Exception("No data logger found.", New ExFileExtentionException)
				End If

				Try
					PointStreamDatalogger.OpenStreamWriter(Me, fullFilename)
				Catch ex As Exception
					Throw New ArgumentException("History saving can not be started. Reason:" & ex.Message)
				End Try

				' The whole RAM is saved when OnlineData exists, otherwise only the visible part.
				' IIf returns Object, hence the CType.
				Dim ramData As New OsiRamData(Me, CType(IIf(OnlineData IsNot Nothing, OsiRamPointsRange.All, OsiRamPointsRange.Visible), OsiRamPointsRange), True)
				Dim Point As New OsiPointF

				PointStreamDatalogger.WriteStreamHeader(Me, OpenData, ramData.RamSampleCount, ramData.RamStartDate, ramData.RamEndDate)

				If Me.ProgressData IsNot Nothing Then Me.ProgressData.SetMaximum(ramData.RamSampleCount)

				' Rows are numbered from 1. X is stored relative to the first sample: if that
				' sample is at 1000 and a point is at 1500, 500 is written.
				For i As Integer = ramData.RamFirstSampleIndex To ramData.RamLastSampleIndex
					counter += 1 : If Me.ProgressData IsNot Nothing Then Me.ProgressData.SetValue(counter)
					For j = 0 To Me.OsiChannelCount - 1
						Point = OsiChannel(j).Points(i, False, 0)
						PointStreamDatalogger.WriteStreamSample(Me, j + 1, counter, CInt(Point.X - ramData.RamFirstSample.X), Point.Y)
					Next
				Next

				ramData = Nothing
			End Using

		Finally
			UnBlockPointArrays()
			Me.Paused = prevPaused
		End Try
		' True is the only return value; every failure leaves by an exception.
		Return True
	End Function
#End Region

#Region "SaveFile Members"
	''' <summary>
	''' Running row number for the live file, shared by saveSample and saveAuto.
	''' </summary>
	Private _sampleCounter As Integer

	Private Sub saveSample(ByVal sender As Object, ByVal e As OsiChannelSampleEventArgs)
		' IndexOf gives -1 for an unknown channel, so 0 means it is not in the list; channel
		' numbers written are 1-based.
		Dim channelNumber As Integer = OsiChannels.IndexOf(e.Channel) + 1
		If channelNumber = 0 Then Exit Sub

		Dim sampleDate As Date
		Dim startDate As Date = DirectCast(e.Channel, IScaling).RangeXstartDate
		sampleDate = startDate
		' The sample time is the channel's range start plus the sample X in milliseconds; X = 250
		' gives start + 250 ms.
		sampleDate = sampleDate.AddMilliseconds(e.Sample.X)

		' The first sample writes a header with a count of 0, before any row exists.
		If _sampleCounter = 0 Then
			_dataLogger.WriteStreamHeader(Me, DirectCast(OnlineData, OsiOpenData), _sampleCounter, startDate, sampleDate)
		End If

		' Only channel 1 advances the counter, so all channels' samples of one step share a row
		' number.
		If channelNumber = 1 Then _sampleCounter += 1

		_dataLogger.WriteStreamSample(DirectCast(sender, IOsiControl), channelNumber, _sampleCounter, CInt(e.Sample.X), e.Sample.Y)

		' The header is refreshed at most about once a second, and only after the last channel's
		' sample.
		If DateTime.Now > _nextUpdateDate AndAlso channelNumber = OsiChannelCount Then
			_nextUpdateDate = DateTime.Now.AddMilliseconds(1000)
			_dataLogger.WriteStreamHeader(Me, DirectCast(OnlineData, OsiOpenData), _sampleCounter, startDate, sampleDate)
		End If
	End Sub

	Private Sub onOpened_DataLogger_autoSave()
		_autoSave_missedCounter = 0
	End Sub

	Private Sub onClosed_DataLogger_autoSave()
		_autoSave_missedCounter = 0
	End Sub

	Private Sub saveAuto(ByVal sender As Object, ByVal e As OsiChannelSampleEventArgs)
		BlockPointArrays()
		Dim channelNumber As Integer = OsiChannels.IndexOf(e.Channel) + 1
		If channelNumber = 0 Then Exit Sub
		' Work happens only when the last channel's sample arrives, once per step of all channels.
		If channelNumber < OsiChannelCount Then Exit Sub

		Dim endDate As Date
		Dim firstIndex, pointCount As Integer
		Dim startDate As Date
		Dim channel As IOsiChannel
		Dim i As Integer

		' If any channel has no points, nothing is counted or written.
		For Each channel In OsiChannels
			If channel.PointCount = 0 Then Exit Sub
		Next

		' This counts the steps gathered since the last flush, which sets how many trailing points
		' are written.
		_autoSave_missedCounter += 1

		' When no update time is set yet, nothing is written; only the next time is scheduled
		' below.
		If _nextUpdateDate = Helper.Constants.EmptyDate Then
		Else
			If DateTime.Now < _nextUpdateDate Then Exit Sub

			' With 100 points and 5 missed steps, indices 95 to 99 are written.
			firstIndex = OsiChannel(0).PointCount - _autoSave_missedCounter
			pointCount = OsiChannel(0).PointCount
			If firstIndex < 0 Then Exit Sub
			If pointCount < firstIndex Then Exit Sub

			If Me.ProgressData IsNot Nothing Then Me.ProgressData.SetMaximum(pointCount)

			startDate = DirectCast(OsiChannel(0), IScaling).RangeXstartDate
			endDate = startDate
			endDate = endDate.AddMilliseconds(e.Sample.X)

			_dataLogger.WriteStreamHeader(Me, DirectCast(OnlineData, OsiOpenData), _sampleCounter, startDate, endDate)

			For i = firstIndex To pointCount - 1
				_sampleCounter += 1
				If Me.ProgressData IsNot Nothing Then Me.ProgressData.SetValue(i + 1)

				For channelNumber = 1 To OsiChannelCount
					Dim curChannel As IOsiChannel = OsiChannel(channelNumber - 1)
					' A channel with fewer points than channel 0 just skips that row.
					If i < curChannel.PointCount Then
						_dataLogger.WriteStreamSample(Me, channelNumber, _sampleCounter, CInt(curChannel.Point(i).X), curChannel.Point(i).Y)
					End If
					curChannel = Nothing
				Next

				If i = pointCount - 1 Then Exit For
			Next

			_dataLogger.WriteStreamHeader(Me, DirectCast(OnlineData, OsiOpenData), _sampleCounter, startDate, endDate)
			_autoSave_missedCounter = 0

			' After a flush the arrays are shifted, and blocking is set again. The missed count is
			' reset, so the next flush starts from the new data.
			UnBlockPointArrays()
			ShiftPointArrays()
			BlockPointArrays()
		End If

		' The next flush waits SaveFileInterval milliseconds from now.
		_nextUpdateDate = DateTime.Now.AddMilliseconds(OnlineData.SaveFileInterval)
	End Sub
#End Region
End Class
End Namespace
