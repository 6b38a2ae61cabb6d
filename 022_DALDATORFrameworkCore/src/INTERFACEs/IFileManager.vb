' Declares a file manager for new, open, save, close, print, preview and clipboard copy. It also
' declares _LUFAddingFile and _LUFRemovingFile events. The file methods return FileRequestResult,
' and most accept an optional IWin32Window owner. The new, close and open methods take checkDirty,
' which defaults to True. The new, close, load, save and both LUF events pass FileCancelEventArgs,
' print begin and end have their own args types, and _AsyncError carries FileErrorEventArgs.
Option Explicit On
Option Infer On

Imports System.Drawing.Printing
Imports System.Windows.Forms

Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.EventArgs
Imports DALDATOR.Framework.Core.BaseClasses
Imports DALDATOR.Framework.Core.Classes

Namespace INTERFACEs
Public Interface IFileManager
    Inherits IDisposableEx, ILanguageProperty


#Region "Events"

    Event _AsyncError(sender As Object,e As FileErrorEventArgs)                          'GUI

    ''' <summary>
    ''' Each delegate is declared inside the interface next to its event. Each has its own named
    ''' type even where the signatures are identical.
    ''' </summary>
    Function NewFile(Optional owner As IWin32Window = Nothing, Optional checkDirty As Boolean = True) As FileRequestResult
    Delegate Sub _FileNewEventHandler(sender As Object, ByVal e As FileCancelEventArgs)
    Event _FileNew As _FileNewEventHandler

    Delegate Sub _FileCloseEventHandler(sender As Object, ByVal e As FileCancelEventArgs)

    Function CloseFile(Optional owner As IWin32Window = Nothing, Optional checkDirty As Boolean = True) As FileRequestResult
    Event _FileClose As _FileCloseEventHandler

    Function OpenFile(ByVal fullFilename As String, Optional checkDirty As Boolean = True) As FileRequestResult
    Function OpenFile(Optional owner As IWin32Window = Nothing, Optional checkDirty As Boolean = True) As FileRequestResult
    ''' <summary>
    ''' filterIndex is a UInteger and is required here, whereas the SaveFileAs filter overload
    ''' defaults it to 0.
    ''' </summary>
    Function OpenFile(filter as String, filterIndex As UInteger, Optional owner As IWin32Window = Nothing, Optional checkDirty As Boolean = True) As FileRequestResult

    ''' <summary>
    ''' The Async variants take no owner window. _AsyncError is the error event declared for this
    ''' interface.
    ''' </summary>
    Function OpenFileAsync(ByVal fullFilename As String, Optional checkDirty As Boolean = True) As FileRequestResult
    Function OpenFileAsync(Optional checkDirty As Boolean = True) As FileRequestResult
    Delegate Sub _FileLoadEventHandler(sender As Object, ByVal e As FileCancelEventArgs)
    Event _FileLoad As _FileLoadEventHandler

    Delegate Sub _LUFAddingFileEventHandler(sender As Object, ByVal e As FileCancelEventArgs)
    Delegate Sub _LUFRemovingFileEventHandler(sender As Object, ByVal e As FileCancelEventArgs)
    Event _LUFAddingFile As _LUFAddingFileEventHandler
    Event _LUFRemovingFile As _LUFRemovingFileEventHandler

    Function SaveFile(ByVal fullFilename As String) As FileRequestResult
    Function SaveFile(Optional owner As IWin32Window = Nothing) As FileRequestResult
    Function SaveFileAs(ByVal defaultSaveShortFilename As String, Optional owner As IWin32Window = Nothing) As FileRequestResult
    Function SaveFileAs(ByVal defaultSaveShortFilename As String, ByVal filter As String, Optional ByVal filterIndex As UInteger = 0, Optional owner As IWin32Window = Nothing) As FileRequestResult
    Function SaveFileAs(Optional owner As IWin32Window = Nothing) As FileRequestResult
    Delegate Sub _FileSaveEventHandler(sender As Object, ByVal e As FileCancelEventArgs)
    Event _FileSave As _FileSaveEventHandler

    ''' <summary>
    ''' PrintFile, FastPrint, PreviewFile and CopyClip return Boolean instead of FileRequestResult
    ''' and take no owner.
    ''' </summary>
    Function PrintFile() As Boolean
    Function FastPrint() As Boolean

    Function PreviewFile() As Boolean
    Function CopyClip() As Boolean

    ''' <summary>
    ''' Declared next to PrintImageArray, a Bitmap array exposed as a read-only property.
    ''' </summary>
    Sub ReleasePrintImageArray()

    ReadOnly Property FilePreviewed As Boolean
    ReadOnly Property PrintImageArray As Bitmap()
    ReadOnly Property PrintJobAvialable As Boolean
    Delegate Sub _FilePrintBeginEventHandler(sender As Object, ByVal e As FilePrintBeginEventArgs)
    Event _FilePrintBegin As _FilePrintBeginEventHandler
    Delegate Sub _FilePrintEndEventHandler(sender As Object, ByVal e As FilePrintEndEventArgs)
    Event _FilePrintEnd As _FilePrintEndEventHandler
    Delegate Sub _FilePreviewClosedEventHandler(sender As Object, ByVal e As System.EventArgs)
    Event _FilePreviewClosed As _FilePreviewClosedEventHandler
    Delegate Sub _FileCopyClipEventHandler(sender As Object, ByVal e As FileCopyClipEventArgs)
    Event _FileCopyClip As _FileCopyClipEventHandler

#End Region 'Events

    ReadOnly Property FileManagerData As FileManagerData

    ReadOnly Property RaisingEvent As Boolean

End Interface
End Namespace
