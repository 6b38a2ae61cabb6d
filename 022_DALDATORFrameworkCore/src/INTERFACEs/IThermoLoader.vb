' Declares a loader that opens thermo stream files by path or through an open-file dialog, exposes
' the resulting thermo reader and holds playback running, repeat and interval settings. Dialog
' members come in show/close pairs that take an owner window.
Imports System.ComponentModel
Imports System.IO
Imports System.Windows.Forms

Imports DALDATOR.Framework.Core.Structures
Imports DALDATOR.Framework.Core.EventArgs

Namespace INTERFACEs

  Public Interface IThermoLoader
    Inherits INotifyPropertyChanged

    ''' <summary>
    ''' Begin, seek and end events carry the same argument types as the reader's own load and seek
    ''' events.
    ''' </summary>
    Event _LoadBegin(ByVal sender As Object, ByVal e As System.EventArgs)

    Event _ReaderSeeked(sender As Object, e As ThermoReaderEventArgs)

    Event _LoadEnd(sender As Object, e As FileOpenEventArgs)

    Event _PlaybackRunningChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    Function CreateThermoReaderControl() As IThermoReaderControl

    Function LoadFromFile(vFullFilename As String) As Boolean
    Function ShowOpenFileDialog() As FileInfo

    ''' <summary>
    ''' Returns Object, so callers cast according to the requested data name.
    ''' </summary>
    Function Parse(vDataName As DALDATOR.Framework.Core.Enums.ThermoStreamDataname) As Object

    ReadOnly Property ThermoReader As INTERFACEs.IThermoReader

    Sub ShowToolThermoStreamReaderProgressDialog(owner As IWin32Window)
    Sub CloseToolThermoStreamReaderProgressDialog()

    Sub ShowToolThermoStreamLoaderUserControlPanelDialog(owner As IWin32Window)
    Sub CloseToolThermoStreamLoaderUserControlPanelDialog()

    Sub ShowToolThermoStreamReaderPropertiesDialog(owner As IWin32Window)
    Sub CloseToolThermoStreamReaderPropertiesDialog()

    ''' <summary>
    ''' Untyped and writable, unlike the other settings here, which use Set methods beside read-only
    ''' getters.
    ''' </summary>
    Property Parent As Object

    Sub SetFullFilename(value As String)
    ReadOnly Property FullFilename() As String

    Sub SetPlaybackRunning(value As Boolean)
    ReadOnly Property PlaybackRunning() As Boolean

    Sub SetPlaybackRepeat(value As Boolean)
    ReadOnly Property PlaybackRepeat() As Boolean

    Sub SetPlaybackInterval(value As Range)
    ReadOnly Property PlaybackInterval() As Range

  End Interface

  ''' <summary>
  ''' Lets a tool receive a loader and read the reader it exposes.
  ''' </summary>
  Public Interface IThermoLoaderTool

    Sub SetThermoLoader(value As IThermoLoader)
    ReadOnly Property ThermoLoader() As INTERFACEs.IThermoLoader

    ReadOnly Property ThermoReader() As INTERFACEs.IThermoReader
  End Interface

End Namespace
