Imports System.ComponentModel
Imports DALDATOR.Framework.Core.EventArgs

Namespace INTERFACEs
  ''' <summary>
  ''' Provides functionality for fast reading of ThermoReader files on a frame by frame basis.
  ''' </summary>
  Public Interface IThermoReader
    Inherits INTERFACEs.IThermoStream
    Inherits INotifyPropertyChanged

    ''' <summary>
    ''' The header version is exposed so readers can tell stored formats apart.
    ''' </summary>
    ReadOnly Property VersionOfHeader As Version

    Event _LoadBegin(ByVal sender As Object, ByVal e As System.EventArgs)
    Event _LoadEnd(sender As Object, e As FileOpenEventArgs)

    ''' <summary>
    ''' Load file from file.
    ''' </summary>
    ''' <remarks>If file is not stored in specified file then exception is thrown.
    ''' In case when file is not of the predefined format <seealso cref="FileFormatException"</remarks>
    Sub LoadFromFile(vFullFilename As String)

    ''' <summary>
    ''' This requests cancellation of an asynchronous load. IsCanceled and IsLoading report the
    ''' outcome and progress.
    ''' </summary>
    Sub CancelLoadingAsync()

    Sub PerformSeek()



    ''' <summary>
    ''' Returns true if loading process is canceled.
    ''' </summary>
    ReadOnly Property IsCanceled As Boolean
    ''' <summary>
    ''' Returns true if async operation of loading is running.
    ''' </summary>
    ReadOnly Property IsLoading As Boolean
    ''' <summary>
    ''' This reports whether ReleaseFrameArray is in progress.
    ''' </summary>
    ReadOnly Property IsReleasing As Boolean
    ''' <summary>
    ''' This method releases frame array.
    ''' </summary>
    Sub ReleaseFrameArray()

    ''' <summary>
    ''' Increase current pointer
    ''' </summary>
    Sub SeekForward()

    ''' <summary>
    ''' Decrese current pointer
    ''' </summary>
    Sub SeekBackward()

    ''' <summary>
    ''' These move Pointer, and movement is announced through _Seeked. SeekForwardEnabeld and
    ''' SeekBackwardEnabeld report whether a step is possible.
    ''' </summary>
    Sub SeekBegin()
    Sub Seek(vPosition As Integer)
    Sub SeekEnd()

    Event _ThermoStreamFrameLoaded(sender As Object, e As ThermoReaderEventArgs)

    Event _ThermoStreamFrameReleased(sender As Object, e As ThermoReaderEventArgs)

    Event _Seeked(sender As Object, e As ThermoReaderEventArgs)


    ''' <summary>
    ''' Typed Object, so callers cast according to the ThermoStreamDataname requested.
    ''' </summary>
    Function Parse(vDataName As Enums.ThermoStreamDataname) As Object

    ''' <summary>
    ''' The current position is the index used with ThermoFrameItem.
    ''' </summary>
    ReadOnly Property Pointer As Int32

    ''' <summary>
    ''' ThrowEmptyException raises an InvalidOperationException for operations on an empty reader.
    ''' </summary>
    ReadOnly Property IsEmpty As Boolean

    ReadOnly Property SeekForwardEnabeld As Boolean
    ReadOnly Property SeekBackwardEnabeld As Boolean

    '''<summary>
    ''' Gets ThermoFrameArray as ThermoFrame() 
    ''' </summary>
    ReadOnly Property ThermoFrameArray() As INTERFACEs.IThermoStreamFrame()

    '''<summary>
    ''' Gets ThermoFrame 
    ''' </summary>
    '''<param name="vPointer">the current position</param>
    Default ReadOnly Property ThermoFrameItem(vPointer As Integer) As INTERFACEs.IThermoStreamFrame


    ReadOnly Property FullFilename As String

    '''<summary>
    ''' Throws an InvalidOperationException.
    ''' </summary>
    Sub ThrowEmptyException()
    '''<summary>
    ''' Throws new FileOpenException.
    ''' </summary>
    Sub ThrowFileOpenException(vFullFilename As String, reason As Exception)
    '''<summary>
    ''' Throws FormatException when source is not a ThermoReader file.
    ''' </summary>
    Sub ThrowFormatException(source As String)

  End Interface


End Namespace
