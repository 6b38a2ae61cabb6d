Imports System
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Drawing.Printing
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Classes
Imports System.Threading.Thread
Imports DALDATOR.Core.EventArgs

Namespace INTERFACEs

    ''' <summary>
    ''' Manages the lifecycle of the current document: new, open, save, close, print and preview,
    ''' plus history events. Every owner parameter is Optional and defaults to Nothing. Every
    ''' checkDirty defaults to True, so a bare call checks for changes before the current file is
    ''' replaced.
    ''' </summary>
    Public Interface IFileManager
        Inherits IDisposableEx, ILanguageProperty

#Region "File new - creates a new unsaved temporary file"

        'File new - creates a new unsaved temporary file using the default path
        Function NewFile(Optional ByVal owner As IWin32Window = Nothing, Optional ByVal checkDirty As Boolean = True) As FileRequestResult
        ''' <summary>
        ''' _FileNew, _FileClose, _FileLoad, _FileSave and both history events all use
        ''' FileCancelEventArgs.
        ''' </summary>
        Event _FileNew(ByVal sender As Object, ByVal e As FileCancelEventArgs)

        'File Close - asks if the program should save it before closing
        Function CloseFile(Optional ByVal owner As IWin32Window = Nothing, Optional ByVal checkDirty As Boolean = True) As FileRequestResult
        Event _FileClose(ByVal sender As Object, ByVal e As FileCancelEventArgs)

#End Region

#Region "File open - checks to see if the filename was supplied in fullFilename"

        'File open accepting an item from either the history list or the most recently used file
        'or using the common dialog IF checkChangesInFile is TRUE then before opening the file
        'it will check the change status of the existing file and ask the user if they wish to continue
        Function OpenFile(ByVal fullFilename As String, Optional ByVal checkDirty As Boolean = True) As FileRequestResult
        'File open using the common dialog IF checkChangesInFile is TRUE then before opening the file
        'it will check the change status of the existing file and ask the user if they wish to continue
        Function OpenFile(Optional ByVal owner As IWin32Window = Nothing, Optional ByVal checkDirty As Boolean = True) As FileRequestResult
        'File open using the common dialog IF checkChangesInFile is TRUE then before opening the file
        'it will check the change status of the existing file and ask the user if they wish to continue
        Function OpenFile(ByVal filter As String, ByVal filterIndex As UInt32, Optional ByVal owner As IWin32Window = Nothing, Optional ByVal checkDirty As Boolean = True) As FileRequestResult
        'Asynchronous version of File open
        'Once opening is done the FileLoad event will be raised
        Function OpenFileAsync(ByVal fullFilename As String, Optional ByVal checkDirty As Boolean = True) As FileRequestResult
        'Asynchronous version of File open with the common dialog 'IF checkChangesInFile is TRUE then before opening the file
        'it will check the change status of the existing file and ask the user if they wish to continue
        Function OpenFileAsync(Optional ByVal checkDirty As Boolean = True) As FileRequestResult
        'Once opening is done the FileLoad event will be raised
        Event _FileLoad(ByVal sender As Object, ByVal e As FileCancelEventArgs)

        'The LUFAddingFile event is raised when a new file is added to the
        'Least Recently Used (LUF) portion of the history
        Event _LUFAddingFile(ByVal sender As Object, ByVal e As FileCancelEventArgs)
        'The LUFRemovingFile event is raised when the last file is pushed onto
        'the overflow storage
        Event _LUFRemovingFile(ByVal sender As Object, ByVal e As FileCancelEventArgs)

#End Region

#Region "File save - checks to see if the filename was supplied in fullFilename"

        'File save
        Function SaveFile(ByVal fullFilename As String) As FileRequestResult
        ''' <summary>
        ''' SaveFile(Nothing) and OpenFile(Nothing) are ambiguous in Visual Basic, because Nothing
        ''' converts to both String and IWin32Window. Name the argument, as owner:=Nothing, or pass
        ''' a typed variable.
        ''' </summary>
        Function SaveFile(Optional ByVal owner As IWin32Window = Nothing) As FileRequestResult

        'File save as
        Function SaveFileAs(ByVal defaultSaveShortFilename As String, Optional ByVal owner As IWin32Window = Nothing) As FileRequestResult
        ''' <summary>
        ''' filterIndex is a UInt32 defaulting to 0UI, while FileDialog.FilterIndex in Windows Forms
        ''' is an Integer that counts from 1.
        ''' </summary>
        Function SaveFileAs(ByVal defaultSaveShortFilename As String, ByVal filter As String, Optional ByVal filterIndex As UInt32 = 0UI, Optional ByVal owner As IWin32Window = Nothing) As FileRequestResult
        ''' <summary>
        ''' Called with no arguments, SaveFileAs binds here and SaveFile binds to the owner-only
        ''' overload above.
        ''' </summary>
        Function SaveFileAs(Optional ByVal owner As IWin32Window = Nothing) As FileRequestResult
        Event _FileSave(ByVal sender As Object, ByVal e As FileCancelEventArgs)

#End Region

#Region "Print"

        'Print the file using this FileManager's default printer
        'Printing will proceed as follows:
        'PrintBehavior.PrintDocument = True - PrintFile()
        '-    PrintBehavior.PrintPreview = True - FilePreview
        '-        PrintBehavior.ComPrintDialog = True  - ComDialogPrint 
        '-            FilePrint
        'PrintBehavior.PrintDocument = True - PrintFile()
        '-    PrintBehavior.PrintPreview = True - FilePreview
        '-        PrintBehavior.ComPrintDialog = False - FilePrint
        'PrintBehavior.PrintDocument = False - FastPrint()
        Function PrintFile() As Boolean

        'FastPrint print the file to the default printer of this filemanager without checking or prompting
        Function FastPrint() As Boolean

        'Preview the file using Custom Print Preview if UseCustomPrintPreview is enabled
        'else will invoke the Win32 print preview dialog
        Function PreviewFile() As Boolean

        ''' <summary>
        ''' Reports only success or failure. _FileCopyClip is raised when copy is chosen in a
        ''' preview dialog.
        ''' </summary>
        Function CopyClip() As Boolean

        ''' <summary>
        ''' PrintImageArray hands out Bitmap objects, which hold GDI+ resources until disposed. This
        ''' is the matching release call for that array.
        ''' </summary>
        Sub ReleasePrintImageArray()

        ReadOnly Property FilePreviewed() As Boolean

        ReadOnly Property PrintImageArray() As Bitmap()

        ''' <summary>
        ''' FilePreviewed and PrintJobAvialable are read-only; no member of this contract sets them.
        ''' </summary>
        ReadOnly Property PrintJobAvialable() As Boolean

        'FilePrintBegin - called by the FilePrint event handlers before starting to print
        'this can be used to verify the kind of printer or configure the printer
        Event _FilePrintBegin(ByVal sender As Object, ByVal e As FilePrintBeginEventArgs)
        'FilePrintEnd - called by the FilePrint event handlers after completing printing a document
        Event _FilePrintEnd(ByVal sender As Object, ByVal e As FilePrintEndEventArgs)
        'FilePreviewClosed - called when the Preview window has been closed
        Event _FilePreviewClosed(ByVal sender As Object, ByVal e As System.EventArgs)

        'Copy Clip event is fired when the user selects the copy option from the Windows or Custom Print Preview Dialog
        Event _FileCopyClip(ByVal sender As Object, ByVal e As FileCopyClipEventArgs)

#End Region

#Region "Errors"

        ''' <summary>
        ''' Separate from IErrorEvents._EError and carries FileErrorEventArgs. The asynchronous open
        ''' calls report completion through _FileLoad rather than through their return value.
        ''' </summary>
        Event _AsyncError(ByVal sender As Object, ByVal e As FileErrorEventArgs)

#End Region

#Region "FileManagerData enthällt die Daten für den Filemanager."

        ''' <summary>
        ''' Settings live in a FileManagerData object from Core.Classes, not in members of this
        ''' contract.
        ''' </summary>
        ReadOnly Property FileManagerData() As FileManagerData

        ''' <summary>
        ''' Read-only flag. Nothing in this contract sets it.
        ''' </summary>
        ReadOnly Property RaisingEvent() As Boolean

#End Region

    End Interface

End Namespace
