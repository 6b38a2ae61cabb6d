' Reads a recorded thermo stream into an array of IThermoStreamFrame and keeps a Pointer into that
' array. LoadFromFile starts a load, _LoadBegin and _LoadEnd frame it, and IsLoading, IsCanceled
' and CancelLoadingAsync cover a load in progress; ReleaseFrameArray and IsReleasing cover freeing
' the frames. The Seek methods move through the frames, SeekForwardEnabeld and SeekBackwardEnabeld
' tell whether a step is allowed, and _Seeked reports each move. The Throw* methods raise empty,
' file-open and format exceptions.
Imports DALDATOR.Core.EventArgs
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Structures
Imports System.ComponentModel

Namespace INTERFACEs

    Public Interface IThermoReader
        Inherits IThermoStream, INotifyPropertyChanged


        ReadOnly Property VersionOfHeader() As Version

        Event _LoadBegin(ByVal sender As Object, ByVal e As System.EventArgs)
        Event _LoadEnd(ByVal sender As Object, ByVal e As FileOpenEventArgs)
        Event _Seeked(ByVal sender As Object, ByVal e As ThermoReaderEventArgs)
        Event _ThermoStreamFrameLoaded(ByVal sender As Object, ByVal e As ThermoReaderEventArgs)
        Event _ThermoStreamFrameReleased(ByVal sender As Object, ByVal e As ThermoReaderEventArgs)

        Sub LoadFromFile(ByVal vFullFilename As String)
        Sub CancelLoadingAsync()

        Sub PerformSeek()

        ReadOnly Property IsCanceled() As Boolean

        ReadOnly Property IsLoading() As Boolean

        ReadOnly Property IsReleasing() As Boolean

        Sub ReleaseFrameArray()

        Sub SeekForward()
        Sub SeekBackward()

        Sub SeekBegin()
        Sub Seek(ByVal vPosition As Integer)
        Sub SeekEnd()

        Function Parse( _
            ByVal vDataName As ThermoStreamDataname _
        ) As Object

        ReadOnly Property Pointer() As Integer

        ReadOnly Property IsEmpty() As Boolean

        ReadOnly Property SeekForwardEnabeld() As Boolean
        ReadOnly Property SeekBackwardEnabeld() As Boolean
        ReadOnly Property ThermoFrameArray() As IThermoStreamFrame()
        ''' <summary>
        ''' This is the default property, so a reader can be indexed directly as reader(vPointer).
        ''' </summary>
        Default ReadOnly Property ThermoFrameItem(ByVal vPointer As Integer) As IThermoStreamFrame

        ReadOnly Property FullFilename() As String

        Sub ThrowEmptyException()
        Sub ThrowFileOpenException(ByVal vFullFilename As String, ByVal reason As System.Exception)
        Sub ThrowFormatException(ByVal source As String)


    End Interface

End Namespace
