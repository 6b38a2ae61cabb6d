' Front end to an IThermoReader that opens a file by name or through an open-file dialog. It
' reports load start, load end and seeks through its own events, and holds playback running,
' repeat and interval settings. Each setting has a Set* method and a read-only property, and
' INotifyPropertyChanged lets bound controls observe changes. Dialog methods come in Show/Close
' pairs that take an IWin32Window owner.
Imports System.ComponentModel
Imports DALDATOR.Core.EventArgs
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Structures

Namespace INTERFACEs

    Public Interface IThermoLoader
        Inherits INotifyPropertyChanged

        ''' <summary>
        ''' _LoadBegin and _LoadEnd use the same argument types as IThermoReader's events of the
        ''' same names, and _ReaderSeeked uses the ThermoReaderEventArgs of the reader's _Seeked.
        ''' </summary>
        Event _LoadBegin(ByVal sender As Object, ByVal e As System.EventArgs)
        Event _ReaderSeeked(ByVal sender As Object, ByVal e As ThermoReaderEventArgs)
        Event _LoadEnd(ByVal sender As Object, ByVal e As FileOpenEventArgs)
        Event _PlaybackRunningChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        Function CreateThermoReaderControl() As IThermoReaderControl

        Function LoadFromFile(ByVal vFullFilename As String) As Boolean
        Function ShowOpenFileDialog() As System.IO.FileInfo

        Function Parse( _
            ByVal vDataName As ThermoStreamDataname _
        ) As Object

        ReadOnly Property ThermoReader() As IThermoReader

        Sub ShowToolThermoStreamReaderProgressDialog(ByVal owner As System.Windows.Forms.IWin32Window)
        Sub CloseToolThermoStreamReaderProgressDialog()

        Sub ShowToolThermoStreamLoaderUserControlPanelDialog(ByVal owner As System.Windows.Forms.IWin32Window)
        Sub CloseToolThermoStreamLoaderUserControlPanelDialog()

        Sub ShowToolThermoStreamReaderPropertiesDialog(ByVal owner As System.Windows.Forms.IWin32Window)
        Sub CloseToolThermoStreamReaderPropertiesDialog()

        Property Parent() As Object

        Sub SetFullFilename(ByVal value As String)
        ReadOnly Property FullFilename() As String

        Sub SetPlaybackRunning(ByVal value As Boolean)
        ReadOnly Property PlaybackRunning() As Boolean

        Sub SetPlaybackRepeat(ByVal value As Boolean)
        ReadOnly Property PlaybackRepeat() As Boolean

        Sub SetPlaybackInterval(ByVal value As Range)
        ReadOnly Property PlaybackInterval() As Range

    End Interface

End Namespace
