' Coordinates the document commands of a desktop application: new, open, save, close, print,
' preview and clipboard copy. It never reads or writes file contents itself. Each command shows
' the standard dialog it needs and then raises an event, so the host does the real work and can
' cancel. A FileManagerData object holds the current file name, the dirty flag, the dialog
' settings and the last-used list; a successful load or save writes the name back into it, and a
' failed open may drop the name from that list. Printing runs through one PrintDocument whose
' BeginPrint event asks the host for one bitmap per page, and shared overloads reuse a single
' lazily created instance for callers that only have images.
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.EventArgs
Imports DALDATOR.Framework.Core.INTERFACEs

Namespace Classes

    ''' <summary>
    ''' The debugger display shows ToString, which is FileManagerData's text, or an empty string
    ''' once disposed.
    ''' </summary>
    <System.Diagnostics.DebuggerDisplay("{ToString}")>
    Public Class FileManager
        Implements IFileManager


#Region "class members"

        ''' <summary>
        ''' Shared state for every command: current file name, dirty flag, dialog settings and
        ''' last-used files. The constructor also attaches a handler for its last-used-file adding
        ''' event.
        ''' </summary>
        Friend WithEvents _FileManagerData As FileManagerData
        ''' <summary>
        ''' True only while one of the onXMethod wrappers is raising an event. Each wrapper sets it
        ''' before raising and clears it in a Finally block, so it is reset even when a handler
        ''' throws; RaisingEvent exposes it.
        ''' </summary>
        Friend _raisingEvent As Boolean
        Private _IsDisposed As Boolean


#End Region

#Region "constructors"

        ''' <summary>
        ''' The parameterless form creates its own empty data object.
        ''' </summary>
        Public Sub New()

            Me.New(New FileManagerData())

        End Sub

        ''' <summary>
        ''' Order matters: the data object is stored and hooked first. Then the print objects are
        ''' created, and assigning those WithEvents fields attaches the print handlers. Last,
        ''' PerformLanguageChanged fills the message strings used by dialogs and exceptions; with no
        ''' language set yet, the English defaults are used.
        ''' </summary>
        Public Sub New(fileManagerData As FileManagerData)

            _FileManagerData = fileManagerData
            ' Routes the data object's request to add a file to the last-used list through
            ' _LUFAddingFile. The answer is Not e.Cancel, so subscribers can refuse the entry.
            AddHandler Me._FileManagerData._AddingFileToLastUsedFiles, AddressOf onLUFAddingFileMethod

            ctrPrintFile()
            Me.PerformLanguageChanged()

        End Sub

#End Region

#Region "IDisposable Support"

        Public ReadOnly Property IsDisposed As Boolean Implements IDisposableEx.IsDisposed
            <System.Diagnostics.DebuggerNonUserCode()>
            Get
                Return _IsDisposed
            End Get
        End Property

        ''' <summary>
        ''' Disposes the three print objects only on the explicit path, ignoring any exception each
        ''' Dispose throws, then clears the fields. _IsDisposed is set on every call, including a
        ''' call with disposing False. Afterwards PreviewFile throws ExNullParamException because
        ''' its fields are Nothing.
        ''' </summary>
        Protected Overridable Sub Dispose(disposing As Boolean)

            If Not _IsDisposed Then
                If disposing Then
                    If _PrintDocument IsNot Nothing Then
                        Try
                            _PrintDocument.Dispose()
                        Catch ex As Exception
                        End Try
                    End If
                    If _PrintPreviewDialog IsNot Nothing Then
                        Try
                            _PrintPreviewDialog.Dispose()
                        Catch ex As Exception
                        End Try
                    End If
                    If _PrintDialog IsNot Nothing Then
                        Try
                            _PrintDialog.Dispose()
                        Catch ex As Exception
                        End Try
                    End If
                    _PrintDialog = Nothing
                    _PrintDocument = Nothing
                    _PrintPreviewDialog = Nothing
                End If
            End If
            _IsDisposed = True

        End Sub

        ''' <summary>
        ''' Releases managed resources, then skips finalization.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            Me.Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region

#Region "FileManagerData"

        <System.Diagnostics.DebuggerNonUserCode()>
        Public ReadOnly Property FileManagerData() As FileManagerData Implements IFileManager.FileManagerData
            Get
                Return _FileManagerData
            End Get
        End Property

#End Region

#Region "RaisingEvent"

        <System.Diagnostics.DebuggerNonUserCode()>
        Public ReadOnly Property RaisingEvent() As Boolean Implements IFileManager.RaisingEvent
            Get
                Return _raisingEvent
            End Get
        End Property

#End Region

#Region "ToString"

        ''' <summary>
        ''' Returns a String that represents the current Object.
        ''' </summary>
        ''' <returns>A String that represents the current Object.</returns>
        Public Overrides Function ToString() As String
            ' Returning an empty string avoids touching the data after disposal; the debugger
            ' display shows this too.
            If (Me.IsDisposed) Then Return ""
            Return Me.FileManagerData.ToString
        End Function

#End Region

#Region "PrintFile"

        Private WithEvents _PrintDialog As PrintDialog
        Private WithEvents _PrintDocument As Printing.PrintDocument
        Private WithEvents _PrintPreviewDialog As PrintPreviewDialog

        ''' <summary>
        ''' One PrintDialog and one PrintDocument live as long as the object; PreviewFile replaces
        ''' its dialog on each call.
        ''' </summary>
        Private Sub ctrPrintFile()

            _PrintDialog = New PrintDialog
            _PrintDocument = New Printing.PrintDocument
            _PrintPreviewDialog = New PrintPreviewDialog()

        End Sub

        ''' <summary>
        ''' Asks the host for a bitmap through _FileCopyClip. Returns False and leaves the clipboard
        ''' unchanged when no image or an empty one comes back; otherwise puts the image on the
        ''' clipboard and returns True.
        ''' </summary>
        Public Function CopyClip() As Boolean Implements IFileManager.CopyClip

            Dim bmp As Bitmap = onFileCopyClipMethod(New FileCopyClipEventArgs)
            If (BitmapEx.IsEmptyOrNull(bmp)) Then Return False

            Clipboard.SetImage(bmp)
            Return True

        End Function

        Public Function PreviewFile() As Boolean Implements IFileManager.PreviewFile

            If (_PrintPreviewDialog Is Nothing) Then Throw New ExNullParamException("PrintPreviewDialog")
            If (_PrintDocument Is Nothing) Then Throw New ExNullParamException("PrintDocument")

            Try
                ' The preview dialog is disposed and rebuilt on each call, so every preview opens
                ' a fresh window. A failure while disposing is ignored, and the Finally still
                ' creates the new dialog.
                _PrintPreviewDialog.Dispose()
            Catch ex As Exception
            Finally
                _PrintPreviewDialog = New PrintPreviewDialog()
            End Try

            ' The dialog is placed at the top-left corner at 800 by 550 and bound to the shared
            ' PrintDocument. Rendering the preview therefore runs the same BeginPrint, PrintPage
            ' and EndPrint handlers as a real print.
            With _PrintPreviewDialog
                .Document = _PrintDocument
                .Height = 550
                .Width = 800
                .Left = 0
                .Top = 0
                ' _printPreviewed is True only while the modal preview is open. BeginPrint passes
                ' it to the host and FilePreviewed exposes it; the Finally clears it even if the
                ' dialog throws.
                Try
                    _printPreviewed = True
                    .ShowDialog()
                Finally
                    _printPreviewed = False
                End Try
            End With

            ' Raised after the modal dialog returns, however it was closed; the method then
            ' returns True.
            Me.onPreviewFileClosedMethod(System.EventArgs.Empty)

            Return True

        End Function

        ''' <summary>
        ''' True only during FastPrint, so the BeginPrint arguments can tell the host that no dialog
        ''' was shown.
        ''' </summary>
        Private _printFast As Boolean = False
        Private _printPreviewed As Boolean
        Public ReadOnly Property FilePreviewed As Boolean Implements IFileManager.FilePreviewed
            Get
                Return _printPreviewed
            End Get
        End Property

        ''' <summary>
        ''' Prints without showing the print dialog; the flag is cleared in Finally even if printing
        ''' throws.
        ''' </summary>
        Public Function FastPrint() As Boolean Implements IFileManager.FastPrint
            Try
                _printFast = True
                Return printcore(True)
            Finally
                _printFast = False
            End Try
        End Function

        ''' <summary>
        ''' Shows the print dialog first and returns False if the user does not confirm.
        ''' </summary>
        Public Function PrintFile() As Boolean Implements IFileManager.PrintFile
            Return printcore(False)
        End Function

        ''' <summary>
        ''' The first attempt uses the extended print dialog. If anything in that attempt throws,
        ''' the whole attempt is repeated with the older dialog, including showing the dialog and
        ''' calling Print. An exception from the second attempt reaches the caller.
        ''' </summary>
        Private Function printcore(quickPrint As Boolean) As Boolean
            Try
                Return printcore(quickPrint, True)
            Catch ex As Exception
                Return printcore(quickPrint, False)
            End Try
        End Function

        ''' <summary>
        ''' Allows only whole-document printing to a local printer, names the print job after the
        ''' current file and binds the shared PrintDocument. With quickPrint the dialog is skipped
        ''' and the current settings are used. Print then raises the document's BeginPrint,
        ''' PrintPage and EndPrint handlers below, which fetch and draw the images.
        ''' </summary>
        Private Function printcore(quickPrint As Boolean, useEXDialog As Boolean) As Boolean

            Me._PrintDialog.UseEXDialog = useEXDialog
            Me._PrintDocument.DocumentName = _FileManagerData.FullFileName
            Me._PrintDialog.AllowPrintToFile = False
            Me._PrintDialog.AllowSelection = False
            Me._PrintDialog.AllowSomePages = False
            Me._PrintDialog.AllowCurrentPage = False
            Me._PrintDialog.PrintToFile = False
            Me._PrintDialog.ShowNetwork = False
            Me._PrintDialog.Document = Me._PrintDocument
            If quickPrint Then

            Else
                If _PrintDialog.ShowDialog <> Windows.Forms.DialogResult.OK Then
                    Return False
                End If
            End If
            Me._PrintDocument.Print()

            Return True

        End Function

        ''' <summary>
        ''' Deletes each page bitmap through BitmapEx.Delete and drops the array. Does nothing when
        ''' there is no array, so repeated calls are harmless.
        ''' </summary>
        Public Sub ReleasePrintImageArray() Implements IFileManager.ReleasePrintImageArray
            If (_printImageArray Is Nothing) Then Return
            For index As Integer = 0 To _printImageArray.Length - 1
                BitmapEx.Delete(_printImageArray(index))
            Next
            _printImageArray = Nothing
        End Sub

        ''' <summary>
        ''' Returns the live array held by this object, so a later ReleasePrintImageArray changes
        ''' what callers see.
        ''' </summary>
        Public ReadOnly Property PrintImageArray As Bitmap() Implements IFileManager.PrintImageArray
            Get
                Return _printImageArray
            End Get
        End Property

        ''' <summary>
        ''' True when BeginPrint received at least one page image that has not been released yet.
        ''' </summary>
        Public ReadOnly Property PrintJobAvialable As Boolean Implements IFileManager.PrintJobAvialable
            Get
                Return Me.PrintImageArray IsNot Nothing AndAlso Me.PrintImageArray.Length > 0
            End Get
        End Property

        ''' <summary>
        ''' Page images for the current job. BeginPrint sets them and PrintPage reads them page by
        ''' page; they stay here after printing until ReleasePrintImageArray is called.
        ''' </summary>
        Private _printImageArray As Bitmap()
        ''' <summary>
        ''' Count of pages already drawn, reset to zero at each BeginPrint.
        ''' </summary>
        Private _printPageCounter As Integer

        ''' <summary>
        ''' Runs at the start of every print or preview render. It resets the page counter and asks
        ''' the host for the page images, passing the dialog, the document and the fast-print and
        ''' preview flags. With no images it cancels the job and shows a warning, unless the host
        ''' itself set Cancel. It also closes an open preview so no empty window stays on screen.
        ''' </summary>
        Private Sub _PrintDocumentObj_BeginPrint(sender As Object, e As Drawing.Printing.PrintEventArgs) Handles _PrintDocument.BeginPrint

            _printPageCounter = 0
            Dim args As New FilePrintBeginEventArgs(_PrintDialog, _PrintDocument, _printFast, _printPreviewed, e.PrintAction)
            _printImageArray = onFilePrintBeginMethod(args)
            If (_printImageArray Is Nothing OrElse _printImageArray.Length <= 0) Then
                If Not args.Cancel Then
                    MsgBox("no image to print found", MsgBoxStyle.Exclamation)
                End If
                e.Cancel = True
                If Me.FilePreviewed Then _PrintPreviewDialog.Close()
            End If

        End Sub

        Private Sub _PrintDocumentObj_QueryPageSettings(sender As Object, e As Drawing.Printing.QueryPageSettingsEventArgs) Handles _PrintDocument.QueryPageSettings

        End Sub

        ''' <summary>
        ''' Draws one image per page at the top-left of the margin area, using the image's own Width
        ''' and Height without scaling. With three images, page one uses index 0 and sets
        ''' HasMorePages since 1 &lt; 3. Page three uses index 2 and stops since 3 &lt; 3 is false.
        ''' A Nothing entry gives a blank page but still counts.
        ''' </summary>
        Private Sub _PrintDocumentObj_PrintPage(sender As Object, e As System.Drawing.Printing.PrintPageEventArgs) Handles _PrintDocument.PrintPage

            Dim targetImage As Bitmap
            Me._printPageCounter += 1
            targetImage = Me._printImageArray(Me._printPageCounter - 1)
            If targetImage IsNot Nothing Then
                e.Graphics.DrawImage(targetImage, e.MarginBounds.Location.X, e.MarginBounds.Location.Y, targetImage.Width, targetImage.Height)
            End If
            targetImage = Nothing

            e.HasMorePages = _printPageCounter < _printImageArray.Length

        End Sub

        ''' <summary>
        ''' Lets the host react after the job. The FilePrintEndEventArgs carries this manager, so a
        ''' handler can release its images.
        ''' </summary>
        Private Sub _PrintDocumentObj_EndPrint(sender As Object, e As System.Drawing.Printing.PrintEventArgs) Handles _PrintDocument.EndPrint
            Try
                Me.OnFilePrintEndMethod(New FilePrintEndEventArgs(Me))
            Finally
            End Try
        End Sub

        ''' <summary>
        ''' Every event below is raised through a wrapper of this shape: set _raisingEvent, call the
        ''' overridable OnX method, clear the flag in Finally. Overriding OnX changes the behaviour
        ''' of every command that uses that event.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub onPreviewFileClosedMethod(e As System.EventArgs)
            _raisingEvent = True
            Try
                Me.OnPreviewFileClosed(e)
            Finally
                _raisingEvent = False
            End Try
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overridable Sub OnPreviewFileClosed(e As System.EventArgs)
            RaiseEvent _FilePreviewClosed(Me, e)
        End Sub

        Public Event _FilePreviewClosed As IFileManager._FilePreviewClosedEventHandler Implements IFileManager._FilePreviewClosed

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function onFileCopyClipMethod(e As FileCopyClipEventArgs) As Bitmap
            _raisingEvent = True
            Try
                Return Me.OnFileCopyClip(e)
            Finally
                _raisingEvent = False
            End Try
        End Function

        ''' <summary>
        ''' Handlers supply the bitmap by setting e.Image; whatever it holds after all handlers have
        ''' run is returned.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overridable Function OnFileCopyClip(e As FileCopyClipEventArgs) As Bitmap
            RaiseEvent _FileCopyClip(Me, e)
            Return e.Image
        End Function

        Public Event _FileCopyClip As IFileManager._FileCopyClipEventHandler Implements IFileManager._FileCopyClip

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function onFilePrintBeginMethod(e As FilePrintBeginEventArgs) As Bitmap()
            _raisingEvent = True
            Try
                Return Me.OnFilePrintBegin(e)
            Finally
                _raisingEvent = False
            End Try
        End Function

        ''' <summary>
        ''' Returns the array a handler placed in e.PrintImageArray; Nothing tells BeginPrint there
        ''' is nothing to print.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overridable Function OnFilePrintBegin(e As FilePrintBeginEventArgs) As Bitmap()
            RaiseEvent _FilePrintBegin(Me, e)
            If (e Is Nothing) Then Return Nothing
            Return e.PrintImageArray
        End Function

        Public Event _FilePrintBegin As IFileManager._FilePrintBeginEventHandler Implements IFileManager._FilePrintBegin

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub OnFilePrintEndMethod(e As FilePrintEndEventArgs)
            Try
                _raisingEvent = True
                OnFilePrintEnd(e)
            Finally
                _raisingEvent = False
            End Try
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overridable Sub OnFilePrintEnd(e As FilePrintEndEventArgs)
            RaiseEvent _FilePrintEnd(Me, e)
        End Sub

        Public Event _FilePrintEnd As IFileManager._FilePrintEndEventHandler Implements IFileManager._FilePrintEnd

#End Region

#Region "SaveFile"

        ''' <summary>
        ''' Saves under the given name without any dialog; on success filecore stores that name as
        ''' the current file. An empty name is rejected here rather than falling back to Save As.
        ''' </summary>
        Public Function SaveFile(fullFilename As String) As DALDATOR.Framework.Core.Enums.FileRequestResult Implements IFileManager.SaveFile

            If (Me.FileManagerData Is Nothing) Then Throw New ExNullParamException("FileManagerData")
            If String.IsNullOrEmpty(fullFilename) Then Throw New ExNullParamException("fullFilename")

            Return saveFilecore(SaveFileType.Save, fullFilename)

        End Function

        ''' <summary>
        ''' Saves under the current file name. When there is none, saveFilecore switches to Save As,
        ''' and the dialog uses the owner set here.
        ''' </summary>
        Public Function SaveFile(Optional ByVal owner As Windows.Forms.IWin32Window = Nothing) As DALDATOR.Framework.Core.Enums.FileRequestResult Implements IFileManager.SaveFile

            If Me.FileManagerData Is Nothing Then Throw New ExNullParamException("FileManagerData")
            With Me.FileManagerData.SaveDialogData

                .SetOwner(owner)

            End With

            Return saveFilecore(SaveFileType.Save, Me.FileManagerData.FullFileName)

        End Function

        ''' <summary>
        ''' The default name and owner are written onto SaveDialogData, which showFileDialog reads
        ''' when it builds the dialog this call opens.
        ''' </summary>
        Public Function SaveFileAs(defaultSaveShortFilename As String, Optional ByVal owner As Windows.Forms.IWin32Window = Nothing) As DALDATOR.Framework.Core.Enums.FileRequestResult Implements IFileManager.SaveFileAs

            If Me.FileManagerData Is Nothing Then Throw New ExNullParamException("FileManagerData")
            With Me.FileManagerData.SaveDialogData

                .SetDefaultSaveFilename(defaultSaveShortFilename)
                .SetOwner(owner)

            End With

            Return saveFilecore(SaveFileType.SaveAs, "")

        End Function

        ''' <summary>
        ''' filterIndex goes through SaveDialogData to FileDialog.FilterIndex, which counts filters
        ''' from one.
        ''' </summary>
        Public Function SaveFileAs(defaultSaveShortFilename As String, filter As String, Optional filterIndex As UInteger = 0, Optional ByVal owner As Windows.Forms.IWin32Window = Nothing) As DALDATOR.Framework.Core.Enums.FileRequestResult Implements IFileManager.SaveFileAs

            If Me.FileManagerData Is Nothing Then Throw New ExNullParamException("FileManagerData")
            With Me.FileManagerData.SaveDialogData

                .SetDefaultSaveFilename(defaultSaveShortFilename)
                .SetFilter(filter)
                .SetFilterIndex(filterIndex)
                .SetOwner(owner)

            End With

            Return saveFilecore(SaveFileType.SaveAs, "")

        End Function

        Public Function SaveFileAs(Optional ByVal owner As Windows.Forms.IWin32Window = Nothing) As DALDATOR.Framework.Core.Enums.FileRequestResult Implements IFileManager.SaveFileAs

            If Me.FileManagerData Is Nothing Then Throw New ExNullParamException("FileManagerData")
            With Me.FileManagerData.SaveDialogData

                .SetOwner(owner)

            End With

            Return saveFilecore(SaveFileType.SaveAs, "")

        End Function

        ''' <summary>
        ''' Decides between saving directly and asking for a name. For example, a new document with
        ''' no current name saved through SaveFile(owner) arrives as Save with an empty name. It
        ''' becomes SaveAs and opens the dialog, and a cancelled dialog returns UserCanceled without
        ''' raising _FileSave. Otherwise filecore raises _FileSave and records the name.
        ''' </summary>
        Private Function saveFilecore(saveType As SaveFileType, save_fullFilename As String) As DALDATOR.Framework.Core.Enums.FileRequestResult

            Dim result As DALDATOR.Framework.Core.Enums.FileRequestResult
            If (Me.FileManagerData Is Nothing) Then Throw New ExNullParamException("FileManagerData")
            If saveType = SaveFileType.Save AndAlso String.IsNullOrEmpty(Me.FileManagerData.FullFileName) Then
                If String.IsNullOrEmpty(save_fullFilename) Then
                    saveType = SaveFileType.SaveAs
                End If
            End If

            Try
                Select Case saveType
                    Case SaveFileType.Save
                        result = filecore(FilecoreName.SAVE, save_fullFilename)
                    Case SaveFileType.SaveAs
                        ' showFileDialog returns an empty array on cancel, otherwise the chosen
                        ' names; only the first name is used.
                        Dim newFullFilename() As String = showFileDialog(FilecoreName.SAVE)
                        If newFullFilename.Length = 0 Then
                            Return DALDATOR.Framework.Core.Enums.FileRequestResult.UserCanceled
                        End If
                        result = filecore(FilecoreName.SAVE, newFullFilename(0))
                        save_fullFilename = newFullFilename(0)
                End Select
            Finally
            End Try
            Return result

        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function onFileSaveMethod(e As FileCancelEventArgs) As DALDATOR.Framework.Core.Enums.FileRequestResult
            _raisingEvent = True
            Try
                Return Me.OnFileSave(e)
            Finally
                _raisingEvent = False
            End Try
        End Function

        ''' <summary>
        ''' The result is the negated Cancel flag converted to the enum. Whenever Cancel is set,
        ''' filecore replaces that result with UserCanceled.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overridable Function OnFileSave(e As FileCancelEventArgs) As DALDATOR.Framework.Core.Enums.FileRequestResult
            RaiseEvent _FileSave(Me, e)
            Return CType(Not e.Cancel, DALDATOR.Framework.Core.Enums.FileRequestResult)
        End Function

        Public Event _FileSave As IFileManager._FileSaveEventHandler Implements IFileManager._FileSave

#End Region

#Region "OpenFile & OpenFileAsync"

        ''' <summary>
        ''' Opens a known file without a dialog, after the optional dirty check.
        ''' </summary>
        Public Function OpenFile(fullFilename As String, Optional checkDirty As Boolean = True) As DALDATOR.Framework.Core.Enums.FileRequestResult Implements IFileManager.OpenFile

            Return openFilecore(fullFilename, checkDirty, False)

        End Function

        ''' <summary>
        ''' Passing an empty name makes openFilecore show the open dialog with this owner.
        ''' </summary>
        Public Function OpenFile(Optional ByVal owner As Windows.Forms.IWin32Window = Nothing, Optional checkDirty As Boolean = True) As DALDATOR.Framework.Core.Enums.FileRequestResult Implements IFileManager.OpenFile

            With Me.FileManagerData.OpenDialogData

                .SetOwner(owner)
            End With

            Return openFilecore("", checkDirty, False)

        End Function

        Public Function OpenFile(filter As String, filterIndex As UInt32, Optional ByVal owner As Windows.Forms.IWin32Window = Nothing, Optional checkDirty As Boolean = True) As DALDATOR.Framework.Core.Enums.FileRequestResult Implements IFileManager.OpenFile

            With Me.FileManagerData.OpenDialogData

                .SetFilter(filter)
                .SetFilterIndex(filterIndex)
                .SetOwner(owner)

            End With

            Return openFilecore("", checkDirty, False)

        End Function

        ''' <summary>
        ''' The async variants queue the open on the thread pool and return Ok at once. The load
        ''' event is then raised on a pool thread, and failures are reported through
        ''' _FileAsyncError.
        ''' </summary>
        Public Function OpenFileAsync(Optional checkDirty As Boolean = True) As DALDATOR.Framework.Core.Enums.FileRequestResult Implements IFileManager.OpenFileAsync

            Return openFilecore("", checkDirty, True)

        End Function

        Public Function OpenFileAsync(fullFilename As String, Optional checkDirty As Boolean = True) As DALDATOR.Framework.Core.Enums.FileRequestResult Implements IFileManager.OpenFileAsync

            Return openFilecore(fullFilename, checkDirty, True)

        End Function

        ''' <summary>
        ''' First it picks the names, either the given one or those chosen in the dialog. Then it
        ''' checks for unsaved changes, and only then opens. Because the dirty check comes after the
        ''' dialog, a cancelled dialog never prompts about saving. Any result other than Ok from
        ''' that check, including a failed save, is reported as UserCanceled. In the synchronous
        ''' path the method returns from inside the loop, so only the first selected name is opened
        ''' and its result returned. In the async path each name gets its own work item.
        ''' </summary>
        Private Function openFilecore(fullFilename As String, checkDirty As Boolean, async As Boolean) As DALDATOR.Framework.Core.Enums.FileRequestResult

            If Me.FileManagerData Is Nothing Then Throw New ExNullParamException("FileManagerData")

            Dim fullFilenames() As String = New String() {fullFilename}

            If String.IsNullOrEmpty(fullFilename) Then

                fullFilenames = showFileDialog(FilecoreName.OPEN)
                If fullFilenames.Length = 0 Then Return DALDATOR.Framework.Core.Enums.FileRequestResult.UserCanceled

            End If

            If checkDirty AndAlso Me.checkDirty(Me.FileManagerData.OpenDialogData.Owner) <> FileRequestResult.Ok Then Return DALDATOR.Framework.Core.Enums.FileRequestResult.UserCanceled

            For Each currentFilename As String In fullFilenames

                If async Then

                    Threading.ThreadPool.QueueUserWorkItem(AddressOf openFileAsyncThreadMethod, currentFilename)

                Else

                    Return openFilecore(currentFilename)

                End If

            Next

            Return DALDATOR.Framework.Core.Enums.FileRequestResult.Ok

        End Function

        ''' <summary>
        ''' Runs on a pool thread, where no caller can catch an exception. A handler that sets
        ''' Handled on the error event stops the default handling by Basics.HandleException.
        ''' </summary>
        Private Sub openFileAsyncThreadMethod(fullFilename As String)

            Try
                openFilecore(fullFilename)
            Catch ex As Exception
                Dim fileErrorArgs As New FileErrorEventArgs(fullFilename, ex, False)
                If Me.onFileAsyncErrorMethod(fileErrorArgs) Then Return
                Basics.HandleException(Me, ex)
            End Try

        End Sub

        Private Function openFilecore(fullFilename As String) As DALDATOR.Framework.Core.Enums.FileRequestResult

            Return filecore(FilecoreName.OPEN, fullFilename)

        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function onFileLoadMethod(e As FileCancelEventArgs) As DALDATOR.Framework.Core.Enums.FileRequestResult
            _raisingEvent = True
            Try
                Return Me.OnFileLoad(e)
            Finally
                _raisingEvent = False
            End Try
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overridable Function OnFileLoad(e As FileCancelEventArgs) As DALDATOR.Framework.Core.Enums.FileRequestResult
            RaiseEvent _FileLoad(Me, e)
            Return CType(Not e.Cancel, DALDATOR.Framework.Core.Enums.FileRequestResult)
        End Function

        Public Event _FileLoad As IFileManager._FileLoadEventHandler Implements IFileManager._FileLoad

#End Region

#Region "Last Used File"

        ''' <summary>
        ''' The last-used-list wrappers return True when no handler cancelled the change.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function onLUFAddingFileMethod(e As FileCancelEventArgs) As Boolean
            _raisingEvent = True
            Try
                Return Me.OnLUFAddingFile(e)
            Finally
                _raisingEvent = False
            End Try
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overridable Function OnLUFAddingFile(e As FileCancelEventArgs) As Boolean
            RaiseEvent _LUFAddingFile(Me, e)
            Return Not e.Cancel
        End Function

        Public Event _LUFAddingFile As IFileManager._LUFAddingFileEventHandler Implements IFileManager._LUFAddingFile

        ''' <summary>
        ''' filecore calls this when an open fails, so subscribers can keep the name in the
        ''' last-used list.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function onLUFRemovingFileMethod(e As FileCancelEventArgs) As Boolean
            _raisingEvent = True
            Try
                Return Me.OnLUFRemovingFile(e)
            Finally
                _raisingEvent = False
            End Try
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overridable Function OnLUFRemovingFile(e As FileCancelEventArgs) As Boolean
            RaiseEvent _LUFRemovingFile(Me, e)
            Return Not e.Cancel
        End Function

        Public Event _LUFRemovingFile As IFileManager._LUFRemovingFileEventHandler Implements IFileManager._LUFRemovingFile


#End Region

#Region "NewFile"

        ''' <summary>
        ''' Prompts about unsaved changes, lets _FileNew handlers cancel, then clears the current
        ''' file name. Only an explicit UserCanceled stops here, so any other result from the dirty
        ''' prompt lets the command continue.
        ''' </summary>
        Public Function NewFile(Optional ByVal owner As Windows.Forms.IWin32Window = Nothing, Optional checkDirty As Boolean = True) As DALDATOR.Framework.Core.Enums.FileRequestResult Implements IFileManager.NewFile

            If Me.FileManagerData Is Nothing Then Throw New ExNullParamException("FileManagerData")

            If checkDirty AndAlso Me.checkDirty(owner) = FileRequestResult.UserCanceled Then Return DALDATOR.Framework.Core.Enums.FileRequestResult.UserCanceled

            If onFilNewMethod(New FileCancelEventArgs(Me.FileManagerData.FullFileName)) = FileRequestResult.UserCanceled Then Return DALDATOR.Framework.Core.Enums.FileRequestResult.UserCanceled

            Me.FileManagerData.SetFullFileName("")

            Return DALDATOR.Framework.Core.Enums.FileRequestResult.Ok

        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function onFilNewMethod(e As FileCancelEventArgs) As DALDATOR.Framework.Core.Enums.FileRequestResult
            _raisingEvent = True
            Try
                Return Me.OnFileNew(e)
            Finally
                _raisingEvent = False
            End Try
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overridable Function OnFileNew(e As FileCancelEventArgs) As DALDATOR.Framework.Core.Enums.FileRequestResult
            RaiseEvent _FileNew(Me, e)
            Return CType(Not e.Cancel, DALDATOR.Framework.Core.Enums.FileRequestResult)
        End Function

        Public Event _FileNew As IFileManager._FileNewEventHandler Implements IFileManager._FileNew

#End Region

#Region "CloseFile"

        ''' <summary>
        ''' Same sequence as NewFile, raised through _FileClose.
        ''' </summary>
        Public Function CloseFile(Optional ByVal owner As Windows.Forms.IWin32Window = Nothing, Optional checkDirty As Boolean = True) As DALDATOR.Framework.Core.Enums.FileRequestResult Implements IFileManager.CloseFile

            If checkDirty AndAlso Me.checkDirty(owner) = FileRequestResult.UserCanceled Then Return DALDATOR.Framework.Core.Enums.FileRequestResult.UserCanceled

            If onFileCloseMethod(New FileCancelEventArgs(Me.FileManagerData.FullFileName)) = FileRequestResult.UserCanceled Then Return DALDATOR.Framework.Core.Enums.FileRequestResult.UserCanceled

            Me.FileManagerData.SetFullFileName("")

            Return DALDATOR.Framework.Core.Enums.FileRequestResult.Ok

        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function onFileCloseMethod(e As FileCancelEventArgs) As DALDATOR.Framework.Core.Enums.FileRequestResult
            _raisingEvent = True
            Try
                Return Me.OnFileClose(e)
            Catch ex As Exception
                Throw ex
            Finally
                _raisingEvent = False
            End Try
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overridable Function OnFileClose(e As FileCancelEventArgs) As DALDATOR.Framework.Core.Enums.FileRequestResult
            RaiseEvent _FileClose(Me, e)
            Return CType(Not e.Cancel, DALDATOR.Framework.Core.Enums.FileRequestResult)
        End Function

        Public Event _FileClose As IFileManager._FileCloseEventHandler Implements IFileManager._FileClose

#End Region

#Region "private helper"

        ''' <summary>
        ''' Returns Ok at once when nothing is dirty. Otherwise it asks Yes/No/Cancel. Yes saves
        ''' through SaveFile(owner) and returns that result, which may come from a Save As dialog.
        ''' No discards the changes and returns Ok; Cancel returns UserCanceled. The message box
        ''' itself is shown without the owner.
        ''' </summary>
        Private Function checkDirty(Optional ByVal owner As Windows.Forms.IWin32Window = Nothing) As DALDATOR.Framework.Core.Enums.FileRequestResult

            If Not Me.FileManagerData.Dirty Then Return DALDATOR.Framework.Core.Enums.FileRequestResult.Ok

            Select Case MessageBox.Show(_msgSaveChanges, Application.ProductName, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Warning)
                Case DialogResult.Yes
                    Return SaveFile(owner)
                Case DialogResult.No : Return DALDATOR.Framework.Core.Enums.FileRequestResult.Ok
                Case DialogResult.Cancel : Return DALDATOR.Framework.Core.Enums.FileRequestResult.UserCanceled
                Case Else
                    Throw New NotImplementedException("Unknown user action")
            End Select

        End Function

        ''' <summary>
        ''' Builds the dialog from SaveDialogData or OpenDialogData, chosen by the flag bits of
        ''' coreName. Both dialog objects are created and disposed by the Using block, but only one
        ''' is shown. If both bits are set, the open settings win because they are checked last.
        ''' </summary>
        Private Function showFileDialog(coreName As FilecoreName) As String()

            Using saveDialog As New SaveFileDialog, openDialog As New OpenFileDialog

                Dim dialog As FileDialog = Nothing
                Dim dialogData As FileDialogData = Nothing
                Dim currentFileData As FileData = Me.FileManagerData.FileData
                If (coreName And FilecoreName.SAVE) <> 0 Then
                    dialog = saveDialog
                End If
                If (coreName And FilecoreName.OPEN) <> 0 Then
                    dialog = openDialog
                End If
                If (coreName And FilecoreName.SAVE) <> 0 Then
                    dialogData = Me.FileManagerData.SaveDialogData

                End If
                If (coreName And FilecoreName.OPEN) <> 0 Then
                    dialogData = Me.FileManagerData.OpenDialogData

                End If

                ' Falls back to the process's current directory when the stored directory is
                ' missing or does not exist.
                If IO.Directory.Exists(dialogData.InitialDirectory) Then
                    dialog.InitialDirectory = dialogData.InitialDirectory
                Else
                    dialog.InitialDirectory = CurDir()
                End If

                ' Diese Code definiert, welche Files in Open- bzw. Save-Dialogbox
                ' angezeigt werden, sowie den FilterIndex für die Vorauswahl beim öffnen.
                If String.IsNullOrEmpty(dialogData.Filter) Then
                    ' A single all-files entry whose label comes from _msgAllFiles.
                    dialog.Filter = String.Format("{0}|*.*", _msgAllFiles)
                    dialog.FilterIndex = 0
                Else
                    dialog.Filter = dialogData.Filter
                    dialog.FilterIndex = CInt(dialogData.FilterIndex)
                End If
                ' Suggests the current file's name when re-saving an existing file. Otherwise it
                ' uses the configured default short name, or the localized word in _msgFile when
                ' no default is set.
                If (coreName And FilecoreName.SAVE) <> 0 Then
                    If (coreName And FilecoreName.SAVEAS) <> 0 OrElse String.IsNullOrEmpty(currentFileData.FullFileName) Then
                        If String.IsNullOrEmpty(CType(dialogData, SaveFileDialogData).DefaultSaveShortFilename) Then
                            dialog.FileName = _msgFile
                        Else
                            dialog.FileName = CType(dialogData, SaveFileDialogData).DefaultSaveShortFilename
                        End If
                    Else
                        dialog.FileName = System.IO.Path.GetFileName(currentFileData.FullFileName)
                    End If
                End If
                If (coreName And FilecoreName.OPEN) <> 0 Then
                    CType(dialog, OpenFileDialog).Multiselect = CType(dialogData, OpenFileDialogData).Multiselect
                End If

                ' The title stays at the dialog's default when none is configured.
                If String.IsNullOrEmpty(dialogData.Title) Then
                Else
                    dialog.Title = dialogData.Title
                End If

                ' Cancelling either form returns an empty array, which callers treat as
                ' UserCanceled.
                If dialogData.Owner Is Nothing Then
                    If dialog.ShowDialog() <> Windows.Forms.DialogResult.OK Then
                        Return New String() {}
                    End If
                Else
                    If dialog.ShowDialog(dialogData.Owner) <> Windows.Forms.DialogResult.OK Then
                        Return New String() {}
                    End If
                End If

                ' Stores the chosen filter so the next dialog of the same kind preselects it.
                dialogData.FilterIndex = CUInt(dialog.FilterIndex)

                Return dialog.FileNames

            End Using

        End Function

        ''' <summary>
        ''' The central step for open and save. It raises _FileLoad or _FileSave with the name,
        ''' capturing any exception instead of letting it propagate. A set Cancel wins over
        ''' everything and yields UserCanceled. Without an exception, the name becomes the current
        ''' file name. On a failed open, the name is removed from the last-used list unless a
        ''' handler refuses. The error is then rethrown, wrapped with a localized message and the
        ''' file name unless it already has the matching exception type.
        ''' </summary>
        Private Function filecore(coreName As FilecoreName, fullFilename As String) As DALDATOR.Framework.Core.Enums.FileRequestResult

            Dim result As DALDATOR.Framework.Core.Enums.FileRequestResult
            Dim cancelArgs As New FileCancelEventArgs(fullFilename)
            Dim ex As Exception = Nothing
            Try
                If coreName = FilecoreName.SAVE Then result = Me.onFileSaveMethod(cancelArgs)
                If coreName = FilecoreName.OPEN Then result = Me.onFileLoadMethod(cancelArgs)
            Catch ex1 As Exception
                ex = ex1
            End Try

            If cancelArgs.Cancel Then

                result = Enums.FileRequestResult.UserCanceled

            Else

                If ex Is Nothing Then

                    Me.FileManagerData.SetFullFileName(fullFilename)

                Else

                    If coreName = FilecoreName.OPEN Then
                        If Me.FileManagerData.LastUsedFilesData.LastUsedFiles.Contains(fullFilename) Then
                            If Me.onLUFRemovingFileMethod(New FileCancelEventArgs(fullFilename)) Then Me.FileManagerData.RemoveFileFromLastUsedFiles(fullFilename)
                        End If
                    End If

                    If ex IsNot Nothing Then
                        If coreName = FilecoreName.SAVE Then
                            If TypeOf ex Is ExFileSaveException Then Throw ex
                            Throw New ExFileSaveException(String.Format("{0} {1}", _msgFileSaveFailed, fullFilename), ex)
                        ElseIf coreName = FilecoreName.OPEN Then
                            If TypeOf ex Is ExFileOpenException Then Throw ex
                            Throw New ExFileOpenException(String.Format("{0} {1}", _msgFileOpenFailed, fullFilename), ex)
                        End If
                    End If
                    Return result

                End If

            End If

            Return result

        End Function

#End Region

#Region "FileAsyncError"

        <System.Diagnostics.DebuggerNonUserCode()>
        Friend Function onFileAsyncErrorMethod(e As FileErrorEventArgs) As Boolean
            _raisingEvent = True
            Try
                Return Me.OnFileAsyncError(e)
            Finally
                _raisingEvent = False
            End Try
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overridable Function OnFileAsyncError(e As FileErrorEventArgs) As Boolean
            RaiseEvent _FileAsyncError(Me, e)
            Return e.Handled
        End Function

        Private Event _FileAsyncError As IFileManager._AsyncErrorEventHandler Implements IFileManager._AsyncError

#End Region

#Region "shared file printing"

        ''' <summary>
        ''' One manager instance serves every static print and preview call; its WithEvents
        ''' declaration hooks the two Shared handlers below. The static image array and release flag
        ''' are read by those handlers while a call is in progress.
        ''' </summary>
        Private Shared WithEvents _sharedFileManager As IFileManager
        Private Shared _sharedImageArray() As Bitmap
        Private Shared _sharedReleaseImageArrayAtPrintEnd As Boolean
        Public Shared Function PreviewFile(imageArray() As Bitmap) As Boolean
            Return FileManager.PreviewFile(imageArray, True)
        End Function
        Public Shared Function PreviewFile(imageArray() As Bitmap, releaseImageArrayAtPrintEnd As Boolean) As Boolean
            Return sharedFilePrintcore(imageArray, releaseImageArrayAtPrintEnd, "PreviewFile")
        End Function
        Public Shared Function PrintFile(imageArray() As Bitmap) As Boolean
            Return PrintFile(imageArray, True)
        End Function
        Public Shared Function PrintFile(imageArray() As Bitmap, releaseImageArrayAtPrintEnd As Boolean) As Boolean
            Return sharedFilePrintcore(imageArray, releaseImageArrayAtPrintEnd, "PrintFile")
        End Function
        ''' <summary>
        ''' The manager is created on first use, and the images reach it through the BeginPrint
        ''' handler. After a preview with release requested, the manager's images are deleted here;
        ''' after a print, the end-of-print handler does it. The static reference is cleared at the
        ''' end, and an unrecognised task name leaves the result False.
        ''' </summary>
        Private Shared Function sharedFilePrintcore(imageArray() As Bitmap, releaseImageArrayAtPrintEnd As Boolean, taskName As String) As Boolean

            If _sharedFileManager Is Nothing Then _sharedFileManager = New FileManager
            _sharedImageArray = imageArray
            _sharedReleaseImageArrayAtPrintEnd = releaseImageArrayAtPrintEnd
            Select Case taskName
                Case NameOf(FileManager.PrintFile) : sharedFilePrintcore = _sharedFileManager.PrintFile
                Case NameOf(FileManager.PreviewFile) : sharedFilePrintcore = _sharedFileManager.PreviewFile
            End Select
            If _sharedReleaseImageArrayAtPrintEnd AndAlso taskName = NameOf(FileManager.PreviewFile) Then _sharedFileManager.ReleasePrintImageArray()
            _sharedImageArray = Nothing

        End Function
        ''' <summary>
        ''' Hands the images stored by the current static call to the shared manager's BeginPrint.
        ''' </summary>
        Private Shared Sub _FileManager__FilePrintBegin(sender As Object, e As FilePrintBeginEventArgs) Handles _sharedFileManager._FilePrintBegin

            e.SetPrintImageArray(_sharedImageArray)

        End Sub
        Private Shared Sub _FileManager__FilePrintEnd(sender As Object, e As FilePrintEndEventArgs) Handles _sharedFileManager._FilePrintEnd

            ' The one-argument overloads pass True. While the preview is open the images are kept,
            ' and they are released once the preview closes.
            If _sharedReleaseImageArrayAtPrintEnd AndAlso Not _sharedFileManager.FilePreviewed Then
                e.ReleasePrintImageArray()
            End If

        End Sub

#End Region

#Region "ILanguageProperty"

        ''' <summary>
        ''' The language and the localized texts below are filled by the language-changed handler.
        ''' </summary>
        Private _Language As DALDATOR.Framework.Core.INTERFACEs.ILanguage
        Private _msgSaveChanges As String
        Private _msgFileSaveFailed As String
        Private _msgFileOpenFailed As String
        Private _msgFile As String
        Private _msgAllFiles As String
        ''' <summary>
        ''' Sets English defaults and, when a language is given, replaces each one with
        ''' e.Language.Get, which receives the English text as its second argument. Then " ?" is
        ''' appended, so the prompt reads for example "Save changes ?". The handler is attached to
        ''' this object's own event, so it runs on every PerformLanguageChanged and SetLanguage
        ''' call.
        ''' </summary>
        Private Sub FileManager__LanguageChanged(sender As Object, e As LanguageChangedEventArgs) Handles Me._LanguageChanged

            _msgSaveChanges = "Save changes"
            _msgFileSaveFailed = "File save failed"
            _msgFileOpenFailed = "File open failed"
            _msgFile = "File"
            _msgAllFiles = "All Files"
            If e.Language IsNot Nothing Then
                _msgSaveChanges = e.Language.Get(DALDATOR.Framework.Core.Enums.Translate.SaveChanges, _msgSaveChanges)
                _msgFileSaveFailed = e.Language.Get(DALDATOR.Framework.Core.Enums.Translate.FileSaveFailed, _msgFileSaveFailed)
                _msgFileOpenFailed = e.Language.Get(DALDATOR.Framework.Core.Enums.Translate.FileOpenFailed, _msgFileOpenFailed)
                _msgFile = e.Language.Get(DALDATOR.Framework.Core.Enums.Translate.File, _msgFile)
                _msgAllFiles = e.Language.Get(DALDATOR.Framework.Core.Enums.Translate.AllFiles, _msgAllFiles)
            End If
            _msgSaveChanges &= " ?"

        End Sub

        Public Event _LanguageChanged As ILanguageProperty._LanguageChangedEventHandler Implements ILanguageProperty._LanguageChanged

        ''' <summary>
        ''' Re-raises the event with the current language; the constructor uses it to initialise the
        ''' texts.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Public Sub PerformLanguageChanged() Implements ILanguageProperty.PerformLanguageChanged
            Me.OnLanguageChanged(New LanguageChangedEventArgs(Me.Language))
        End Sub

        ''' <summary>
        ''' Setting the same reference again does nothing. Any other value, including Nothing,
        ''' raises the event and refreshes the texts.
        ''' </summary>
        Public Sub SetLanguage(value As ILanguage) Implements ILanguageProperty.SetLanguage

            If _Language Is value Then Return
            _Language = value
            Me.OnLanguageChanged(New LanguageChangedEventArgs(value))

        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overridable Sub OnLanguageChanged(e As LanguageChangedEventArgs)
            RaiseEvent _LanguageChanged(Me, e)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Public ReadOnly Property Language() As DALDATOR.Framework.Core.INTERFACEs.ILanguage Implements ILanguageProperty.Language
            Get
                Return _Language
            End Get
        End Property

#End Region

    End Class

End Namespace
