' Closes the explorer by disposing its viewers, and renders copy and print clips of the selected
' viewer into bitmaps. A print clip goes through a comment step, with an optional dialog, and then
' a page decision based on the online channel count. A single clip skips both steps. Both paths
' end in CopyClipcore, which splits the image height into stacked bands and hands each band to its
' own renderer. While a copy runs, _CopingMode tells other code the kind of copy. The viewer's
' mouse point sample is backed up before a copy and reset in Finally blocks afterwards.
Imports DALDATOR.Core
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Enums

Imports System.Drawing.Drawing2D
Imports System.ComponentModel


Partial Public Class DaldatorPointStreamTrendViewerExplorer
    Inherits System.Windows.Forms.UserControl
    Implements IPointStreamViewerExplorer

#Region " IDisposable "

    ''' <summary>
    ''' Returns False if a close is already running and True if nothing is left to close. Otherwise
    ''' it disposes every viewer and reports IsClosed, which is False if the disposals did not empty
    ''' the viewers or tab pages.
    ''' </summary>
    Public Function Close() As Boolean Implements IPointStreamViewerExplorer.Close
        If Me.IsClosing Then
            Return False
        ElseIf Me.IsClosed Then
            Return True
        End If

        Try
            ' Any Close call made while viewers are being disposed returns False at once. The
            ' Finally block clears the flag even if a Dispose throws.
            Me._IsClosing = True

            ' The two total-clip controls lose their explorer and partner while the viewers are
            ' disposed. They get both back once the loop ends.
            Me._TotalClip_Left.SetExplorer(Nothing, UniqueState.Offline, Nothing)
            Me._TotalClip_Unique.SetExplorer(Nothing, UniqueState.Off_Unique, Nothing)

            Dim viewerCollection As PointStreamViewerCollection = Me.Viewers
            ' The loop runs from the last index down, so a viewer that leaves the collection when
            ' disposed does not shift the indexes still to visit.
            For ActiveViewerIndex As Integer = viewerCollection.Count - 1 To 0 Step -1

                ' Guards against the collection shrinking by more than one entry during a single
                ' Dispose, which would leave the current index past the end.
                If ActiveViewerIndex < viewerCollection.Count Then

                    Dim ActiveViewer As IPointStreamViewerOffline = viewerCollection(ActiveViewerIndex)
                    ' Each viewer must implement IDisposable, or the cast throws.
                    CType(ActiveViewer, IDisposable).Dispose()

                End If

            Next

            ' The clip controls are linked back to this explorer and to each other, Left with
            ' Unique and Unique with Left, each in its own state.
            Me._TotalClip_Left.SetExplorer(Me, UniqueState.Offline, Me._TotalClip_Unique)
            Me._TotalClip_Unique.SetExplorer(Me, UniqueState.Off_Unique, Me._TotalClip_Left)

            Return Me.IsClosed
        Finally
            Me._IsClosing = False
        End Try
    End Function
    <Browsable(False)> Public ReadOnly Property IsClosing() As Boolean Implements IPointStreamViewerExplorer.IsClosing
        Get
            Return Me._IsClosing
        End Get
    End Property

    <Browsable(False)> Public ReadOnly Property IsClosed() As Boolean Implements IPointStreamViewerExplorer.IsClosed
        Get
            ' The explorer counts as closed when the tab pages control is missing or empty, or
            ' when there are no viewers.
            If Me._TabPagesControl Is Nothing Then Return True
            If Me._TabPagesControl.Count = 0 Then Return True

            If Me.Viewers Is Nothing Then Return True
            If Me.Viewers.Count = 0 Then Return True

            Return False 'IT IS NOT CLOSED!
        End Get
    End Property

#End Region

#Region " CopyClip "

#Region " global varibles "

#End Region

    ''' <summary>
    ''' Works out the comment text, then renders one or two print pages. It returns Nothing if no
    ''' viewer is selected or the dialog is not accepted with OK.
    ''' </summary>
    Public Function CopyPrintClip(ByVal imageWidth As Integer, ByVal imageHeight As Integer, ByVal showCommentDialog As Boolean) As System.Drawing.Bitmap() Implements IPointStreamViewerExplorer.CopyPrintClip
        If Me.SelectedViewer Is Nothing Then Return Nothing
        Dim origCommentText As String = Me.SelectedViewer.CommentText
        ' The mouse point sample is backed up here. The Finally block resets it whether the dialog
        ' is cancelled, the copy succeeds or the copy throws.
        Dim backupMousePointSampleData As Boolean = CType(Me.SelectedViewer, IOsiControl).BackupCopyClipMousePointSampleData()

        Try

            Dim resultCommentText As String = Nothing
            ' With no dialog wanted, or after the user chose "don't show again", the viewer's
            ' stored comment is used. An empty comment is replaced by the _msgNoComment text.
            If showCommentDialog = False OrElse Me._dontShowCommentDialogAgain Then
                If String.IsNullOrEmpty(origCommentText) Then
                    resultCommentText = Me._msgNoComment
                Else
                    resultCommentText = origCommentText
                End If
            Else
                Using PointStreamTrendCommentDialog1 As New PointStreamTrendCommentDialog()
                    PointStreamTrendCommentDialog1.Text = Me._msgAddComment
                    PointStreamTrendCommentDialog1.Button_Accept.Text = Me._msgContinue
                    PointStreamTrendCommentDialog1.Button_cancel.Text = Me._msgCancel
                    PointStreamTrendCommentDialog1.CheckBox_dontShowAgain.Text = Me._msgDontShowAgain
                    PointStreamTrendCommentDialog1.CommentText = origCommentText
                    ' Turning auto-scaling off keeps the dialog's designed layout under different
                    ' fonts or DPI settings.
                    PointStreamTrendCommentDialog1.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
                    Try
                        If PointStreamTrendCommentDialog1.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then
                            Return Nothing
                        End If
                    Finally
                        ' This runs in Finally, so the "don't show again" choice is kept even when
                        ' the user cancels.
                        Me._dontShowCommentDialogAgain = PointStreamTrendCommentDialog1.DontShowAgain
                    End Try
                    origCommentText = PointStreamTrendCommentDialog1.CommentText
                    ' The edited comment is stored on the viewer, so the next dialog opens with it
                    ' filled in.
                    Me.SelectedViewer.SetCommentText(origCommentText)
                    If String.IsNullOrEmpty(origCommentText) Then
                        resultCommentText = Me._msgNoComment
                    Else
                        resultCommentText = PointStreamTrendCommentDialog1.CommentText
                    End If

                End Using
            End If

            ' Passing a String as the third argument selects the overload that does the paging.
            Return Me.CopyPrintClip(imageWidth, imageHeight, resultCommentText)

        Finally
            CType(Me.SelectedViewer, IOsiControl).ResetCopyClipMousePointSample()
        End Try


    End Function

    ''' <summary>
    ''' While the pages are built, the mode reads PagedCopyClipPrint, and the Finally block resets
    ''' it to None. Each page is rendered with the symbol cell and a page number.
    ''' </summary>
    Public Function CopyPrintClip(ByVal imageWidth As Integer, ByVal imageHeight As Integer, ByVal commentText As String) As System.Drawing.Bitmap() Implements IPointStreamViewerExplorer.CopyPrintClip
        Dim clipList As New List(Of Bitmap)
        Try
            Me._CopingMode = PointStreamTrendCopingMode.PagedCopyClipPrint
            ' The page decision counts only Online channels.
            Dim chnlCount As Integer = CType(Me.SelectedViewer, IOsiControl).OsiChannelCount(UniqueState.Online)

            ' With the default split of 5, a viewer with 4 online channels gets one Print page
            ' (header, trend, table and comment), numbered 1 of 1. A viewer with 5 or more gets
            ' two pages: a Trend page (header and trend) numbered 1 of 2, and a Table page (table
            ' and comment) numbered 2 of 2.
            If chnlCount < Me.CopyClipChannelSplittTableCount Then
                ' CUShort throws OverflowException for widths or heights below 0 or above 65535.
                Dim bmp As Bitmap = Me.CopyClipcore(CUShort(imageWidth), CUShort(imageHeight), Nothing, commentText, PointStreamTrendCopyClipTarget.Print, 1, 1, True)
                clipList.Add(bmp)
            Else
                Dim bmp As Bitmap
                bmp = Me.CopyClipcore(CUShort(imageWidth), CUShort(imageHeight), Nothing, commentText, PointStreamTrendCopyClipTarget.Trend, 1, 2, True)
                clipList.Add(bmp)
                bmp = Me.CopyClipcore(CUShort(imageWidth), CUShort(imageHeight), Nothing, commentText, PointStreamTrendCopyClipTarget.Table, 2, 2, True)
                clipList.Add(bmp)
            End If

        Finally
            Me._CopingMode = PointStreamTrendCopingMode.None
        End Try
        Return clipList.ToArray
    End Function

    ''' <summary>
    ''' Renders one clip with no page numbering (-1 and -1) and no symbol cell. The mode reads
    ''' SingelCopyClip only for the length of the call.
    ''' </summary>
    Public Function CopyClip(ByVal imageWidth As Integer, ByVal imageHeight As Integer, Optional ByVal userImage As System.Drawing.Bitmap = Nothing, Optional ByVal commentText As String = "", Optional ByVal target As PointStreamTrendCopyClipTarget = PointStreamTrendCopyClipTarget.TrendAndTable) As System.Drawing.Bitmap Implements IPointStreamViewerExplorer.CopyClip
        Try
            Me._CopingMode = PointStreamTrendCopingMode.SingelCopyClip
            Return Me.CopyClipcore(CUShort(imageWidth), CUShort(imageHeight), userImage, commentText, target, -1, -1, False)
        Finally
            Me._CopingMode = PointStreamTrendCopingMode.None
        End Try
    End Function

    ''' <summary>
    ''' Stacks bands from the top: a 10 px margin, then header, trend and table. The comment, file
    ''' name and page number bands are anchored to the bottom in that order. Bands whose flags are
    ''' off keep zero height. It returns the caller's image drawn in place, or a new one.
    ''' </summary>
    Protected Function CopyClipcore(ByVal imageWidth As UShort, _
                                    ByVal imageHeight As UShort, _
                                    Optional ByVal userImage As Bitmap = Nothing, _
                                    Optional ByVal commentText As String = "", _
                                    Optional ByVal target As PointStreamTrendCopyClipTarget = PointStreamTrendCopyClipTarget.Print, _
                                    Optional ByVal pageNr As Integer = -1, _
                                    Optional ByVal pageCount As Integer = -1, _
                                    Optional ByVal addSysmolCell As Boolean = False) As Bitmap
        If Me._selectedViewer Is Nothing Then Return Nothing
        ' The flag is True only when a viewer exists and its backup call returns True. Only then
        ' does the Finally block reset the sample.
        Dim backupMousePointSampleData As Boolean = If(Me.SelectedViewer Is Nothing OrElse Not CType(Me.SelectedViewer, IOsiControl).BackupCopyClipMousePointSampleData(), False, True)
        Try
            ' The symbol cell setting reaches the offline viewer only for this render. The Finally
            ' block sets it back to False.
            setState_addSymbolCell(addSysmolCell)

            Dim ImageLogo As Bitmap = Me._selectedViewer.Logo
            ' An empty logo counts as none, and the header then reserves a fixed 50 px for it.
            If BitmapEx.IsEmptyOrNull(ImageLogo) Then ImageLogo = Nothing
            Dim imageLogoBounds As New Rectangle()
            If ImageLogo Is Nothing Then
                imageLogoBounds.Height = 50
            Else
                imageLogoBounds.Height = ImageLogo.Height
            End If


            ' The file name and page number bands are drawn for every target.
            Dim flag_drawFilenPart As Boolean = True
            Dim flag_drawPagenPart As Boolean = True

#Region " ctrTarget "
            Dim flag_drawHeaderPart As Boolean = False
            Dim flag_drawTrendPart As Boolean = False
            Dim flag_drawTablePart As Boolean = False
            Dim flag_drawCommtPart As Boolean = False
            Select Case target
                Case PointStreamTrendCopyClipTarget.Print
                    flag_drawHeaderPart = True
                    flag_drawTrendPart = True
                    flag_drawTablePart = True
                    flag_drawCommtPart = True
                Case PointStreamTrendCopyClipTarget.Trend
                    flag_drawHeaderPart = True
                    flag_drawTrendPart = True
                    flag_drawTablePart = False
                    flag_drawCommtPart = False
                Case PointStreamTrendCopyClipTarget.Table
                    flag_drawHeaderPart = False
                    flag_drawTrendPart = False
                    flag_drawTablePart = True
                    flag_drawCommtPart = True
                Case Else
                    ' Only Print, Trend and Table set up a layout. Any other target throws
                    ' ExNullParamException.
                    Throw New ExNullParamException("target")
            End Select
#End Region

            If BitmapEx.IsEmptyOrNull(userImage) Then
                ' Without a usable caller image, a transparent bitmap of the requested size is
                ' created by the X scaling control.
                userImage = CType(Me._ScalingX, DaldatorCarSystemControl).CreateTransparentImage(imageWidth, imageHeight)
            End If

            Using g As Graphics = Graphics.FromImage(userImage)
                ' Clear background.
                g.FillRectangle(Brushes.White, New Rectangle(0, 0, imageWidth, imageHeight))

                ' Define areas.
                Dim TopPart_ccBounds As New Rectangle
                Dim HeadrPart_ccBounds As New Rectangle
                Dim FilenPart_ccBounds As New Rectangle
                Dim TrendPart_ccBounds As New Rectangle
                Dim TablePart_ccBounds As New Rectangle
                Dim CommtPart_ccBounds As New Rectangle
                Dim PagenPart_ccBounds As New Rectangle

                TopPart_ccBounds.Width = imageWidth
                HeadrPart_ccBounds.Width = imageWidth
                TablePart_ccBounds.Width = imageWidth
                CommtPart_ccBounds.Width = imageWidth
                FilenPart_ccBounds.Width = imageWidth
                TrendPart_ccBounds.Width = imageWidth
                PagenPart_ccBounds.Width = imageWidth

                TopPart_ccBounds.Height = 10
                PagenPart_ccBounds.Height = 20
                If flag_drawHeaderPart Then
                    HeadrPart_ccBounds.Height = imageLogoBounds.Height + 20
                End If
                If flag_drawTablePart Then
                    ' The table needs one header row plus one row per channel. Each row is the
                    ' text height plus 1 plus _table_hight_cc. With 4 channels, a text height of
                    ' 13 and _table_hight_cc of 4, that gives 5 × 18 = 90 px.
                    TablePart_ccBounds.Height = (CType(Me.SelectedViewer, IOsiControl).OsiChannelCount + 1) * (TextRenderer.MeasureText(" ", Me.Font).Height + 1 + Me._table_hight_cc)
                End If
                If flag_drawCommtPart AndAlso Not String.IsNullOrEmpty(commentText) Then
                    ' The height is the measured wrapped comment plus 20 px of padding. An empty
                    ' comment keeps the band at zero height.
                    CommtPart_ccBounds.Height = Me.measureText(commentText, imageWidth) + 20
                End If
                If flag_drawFilenPart AndAlso Not String.IsNullOrEmpty(Me.copyClip_FilenPart_string2draw) Then
                    FilenPart_ccBounds.Height = Me.measureText(Me.copyClip_FilenPart_string2draw, imageWidth) + 10
                End If
                If flag_drawTrendPart Then
                    ' The trend takes whatever height the other bands leave. For example: image
                    ' height 1000, header 70 (logo 50 + 20), table 90, top 10, page 20, no comment
                    ' or file name. That gives 1000 − 70 − 90 − 10 − 20 = 810 px.
                    TrendPart_ccBounds.Height = imageHeight - HeadrPart_ccBounds.Height - TablePart_ccBounds.Height - CommtPart_ccBounds.Height - FilenPart_ccBounds.Height - TopPart_ccBounds.Height - PagenPart_ccBounds.Height
                End If

                TopPart_ccBounds.Location = New Point(0, 0)
                If flag_drawHeaderPart Then
                    HeadrPart_ccBounds.Location = New Point(0, TopPart_ccBounds.Bottom)
                End If
                If flag_drawTrendPart Then
                    TrendPart_ccBounds.Location = New Point(0, HeadrPart_ccBounds.Bottom)
                End If
                If flag_drawTablePart Then
                    ' With the Table target the trend bounds stay at (0,0) with zero height, so
                    ' the table starts at y 0.
                    TablePart_ccBounds.Location = New Point(0, TrendPart_ccBounds.Bottom)
                End If
                If flag_drawCommtPart Then
                    ' Bottom bands are placed upward from the image bottom. With height 1000, a
                    ' comment of 60 px, no file name and a 20 px page band, the comment starts at
                    ' y 920.
                    CommtPart_ccBounds.Location = New Point(0, imageHeight - CommtPart_ccBounds.Height - FilenPart_ccBounds.Height - PagenPart_ccBounds.Height)
                End If

                If flag_drawFilenPart Then
                    FilenPart_ccBounds.Location = New Point(0, imageHeight - FilenPart_ccBounds.Height - PagenPart_ccBounds.Height)
                End If
                If flag_drawPagenPart Then
                    PagenPart_ccBounds.Location = New Point(0, imageHeight - PagenPart_ccBounds.Height)
                End If

                ' This horizontal inset is passed to every band renderer. The header and table
                ' renderers use it to indent their content.
                Dim _xCC As Integer = 30
                Dim _yCC As Integer = 20

                ' The debug background tints in the band renderers stay off, so the bands are
                ' filled white only.
                _testCopyClipBackColor = False

                ' Copy areas.
                If flag_drawHeaderPart Then
                    ' The header and trend are drawn before the table, and the bottom bands last,
                    ' so the comment, file name and page number paint over anything above that
                    ' reaches into them.
                    Me.CopyClip_HeadrPart_ccBounds(g, HeadrPart_ccBounds, target, _xCC, _yCC)
                End If
                If flag_drawTrendPart Then
                    Me.CopyClip_TrendPart_ccBounds(g, TrendPart_ccBounds, target, _xCC, _yCC)
                End If
                If flag_drawTablePart Then
                    Me.CopyClip_TablePart_ccBounds(g, TablePart_ccBounds, target, _xCC, _yCC, addSysmolCell)
                End If

                If flag_drawFilenPart Then
                    Me.CopyClip_FilenPart_ccBounds(g, FilenPart_ccBounds, target, _xCC, _yCC)
                End If
                If flag_drawCommtPart Then
                    Me.CopyClip_CommtPart_ccBounds(g, CommtPart_ccBounds, target, _xCC, _yCC, commentText)
                End If
                If flag_drawPagenPart Then
                    Me.CopyClip_PagenPart_ccBounds(g, PagenPart_ccBounds, target, _xCC, _yCC, pageNr, pageCount)
                End If

            End Using

            Return userImage
        Finally
            ' Always clears the symbol cell, including when rendering throws, so the viewer's own
            ' display is not left in print mode.
            setState_addSymbolCell(False)
            If backupMousePointSampleData Then
                If Me.SelectedViewer IsNot Nothing Then
                    CType(Me.SelectedViewer, IOsiControl).ResetCopyClipMousePointSample()
                End If
            End If
        End Try
    End Function
    ''' <summary>
    ''' Only a DaldatorPointStreamTrendViewerOffline has the symbol cell field. For any other viewer
    ''' type, or none, the call does nothing.
    ''' </summary>
    Private Sub setState_addSymbolCell(ByVal value As Boolean)
        Dim viewer As DaldatorPointStreamTrendViewerOffline = TryCast(Me.SelectedViewer, DaldatorPointStreamTrendViewerOffline)
        If viewer Is Nothing Then Return
        viewer._addSymbolCell = value
    End Sub

#Region " CopyClipChannelSplittTableCount "

    ''' <summary>
    ''' Setzt die Channel-Anzahl wo Trend und Tabelle getrennt werden sollen.
    ''' z.B Bei > 15 kanäle wird 1-seitig Trend gedruck und die restlichen Kanäle als tabelle auf der 2. seite.
    ''' </summary>
    Private Sub ctrCopyClipChannelSplittTableCount()
        ' With 5, print clips of up to 4 online channels fit on one page. Clips of 5 or more
        ' channels split into a trend page and a table page.
        Me.CopyClipChannelSplittTableCount = 5
    End Sub

    ''' <summary>
    ''' Setzt die Channel-Anzahl wo Trend und Tabelle getrennt werden sollen.
    ''' z.B Bei > 15 kanäle wird 1-seitig Trend gedruck und die restlichen Kanäle als tabelle auf der 2. seite.
    ''' </summary>
    Public Overridable Function SetCopyClipChannelSplittTableCount(ByVal value As Integer) As Boolean Implements INTERFACEs.IPointStreamViewerExplorer.SetCopyClipChannelSplittTableCount
        ' An unchanged value returns False and raises no event. A new value is stored, the changed
        ' event is raised, and True is returned.
        If Me._copyClipChannelSplittTableCount = value Then Return False
        Me._copyClipChannelSplittTableCount = value
        Me.OnCopyClipChannelSplittTableCountChanged(System.EventArgs.Empty)
        Return True
    End Function
    ''' <summary>
    ''' Setzt die Channel-Anzahl wo Trend und Tabelle getrennt werden sollen.
    ''' z.B Bei > 15 kanäle wird 1-seitig Trend gedruck und die restlichen Kanäle als tabelle auf der 2. seite.
    ''' </summary>
    Public Overridable Property CopyClipChannelSplittTableCount() As Integer Implements IPointStreamViewerExplorer.CopyClipChannelSplittTableCount
        Get
            Return Me._copyClipChannelSplittTableCount
        End Get
        Set(ByVal value As Integer)
            ' The setter goes through SetCopyClipChannelSplittTableCount so the changed event
            ' fires. The Boolean result is dropped.
            Me.SetCopyClipChannelSplittTableCount(value)
        End Set
    End Property

    Protected Overridable Sub OnCopyClipChannelSplittTableCountChanged(ByVal e As System.EventArgs)
        ' Subclasses can override this to react before or instead of raising
        ' _CopyClipChannelSplittTableCountChanged.
        RaiseEvent _CopyClipChannelSplittTableCountChanged(Me, e)
    End Sub

#End Region


#Region " Gen "

    Protected Overridable Sub CopyClip_HeadrPart_ccBounds(ByVal g As Graphics, ByVal imageBounds As Rectangle, ByVal target As PointStreamTrendCopyClipTarget, ByVal xCC As Integer, ByVal yCC As Integer)
        ' Moves the header 30 px right (xCC) and makes it 20 px narrower. yCC is not applied.
        imageBounds.Location += New Point(xCC, 0)
        imageBounds.Width -= 20
        Me.CopyClip_HeadrPart(g, imageBounds)
    End Sub

    ''' <summary>
    ''' Lays out four equal caption columns on the left (start, stop, samples, channels) and the
    ''' logo at the right. Each column shows a bold underlined caption with its value one line
    ''' below.
    ''' </summary>
    Protected Overridable Sub CopyClip_HeadrPart(ByVal g As Graphics, ByVal imageBounds As Rectangle)

        ' If size is empty, do nothing.
        If imageBounds.Height = 0 Then Return
        If imageBounds.Width = 0 Then Return

        g.FillRectangle(Brushes.White, imageBounds)

        If Me._testCopyClipBackColor Then
            g.FillRectangle(Brushes.LightGray, imageBounds)
        End If


        Dim Text_ChannelCount As String
        Dim Text_SampleCount As String
        Dim Text_StopDate As String
        Dim Text_StartDate As String


        Dim imageLogo As System.Drawing.Bitmap = Me._selectedViewer.Logo
        If BitmapEx.IsEmptyOrNull(imageLogo) Then imageLogo = Nothing
        Dim imageLogoBounds As New Rectangle()
        If imageLogo IsNot Nothing Then
            imageLogoBounds.Height = imageLogo.Height
            imageLogoBounds.Width = imageLogo.Width
        End If

        ' The caption row and the value row are one text height plus 5 px apart.
        Dim lineHight = System.Windows.Forms.TextRenderer.MeasureText(" ", Me.Font).Height + 5

        Dim imageBoundsLogo_cc As New Rectangle()
        Dim imageBoundsStart_cc As New Rectangle()
        Dim imageBoundsStop_cc As New Rectangle()
        Dim imageBoundsSample_cc As New Rectangle()
        Dim imageBoundsChannel_cc As New Rectangle()

        imageBoundsLogo_cc.Width = imageLogoBounds.Width

        ' The columns share the width left after the logo. With a width of 780 and a 100 px logo,
        ' each column is 680 / 4 = 170 px.
        imageBoundsStart_cc.Width = CInt((imageBounds.Width - imageBoundsLogo_cc.Width) / 4)
        imageBoundsStop_cc.Width = imageBoundsStart_cc.Width
        imageBoundsSample_cc.Width = imageBoundsStart_cc.Width
        imageBoundsChannel_cc.Width = imageBoundsStart_cc.Width

        imageBoundsStart_cc.Height = imageBounds.Height
        imageBoundsStop_cc.Height = imageBounds.Height
        imageBoundsSample_cc.Height = imageBounds.Height
        imageBoundsChannel_cc.Height = imageBounds.Height

        imageBoundsLogo_cc.Height = imageLogoBounds.Height

        ' The logo's x is taken from the band width alone, without adding Left. With a width of
        ' 780 and a 100 px logo it lands at x 680.
        imageBoundsLogo_cc.Location = New Point(imageBounds.Width - imageBoundsLogo_cc.Width, imageBounds.Top)
        imageBoundsStart_cc.Location = New Point(imageBounds.Left, imageBounds.Top)
        imageBoundsStop_cc.Location = New Point(imageBoundsStart_cc.Right, imageBounds.Top)
        imageBoundsSample_cc.Location = New Point(imageBoundsStop_cc.Right, imageBounds.Top)
        imageBoundsChannel_cc.Location = New Point(imageBoundsSample_cc.Right, imageBounds.Top)

#Region " get tex2draw"

        ' Offline data takes priority and supplies its start date, end date, sample count and
        ' channel count. Otherwise the first online channel supplies the start date and point
        ' count, and the stop time is the current time. With neither, every field shows "??".
        If Me.SelectedViewer.OfflineData IsNot Nothing Then
            Dim _OfflineData As OsiOfflineData = Me.SelectedViewer.OfflineData
            Text_StartDate = _OfflineData.StartDate.ToLongTimeString + vbNewLine + _OfflineData.StartDate.ToShortDateString
            Text_StopDate = _OfflineData.EndDate.ToLongTimeString + vbNewLine + _OfflineData.EndDate.ToShortDateString
            ' The number is turned into a String by implicit conversion.
            Text_SampleCount = _OfflineData.SampleCount
            Text_ChannelCount = CType(_OfflineData, OsiOpenData).ChannelCount
            _OfflineData = Nothing
        ElseIf Me.SelectedViewer.OnlineData IsNot Nothing AndAlso Me.SelectedViewer.OsiChannelCount(UniqueState.Online) > 0 Then
            Dim _OsiChannel As IOsiChannel = Me.SelectedViewer.OsiChannel(UniqueState.Online, 0)

            Text_StartDate = _OsiChannel.RangeXstartDate.ToLongTimeString + vbNewLine + _OsiChannel.RangeXstartDate.ToShortDateString
            Text_StopDate = System.DateTime.Now.ToLongTimeString + vbNewLine + System.DateTime.Now.ToShortDateString
            Text_SampleCount = _OsiChannel.PointCount
            Text_ChannelCount = Me.SelectedViewer.OsiChannelCount
            _OsiChannel = Nothing
        Else
            Text_StartDate = "??"
            Text_StopDate = "??"
            Text_SampleCount = "??"
            Text_ChannelCount = "??"
        End If

#End Region

        Using drawFont As New Font(Me.Font, FontStyle.Bold Or FontStyle.Underline)
            If BitmapEx.IsNotEmptyOrNull(imageLogo) Then
                g.DrawImage(imageLogo, imageBoundsLogo_cc)
            End If
            g.DrawString(Me._msgStartDate, drawFont, Brushes.Black, imageBoundsStart_cc)
            g.DrawString(Me._msgStopDate, drawFont, Brushes.Black, imageBoundsStop_cc)
            g.DrawString(Me._msgSamples, drawFont, Brushes.Black, imageBoundsSample_cc)
            ' The plural caption is used only when there is more than one channel. Zero channels
            ' gets the singular caption.
            If Me.SelectedViewer.OsiChannelCount > 1 Then
                g.DrawString(Me._msgChannels, drawFont, Brushes.Black, imageBoundsChannel_cc)
            Else
                g.DrawString(Me._msgChannel, drawFont, Brushes.Black, imageBoundsChannel_cc)
            End If
        End Using
        ' Only the text columns move down to the value row. The logo stays where it is.
        imageBoundsStart_cc.Offset(New Point(0, lineHight))
        imageBoundsStop_cc.Offset(New Point(0, lineHight))
        imageBoundsSample_cc.Offset(New Point(0, lineHight))
        imageBoundsChannel_cc.Offset(New Point(0, lineHight))
        g.DrawString(Text_StartDate, Me.Font, Brushes.Black, imageBoundsStart_cc)
        g.DrawString(Text_StopDate, Me.Font, Brushes.Black, imageBoundsStop_cc)
        g.DrawString(Text_SampleCount, Me.Font, Brushes.Black, imageBoundsSample_cc)
        g.DrawString(Text_ChannelCount, Me.Font, Brushes.Black, imageBoundsChannel_cc)

    End Sub

    ''' <summary>
    ''' Takes 20 px off the height and 5 px off the width. Unlike the header and table bands, there
    ''' is no horizontal inset.
    ''' </summary>
    Protected Overridable Sub CopyClip_TrendPart_ccBounds(ByVal g As Graphics, ByVal imageBounds As Rectangle, ByVal target As PointStreamTrendCopyClipTarget, ByVal xCC As Integer, ByVal yCC As Integer)
        imageBounds.Location += New Point(0, 0)
        imageBounds.Height -= 20
        imageBounds.Width -= 5
        Me.CopyClip_TrendPart(g, imageBounds)
    End Sub

    ''' <summary>
    ''' Splits the band into four areas: a left Y axis, the plot area, a right Y axis (0 px wide
    ''' unless Off_Unique channels exist), and the X axis under the plot. Each area is rendered by
    ''' its own control and pasted in.
    ''' </summary>
    Protected Overridable Sub CopyClip_TrendPart(ByVal g As Graphics, ByVal imageBounds As Rectangle)

        ' If size is empty, do nothing.
        If imageBounds.Height = 0 Then Return
        If imageBounds.Width = 0 Then Return

        g.FillRectangle(Brushes.White, imageBounds)

        If Me._testCopyClipBackColor Then
            g.FillRectangle(Brushes.LightPink, imageBounds)
        End If


        Dim YleftWidth As Integer = CType(Me._ScalingY_Left, DaldatorCarSystemControl).CarSysBounds.Width
        Dim YrightWidth As Integer = IIf(Me.SelectedViewer.OsiChannelCount(UniqueState.Off_Unique) > 0, _
                                   CType(Me._ScalingY_Rght, DaldatorCarSystemControl).CarSysBounds.Width, 0)
        Dim XheightHight As Integer = CType(Me._ScalingX, DaldatorCarSystemControl).CarSysBounds.Height

        ' These 1 px offsets and 2 px size additions make the axis images overlap the plot edges
        ' by one pixel on each side.
        Dim cellBorderYTrend As New Rectangle(1, 0, 2, 0)
        Dim cellBorderXTrend As New Rectangle(0, 1, 0, 2)

        Dim imageBoundsTrend As New Rectangle()
        Dim imageBoundsTrendY_left As New Rectangle()
        Dim imageBoundsTrendY_rght As New Rectangle()
        Dim imageBoundsTrendX As New Rectangle()
        Dim imageBoundsTrendTarget As New Rectangle


        ' Example: a 795 × 790 band with a left axis 60 px wide, no right axis and an X axis 40 px
        ' high. The plot is 735 × 750 at (60,0). The left axis is 60 × 752 at (0,−1). The X axis
        ' is 737 × 40 at (59,751). All of these are then shifted by the band location.
        imageBoundsTrendY_left.Size = New Size(YleftWidth, imageBounds.Height - XheightHight + cellBorderXTrend.Height)
        imageBoundsTrendY_rght.Size = New Size(YrightWidth, imageBounds.Height - XheightHight + cellBorderXTrend.Height)
        imageBoundsTrendX.Size = New Size(imageBounds.Width - YleftWidth - YrightWidth + cellBorderYTrend.Width, XheightHight)
        imageBoundsTrendTarget.Size = New Size(imageBounds.Width - YleftWidth - YrightWidth, imageBounds.Height - XheightHight)

        imageBoundsTrendY_left.Location = New Point(0, 0) - cellBorderXTrend.Location
        imageBoundsTrendTarget.Location = New Point(imageBoundsTrendY_left.Right, 0)
        imageBoundsTrendY_rght.Location = New Point(imageBoundsTrendTarget.Right, 0) - cellBorderXTrend.Location
        imageBoundsTrendX.Location = New Point(imageBoundsTrendY_left.Right, imageBoundsTrendY_left.Bottom) - cellBorderYTrend.Location

        imageBoundsTrendY_left.Offset(imageBounds.Location)
        imageBoundsTrendY_rght.Offset(imageBounds.Location)
        imageBoundsTrendX.Offset(imageBounds.Location)
        imageBoundsTrendTarget.Offset(imageBounds.Location)


        ' Any exception ends this band without being reported. Parts already pasted stay in the
        ' image.
        Try

            Dim imageLogoStream_left As Bitmap = CType(Me._ScalingY_Left, DaldatorCarSystemControl).CopyClip(CUShort(imageBoundsTrendY_left.Width), CUShort(imageBoundsTrendY_left.Height))
            Dim imageLogoStream_rght As Bitmap = CType(Me._ScalingY_Rght, DaldatorCarSystemControl).CopyClip(CUShort(imageBoundsTrendY_rght.Width), CUShort(imageBoundsTrendY_rght.Height))
            Dim imageLogoStreamX As Bitmap = CType(Me._ScalingX, DaldatorCarSystemControl).CopyClip(CUShort(imageBoundsTrendX.Width), CUShort(imageBoundsTrendX.Height))
            Dim imageLogoStreamTarget As Bitmap = CType(Me.SelectedViewer, ICarSystemControl).CopyClip(CUShort(imageBoundsTrendTarget.Width), CUShort(imageBoundsTrendTarget.Height))


            ' The plot is pasted first so the axis images can overlap its edges. Each temporary
            ' bitmap is deleted right after it is drawn.
            If imageLogoStreamTarget IsNot Nothing Then
                g.DrawImage(imageLogoStreamTarget, imageBoundsTrendTarget.Location)
                BitmapEx.Delete(imageLogoStreamTarget)
            End If
            If imageLogoStream_left IsNot Nothing Then
                g.DrawImage(imageLogoStream_left, imageBoundsTrendY_left.Location)
                BitmapEx.Delete(imageLogoStream_left)
            End If
            If imageLogoStream_rght IsNot Nothing Then
                g.DrawImage(imageLogoStream_rght, imageBoundsTrendY_rght.Location)
                BitmapEx.Delete(imageLogoStream_rght)
            End If
            If imageLogoStreamX IsNot Nothing Then
                g.DrawImage(imageLogoStreamX, imageBoundsTrendX.Location)
                BitmapEx.Delete(imageLogoStreamX)
            End If


        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Indents the table by xCC on both sides. An 800 px band becomes 740 px wide, starting at x
    ''' 30.
    ''' </summary>
    Protected Overridable Sub CopyClip_TablePart_ccBounds(ByVal g As Graphics, ByVal imageBounds As Rectangle, ByVal target As PointStreamTrendCopyClipTarget, ByVal xCC As Integer, ByVal yCC As Integer, ByVal addSysmolCell As Boolean)
        imageBounds.Width -= xCC * 2
        imageBounds.Location += New Point(xCC, 0)
        Me.CopyClip_TablePart(g, imageBounds, addSysmolCell)

    End Sub

#End Region


#End Region

    Private Function measureText(ByVal textToMeasure As String, ByVal imageWidth As Integer) As Integer
        Return Me.measureText(textToMeasure, imageWidth, Me.Font)
    End Function
    ''' <summary>
    ''' Splits the text at carriage returns and adds up the wrapped height of each piece. Null or
    ''' empty text measures 0.
    ''' </summary>
    Private Function measureText(ByVal textToMeasure As String, ByVal imageWidth As Integer, ByVal textFont As Font) As Integer
        If String.IsNullOrEmpty(textToMeasure) Then Return 0
        ' Idea if have text width 1451 and image-width is 750, then is text 2-lines hight.      

        ' Text per newline.
        Dim lines As String() = textToMeasure.Split(New Char() {vbCr})

        Dim totalHeight As Integer
        For Each line As String In lines
            ' Replace remaining line break.
            line = line.Replace(vbCrLf, String.Empty)

            totalHeight += Me.measureLine(line, imageWidth, textFont)
        Next line
        Return totalHeight
    End Function
    ''' <summary>
    ''' Finds the smallest line count n for which n × imageWidth is greater than the text width. For
    ''' a width of 1451 and an image 750 wide: 1 × 750 ≤ 1451 so the loop goes on, and 2 × 750 =
    ''' 1500 &gt; 1451 stops it. The result is 2 × the text height.
    ''' </summary>
    Private Function measureLine(ByVal line As String, ByVal imageWidth As Integer, ByVal textFont As Font) As Integer
        Dim textSize As Size = TextRenderer.MeasureText(line, textFont)
        Dim lineCount As Integer = 0
        Do
            lineCount += 1
        Loop While lineCount * imageWidth <= textSize.Width
        Return lineCount * textSize.Height
    End Function

    ''' <summary>
    ''' Reads PagedCopyClipPrint while CopyPrintClip renders pages, SingelCopyClip during CopyClip,
    ''' and None otherwise.
    ''' </summary>
    Public ReadOnly Property CopingMode() As PointStreamTrendCopingMode Implements INTERFACEs.IPointStreamViewerExplorer.CopingMode
        Get
            Return Me._CopingMode
        End Get
    End Property

End Class
