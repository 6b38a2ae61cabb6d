' Routes the base file manager's close, load, save, copy and print events to one of two targets: a
' single offline viewer or an explorer that holds several viewers. Each constructor sets at most
' one target. Each handler checks the viewer first, then the explorer, and for close, load and
' copy does nothing when neither is set. Demo opening raises a busy flag around the base OpenFile
' call, so the load handler picks the demo load path only if the load event fires while that call
' runs. Print handling shares a flag with the print-end and preview-closed handlers that decides
' when the printed bitmaps are released.
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.EventArgs
Imports System.Drawing.Printing
Imports DALDATOR.Core.Enums

''' <summary>PointStream viewer's file manager implementation.</summary>
Public Class PointStreamViewerFileManager
    Inherits FileManager
    Implements Core.INTERFACEs.IPointStreamViewerFileManager

#Region "Private fields - Viewer"
    ''' <summary>
    ''' WithEvents lets the load-end handlers below attach to these fields. _viewer raises _LoadEnd
    ''' and _explorer raises _ViewerLoadEnd.
    ''' </summary>
    Private WithEvents _viewer As Core.INTERFACEs.IPointStreamViewerOffline
    Private WithEvents _explorer As Core.INTERFACEs.IPointStreamViewerExplorer
#End Region

#Region "Private fields - OpenDemoFile"
    ''' <summary>
    ''' True only while OpenDemoFilecore runs. The load handler reads it to choose the demo load
    ''' call.
    ''' </summary>
    Private _IsBusy_OpenDemoFile As Boolean
#End Region

#Region "Private fields - Printing"
    ''' <summary>
    ''' When True, the print-end handler keeps the print image array instead of releasing it. It is
    ''' set for an explorer preview print. It is cleared by a printer print, by a print started
    ''' without a preview, and when the preview closes.
    ''' </summary>
    Private _ignorePrintEndRelease As Boolean
#End Region

#Region "Constructors"
    ''' <summary>Creates PointStream viewer's file manager with empty data.</summary>
    Public Sub New()
        ' Neither target is set here. Close, load and copy handlers do nothing, and a non-image
        ' save throws because no viewer can be found.
        MyBase.New()
    End Sub

    ''' <summary>Creates PointStream viewer's file manager.</summary>
    ''' <param name="fileManagerData">File manager data.</param>
    ''' <param name="viewer">PointStream viewer.</param>
    Public Sub New(ByVal fileManagerData As FileManagerData, ByVal viewer As Core.INTERFACEs.IPointStreamViewerOffline)
        MyBase.New(fileManagerData)
        Me._viewer = viewer
    End Sub

    ''' <summary>Creates PointStream viewer's file manager.</summary>
    ''' <param name="fileManagerData">File manager data.</param>
    ''' <param name="explorer">PointStream explorer.</param>
    Public Sub New(ByVal fileManagerData As FileManagerData, ByVal explorer As Core.INTERFACEs.IPointStreamViewerExplorer)
        MyBase.New(fileManagerData)
        Me._explorer = explorer
    End Sub
#End Region

#Region "OpenDemoFile"
    ''' <summary>Opens the demo file.</summary>
    Public Overridable Sub OpenDemoFile() Implements INTERFACEs.IPointStreamViewerFileManager.OpenDemoFile
        OpenDemoFilecore(Nothing)
    End Sub

    ''' <summary>Opens the demo file.</summary>
    Public Overridable Sub OpenDemoFile(ByVal demoFullFilename As String) Implements INTERFACEs.IPointStreamViewerFileManager.OpenDemoFile
        OpenDemoFilecore(demoFullFilename)
    End Sub

    ' Core.
    Private Sub OpenDemoFilecore(ByVal demoFullFilename As String)
        ' The Finally clears the busy flag even if OpenFile throws. Otherwise later ordinary loads
        ' would be sent down the demo path.
        Try
            Me._IsBusy_OpenDemoFile = True

            ' With no demo name given, the OpenFile overload taking a window owner is used, with
            ' Nothing as the owner.
            If String.IsNullOrEmpty(demoFullFilename) Then
                Me.OpenFile(DirectCast(Nothing, System.Windows.Forms.IWin32Window), True)
            Else
                Me.OpenFile(demoFullFilename, True)
            End If
        Finally
            Me._IsBusy_OpenDemoFile = False
        End Try
    End Sub
#End Region

#Region "_FileManager_FileClose"
    Private Sub PointStreamViewerFileManager__FileClose(ByVal sender As Object, ByVal e As Core.EventArgs.FileCancelEventArgs) Handles Me._FileClose
        If Me._viewer IsNot Nothing Then
            ' Close returning False sets Cancel, which stops the file from closing.
            e.Cancel = Not Me._viewer.Close
        ElseIf Me._explorer IsNot Nothing Then
            e.Cancel = Not Me._explorer.Close
        End If
    End Sub
#End Region

#Region "_FileManager_FileLoad"
    Private Sub _FileManager__FileLoad(ByVal sender As Object, ByVal e As Core.EventArgs.FileCancelEventArgs) Handles Me._FileLoad
        If Me._viewer IsNot Nothing Then
            ' The demo load is used only if the viewer also implements the demo interface.
            ' Otherwise, even during a demo open, the ordinary load below runs.
            If Me._IsBusy_OpenDemoFile AndAlso TypeOf Me._viewer Is DALDATOR.Core.INTERFACEs.IPointStreamViewerDemo Then
                DirectCast(Me._viewer, DALDATOR.Core.INTERFACEs.IPointStreamViewerDemo).LoadDemoFileAsync(e.FullFilename)
                Return
            End If

            ' Any load already running is cancelled and awaited before the new load starts, so two
            ' loads never overlap on one viewer.
            Me._viewer.CancelLoadingAndWaitForExit()
            Me._viewer.LoadFileAsync(e.FullFilename)
        ElseIf Me._explorer IsNot Nothing Then
            If Me._IsBusy_OpenDemoFile Then
                Me._explorer.LoadDemoFileAsync(e.FullFilename)
                Return
            End If

            ' The explorer loads arrays of files, so the single name is wrapped in a one-element
            ' array.
            Me._explorer.LoadFileArrayAsync(New String() {e.FullFilename})
        End If
    End Sub
#End Region

#Region "_FileManager_FileSave"
    Private Sub _FileManager__FileSave(ByVal sender As Object, ByVal e As Core.EventArgs.FileCancelEventArgs) Handles Me._FileSave
        ' The save needs a target path. A null or empty name throws before any extension test.
        If String.IsNullOrEmpty(e.FullFilename) Then
            Throw New ExNullParamException("_FileSave( e.FileName )")
        End If

        'Test file extension
        Dim extension As String = IO.Path.GetExtension(e.FullFilename)
        ' Lowercasing lets names like "X.JPG" match the cases. A name without an extension gives
        ' an empty string, which goes to Case Else and is saved by the viewer.
        If extension IsNot Nothing Then extension = extension.ToLower()
        Select Case extension
            ' Only these three extensions reach the image save, and only with an explorer. A
            ' manager built with a single viewer returns here without writing anything.
            Case ".jpg", ".bmp", ".gif"
                If Me._explorer Is Nothing Then Return

                ' The image is always rendered at a fixed 727 by 1069 pixels, whatever size the
                ' target file will be viewed at.
                Dim biSizeAll As Size = New Size(727, 1069)
                Using bi As Bitmap = Me._explorer.CopyClip(biSizeAll.Width, biSizeAll.Height, CType(Nothing, Bitmap), String.Empty, PointStreamTrendCopyClipTarget.ViewControl)

                ' Maps the lowercased extension to a GDI+ image format. For example, ".gif" saves
                ' with ImageFormat.Gif.
                Select Case extension
                    Case ".Jpeg".ToLower, ".Jpg".ToLower
                        bi.Save(e.FullFilename, System.Drawing.Imaging.ImageFormat.Jpeg)
                    Case ".Bmp".ToLower
                        bi.Save(e.FullFilename, System.Drawing.Imaging.ImageFormat.Bmp)
                    Case ".Gif".ToLower
                        bi.Save(e.FullFilename, System.Drawing.Imaging.ImageFormat.Gif)
                    Case ".Exif".ToLower
                        bi.Save(e.FullFilename, System.Drawing.Imaging.ImageFormat.Exif)
                    Case ".Emf".ToLower
                        bi.Save(e.FullFilename, System.Drawing.Imaging.ImageFormat.Emf)
                    Case ".Icon".ToLower
                        bi.Save(e.FullFilename, System.Drawing.Imaging.ImageFormat.Icon)
                    Case ".MemoryBmp".ToLower
                        bi.Save(e.FullFilename, System.Drawing.Imaging.ImageFormat.MemoryBmp)
                    Case ".Png".ToLower
                        bi.Save(e.FullFilename, System.Drawing.Imaging.ImageFormat.Png)
                    Case ".Tiff".ToLower
                        bi.Save(e.FullFilename, System.Drawing.Imaging.ImageFormat.Tiff)
                    Case ".Wmf".ToLower
                        bi.Save(e.FullFilename, System.Drawing.Imaging.ImageFormat.Wmf)
                    Case Else
                        Throw New ExParamNotSupportedException("FileSave")
                End Select
                End Using
            Case Else
                ' All other extensions are saved in the viewer's own format. The explorer's
                ' currently selected viewer is used when there is no single viewer.
                Dim saveViewer As DALDATOR.Core.INTERFACEs.IPointStreamViewerOffline = Nothing
                If Me._viewer IsNot Nothing Then
                    saveViewer = Me._viewer
                ElseIf Me._explorer IsNot Nothing Then
                    saveViewer = Me._explorer.SelectedViewer
                End If

                ' This also throws when the explorer has no selected viewer.
                If saveViewer Is Nothing Then Throw New ExNullParamException("viewer")

                saveViewer.SaveToFileAsync(e.FullFilename)
                Return
        End Select
    End Sub
#End Region

#Region "Viewer__LoadEnd"
    Private Sub _Viewer__LoadEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles _viewer._LoadEnd
        With Me._viewer
            ' Loads in Metric open mode leave the recent-files list untouched.
            If .OpenMode = OsiOpenMode.Metric Then
                Return
            End If

            ' A successful load adds the file to the recent-files list. A failed load removes it,
            ' so an unreadable entry drops off the list.
            If .IsLoadSuccess Then
                Me.FileManagerData.AddFileToLastUsedFiles(.FullFilename)
            Else
                Me.FileManagerData.RemoveFileFromLastUsedFiles(.FullFilename)
            End If
        End With
    End Sub
#End Region

#Region "Explorer__ViewerLoadEnd"
    ''' <summary>
    ''' The explorer event carries the viewer that finished loading, so its own result and file name
    ''' are used.
    ''' </summary>
    Private Sub _Explorer__ViewerLoadEnd(ByVal sender As Object, ByVal e As PointStreamViewerOfflineEventArgs) Handles _explorer._ViewerLoadEnd
        With e.Viewer
            If .IsLoadSuccess Then
                Me.FileManagerData.AddFileToLastUsedFiles(.FullFilename)
            Else
                Me.FileManagerData.RemoveFileFromLastUsedFiles(.FullFilename)
            End If
        End With
    End Sub
#End Region

#Region "_FileManager_FileCopyClip"
    Private Sub PointStreamViewerFileManager__FileCopyClip(ByVal sender As Object, ByVal e As Core.EventArgs.FileCopyClipEventArgs) Handles MyBase._FileCopyClip
        Dim biSize As Size = New Size(727, 1069)

        If Me._viewer IsNot Nothing Then
            ' The viewer is cast to ICarSystemControl for its copy clip, which takes UShort sizes.
            ' 727 and 1069 fit that range.
            e.SetImage(DirectCast(Me._viewer, Core.INTERFACEs.ICarSystemControl).CopyClip(CUShort(biSize.Width), CUShort(biSize.Height)))
        ElseIf Me._explorer IsNot Nothing Then
            e.SetImage(Me._explorer.CopyClip(biSize.Width, biSize.Height, CType(Nothing, Bitmap), String.Empty, PointStreamTrendCopyClipTarget.ViewControl))
        End If
    End Sub
#End Region

#Region "_FileManager_FilePrintBegin"
    Private Sub PointStreamViewerFileManager__FilePrintBegin(ByVal sender As Object, ByVal e As FilePrintBeginEventArgs) Handles MyBase._FilePrintBegin
        ' Margins of 50 on every side, in the hundredths of an inch PageSettings uses. For
        ' example, page bounds of 850 by 1100 give a printable w of 750 and h of 1000.
        e.PageSettings.Margins = New System.Drawing.Printing.Margins(50, 50, 50, 50)

        Dim w As Integer = e.PageSettings.Bounds.Width - (e.PageSettings.Margins.Left + e.PageSettings.Margins.Right)
        Dim h As Integer = e.PageSettings.Bounds.Height - (e.PageSettings.Margins.Top + e.PageSettings.Margins.Bottom)

        Dim documentName As String = Nothing
        If Me._viewer IsNot Nothing Then
            documentName = CType(Me._viewer, Core.INTERFACEs.ICarSystemControl).CopyClipDocumentName
        ElseIf Me._explorer IsNot Nothing AndAlso Me._explorer.SelectedViewer IsNot Nothing Then
            documentName = CType(Me._explorer.SelectedViewer, Core.INTERFACEs.ICarSystemControl).CopyClipDocumentName
        End If

        ' An empty document name keeps the print document's existing name.
        If Not String.IsNullOrEmpty(documentName) Then e.PrintDocument.DocumentName = documentName

        If Me._viewer IsNot Nothing Then
            ' The viewer prints one bitmap sized to the printable area. The Return skips the
            ' explorer branch.
            e.SetPrintImageArray(New System.Drawing.Bitmap() {DirectCast(Me._viewer, Core.INTERFACEs.ICarSystemControl).CopyClip(CUShort(w), CUShort(h))})
            Return
        ElseIf Me._explorer IsNot Nothing Then
            ' Only previewed prints need the release flag adjusted. A print started without a
            ' preview always releases at print end.
            If e.PrintPreviewed Then
                Select Case e.PrintAction
                    Case PrintAction.PrintToPreview
                        ' Set this to release preview collection of bitmap. 
                        ' I do not use Me.PrintImageArray instance because preview Form can be closed after this object.
                        Me._ignorePrintEndRelease = True
                    ' A printer print that follows a preview can reuse the array the preview
                    ' already built, provided no other job is running. Otherwise it falls through
                    ' and copies fresh bitmaps.
                    Case PrintAction.PrintToPrinter
                        ' Reset to standard release bitmap collection array.
                        Me._ignorePrintEndRelease = False

                        ' Test an other print job is not in progress.
                        If Me.PrintJobAvialable Then
                            ' Set print image array simply removed Me._printImageArray WITHOUT spool for release action.
                            e.SetPrintImageArray(Me.PrintImageArray)
                            Return
                        End If
                    Case Else
                        System.Diagnostics.Debug.WriteLine("PointStreamViewerFileManager_Print: e.PrintAction<>OK".ToUpper)
                End Select
            Else
                ' Reset to standard release bitmap collection array.
                Me._ignorePrintEndRelease = False
            End If

            ' 1) Copy of the data.
            Dim bis() As System.Drawing.Bitmap = Me._explorer.CopyPrintClip(w, h, Not e.PrintFast)

            ' A null result cancels the print outright.
            If bis Is Nothing Then
                e.Cancel = True
                Return
            End If

            ' 2) Test copy clip return.
            For Each bi As System.Drawing.Bitmap In bis
                ' If any page bitmap is null, the whole print is cancelled. Every non-null bitmap
                ' is then disposed, so a partial page set is neither printed nor leaked.
                e.Cancel = bi Is Nothing

                If e.Cancel Then
                    For Each b As Bitmap In bis
                        If b IsNot Nothing Then b.Dispose()
                    Next b
                    Return
                End If
            Next bi

            ' The array is handed over only after every element has been checked as non-null.
            e.SetPrintImageArray(bis)
        End If
    End Sub
#End Region

#Region "_FileManager_FilePrintEnd"
    Private Sub PointStreamViewerFileManager__FilePrintEnd(ByVal sender As Object, ByVal e As FilePrintEndEventArgs) Handles MyBase._FilePrintEnd
        ' Print preview can be done for other print instance, so do not releases copy clip bitmap object.
        If Me._ignorePrintEndRelease Then Return

        ' Without the flag, the bitmaps are freed as soon as printing ends.
        Me.ReleasePrintImageArray()
    End Sub
#End Region

#Region "_FileManager_FilePreviewClosed"
    Private Sub PointStreamViewerFileManager__FilePreviewClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase._FilePreviewClosed
        ' Reset to standard release bitmap collection array.
        Me._ignorePrintEndRelease = False

        ' Closing the preview is the point at which bitmaps kept for the preview are finally
        ' released. The flag is cleared first so the next print releases normally.
        Me.ReleasePrintImageArray()
    End Sub
#End Region

#Region "Properties"
    ''' <summary>
    ''' Returns Nothing when the manager was built with an explorer or with no target.
    ''' </summary>
    Public ReadOnly Property Viewer() As Core.INTERFACEs.IPointStreamViewerOffline
        Get
            Return Me._viewer
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing when the manager was built with a single viewer or with no target.
    ''' </summary>
    Public ReadOnly Property Explorer() As Core.INTERFACEs.IPointStreamViewerExplorer
        Get
            Return Me._explorer
        End Get
    End Property
#End Region
End Class
