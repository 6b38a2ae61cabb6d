' A trend viewer that shows either an ordinary offline file or a history copy of an online
' viewer's recording. For a temporary history, CopyHistory remembers the source viewer and starts
' an asynchronous load under the marker name "loadHistory". LoadFile recognises that marker,
' copies the source's save file to a temp file, loads the copy and flags the history data so that
' Close deletes the copy. Any other filename is loaded with _loadAsOfflineViewer set to True. That
' flag makes the CreateOfflineData_* and tab-settings overrides defer to the base class; without
' it, they build OsiHistoryData and copy the source's history tab settings.
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Helper

Public Class DaldatorPointStreamTrendViewerHistory
    Inherits DaldatorPointStreamTrendViewerComment

    ''' <summary>A reference to the onlineViewer it was copied</summary>
    Private _sourceOnlineControl As INTERFACEs.IOsiControl

    ''' <summary>
    ''' True only for the duration of a LoadFile call on an ordinary filename. The factory overrides
    ''' below read it to choose between offline and history data.
    ''' </summary>
    Private _loadAsOfflineViewer As Boolean


    Protected Overrides Function CopyHistory(ByVal sourceOnlineControl As INTERFACEs.IOsiControl, ByVal targetHistoryControl As INTERFACEs.IOsiControl, ByVal historySource As OsiHistorySource) As INTERFACEs.IOsiControl
        Select Case historySource
            Case OsiHistorySource.Temporary
                _sourceOnlineControl = sourceOnlineControl
                ' The load runs asynchronously, and Me is returned at once. LoadFile later
                ' replaces the marker with the real temp filename.
                LoadFileAsync("loadHistory")
                Return Me
            Case OsiHistorySource.Permanent
                Return MyBase.CopyHistory(sourceOnlineControl, targetHistoryControl, historySource)
            Case Else
                ' History sources other than Temporary and Permanent return the target unchanged,
                ' and nothing is loaded.
                Return targetHistoryControl
        End Select
    End Function

    Protected Overrides Sub LoadFile(ByVal loadFileData As LoadFileData)
        ' This string must match the marker passed by CopyHistory. Any other name is treated as an
        ' ordinary offline file.
        If loadFileData.FullFilename <> "loadHistory" Then
            Try
                _loadAsOfflineViewer = True
                MyBase.LoadFile(loadFileData)
            Finally
                ' Reset in Finally, so a failed ordinary load cannot leave later history loads on
                ' the offline path.
                _loadAsOfflineViewer = False
            End Try
        Else
            Try
                If _sourceOnlineControl Is Nothing Then
                    Throw New ExNullParamException("sourceOnlineViewer @LoadFile")
                End If
                _sourceOnlineControl.CheckHistorySupport()
                ' The load reads a copy rather than the source's save file itself, and that copy
                ' is the file that Close later deletes.
                Dim tempFullFilename = FileEx.CopyToTempFile(_sourceOnlineControl.OnlineData.SaveFullFilename)
                loadFileData.FullFilename = tempFullFilename

                'assign reference to the temporary offline file in the history data
                ' so the file can be deleted after close
                Dim currentHistoryData As DALDATOR.Core.Classes.OsiHistoryData = HistoryData
                ' If the history already shown points at this same temp path (compared ignoring
                ' case), its delete-on-close flag is cleared, so closing the old data cannot
                ' remove the file that was just copied.
                If currentHistoryData IsNot Nothing Then
                    Dim compareResult = String.Compare(currentHistoryData.OfflineFullFilename, tempFullFilename, True)
                    If compareResult = 0 Then
                        HistoryData.DeleteHistoryFileOnClosing = False
                    End If

                End If

                Try
                    MyBase.LoadFile(loadFileData)
                Catch
                    ' When the load fails, the temp copy is removed and the original exception is
                    ' rethrown.
                    If My.Computer.FileSystem.FileExists(tempFullFilename) Then
                        My.Computer.FileSystem.DeleteFile(tempFullFilename)
                    End If
                    Throw
                End Try
                ' Only after a successful load is the copy marked for deletion on Close.
                If Me.HistoryData IsNot Nothing Then
                    Me.HistoryData.DeleteHistoryFileOnClosing = True
                End If
                RaisHistoryCopied(Me.HistoryData.SourceOnlineControl, Me)
            Finally
                Try
                    ' Invoke runs Refresh on the UI thread and waits for it. Its errors are only
                    ' written to the console, because an exception thrown inside Finally would
                    ' replace the load's own exception.
                    Invoke(New System.Threading.ThreadStart(AddressOf Refresh))
                Catch ex As Exception
                    Console.WriteLine(ex.ToString())
                End Try
            End Try
        End If
    End Sub

    Protected Overrides Function CreateOfflineData_LoadStart(ByVal fullfilename As String, ByVal headerData As Structures.PointStreamReaderHeaderData, ByVal tabpageSettings As OsiTabpageSettings) As OsiOfflineData
        If _loadAsOfflineViewer Then
            Return MyBase.CreateOfflineData_LoadStart(fullfilename, headerData, tabpageSettings)
        Else
            ' In history mode the header data is wrapped in OsiHistoryData, with no source control
            ' assigned yet.
            Return New OsiHistoryData(fullfilename, headerData, tabpageSettings, Nothing)
        End If
    End Function

    Protected Overrides Function CreateOfflineData_Success(ByVal tempOfflineData As OsiOfflineData) As OsiOfflineData
        If tempOfflineData Is Nothing Then
            Throw New ExNullParamException("tempOfflineData")
        End If
        If _loadAsOfflineViewer Then
            Return MyBase.CreateOfflineData_Success(tempOfflineData)
        Else
            ' The final history data ties the remembered source viewer to this viewer.
            Return New OsiHistoryData(_sourceOnlineControl, Me, tempOfflineData, True)
        End If
    End Function
    Protected Overrides Function CreateOfflineData_Empty(ByVal fullFilename As String, ByVal tabpageSettings As OsiTabpageSettings) As OsiOfflineData
        If _loadAsOfflineViewer Then
            Return MyBase.CreateOfflineData_Empty(fullFilename, tabpageSettings)
        Else
            Return New OsiHistoryData(fullFilename, tabpageSettings)
        End If
    End Function


    Public Overrides Function Close() As Boolean
        Dim historyFullFilename As String = String.Empty

        ' The path is captured before the base close runs. It is taken only for a copied history
        ' whose delete flag is set.
        If OpenMode = OsiOpenMode.HistoryCopied Then
            If HistoryData IsNot Nothing Then
                If HistoryData.DeleteHistoryFileOnClosing Then
                    historyFullFilename = DirectCast(HistoryData, OsiOfflineData).OfflineFullFilename
                End If
            End If
        End If


        Try
            Return MyBase.Close()
        Finally
            ' The file is deleted only if the close succeeded and a captured path still exists on
            ' disk.
            If Not IsOpen AndAlso My.Computer.FileSystem.FileExists(historyFullFilename) Then
                My.Computer.FileSystem.DeleteFile(historyFullFilename)
            End If
        End Try
    End Function

    Protected Overrides Function CreateOfflineTabpageSettings(ByVal offlineFullFilename As String) As OsiTabpageSettings
        If _loadAsOfflineViewer Then
            Return MyBase.CreateOfflineTabpageSettings(offlineFullFilename)
        Else
            ' In history mode the tab settings are a copy of the source's HistoryTabpageSettings.
            ' Each link in that chain must be present, or an ExNullParamException names the
            ' missing one.
            If _sourceOnlineControl Is Nothing Then
                Throw New ExNullParamException("_sourceOnlineControl")
            End If
            If _sourceOnlineControl.OnlineData Is Nothing Then
                Throw New ExNullParamException("_sourceOnlineControl.OnlineData")
            End If
            If _sourceOnlineControl.OnlineData.HistoryTabpageSettings Is Nothing Then
                Throw New ExNullParamException("_sourceOnlineControl.OnlineData.HistoryTabpageSettings")
            End If
            Return _sourceOnlineControl.OnlineData.HistoryTabpageSettings.Copy()
        End If
    End Function
    ''' <summary>Gets a comment filename which consists of the filename itself plus
    ''' a predeterminded extension
    ''' </summary>
    Public Overrides ReadOnly Property CommentFullFilename() As String
        Get
            ' For a temporary history loaded from the temp directory, the comment file is placed
            ' next to the source viewer's save file (SaveFullFilename & ConstComment) instead of
            ' beside the temp copy.
            Dim aFullFilename = MyBase.CommentFullFilename
            If String.IsNullOrEmpty(aFullFilename) Then
                Return aFullFilename
            End If

            '' Modify FullFilename only if history data was taken from memory
            If Me.IsHistory AndAlso HistoryData IsNot Nothing AndAlso _
                HistoryData.HistorySource = OsiHistorySource.Temporary AndAlso _
                aFullFilename.StartsWith(Constants.TempFilesDirecotry) AndAlso _
                HistoryData.SourceOnlineControl IsNot Nothing AndAlso _
                HistoryData.SourceOnlineControl.OnlineData IsNot Nothing Then


                aFullFilename = HistoryData.SourceOnlineControl.OnlineData.SaveFullFilename & ConstComment
            End If

            Return aFullFilename
        End Get
    End Property

End Class
