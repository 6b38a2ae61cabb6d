' Draws the parts of the copy-to-clipboard image for the trend viewer explorer: a table of channel
' rows, a comment strip, a title/file strip and a page-number strip. It also opens viewers in
' online or demo mode and holds the number format string. For the table, CopyClip_TablePart
' collects header and cell texts from a temporary grid, then calCellsBounds sizes one row of cell
' rectangles to fit the image, and printLine draws every line by shifting those shared rectangles
' down and back. Each `_ccBounds` wrapper narrows the bounds from the left before it calls its
' drawing method. The `_testCopyClipBackColor` flag swaps every part to a coloured background, and
' the comment and file parts also to `_testCopyClipText`.
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Enums
Imports System.Windows.Forms
Imports System.Windows.Forms.VisualStyles
Imports System.Drawing
Imports System.IO.Path
Imports Microsoft.VisualBasic
Partial Public Class DaldatorPointStreamTrendViewerExplorer
    Inherits UserControl
    Implements IPointStreamViewerExplorer

#Region " _DataGridViewRows "



#End Region

#Region " KontrollDevice "

    ''' <summary>
    ''' Builds a text matrix in which row 0 holds the headers and each later row holds one data row,
    ''' keeping only the columns chosen below. It picks one symbol bitmap per data row, finds the
    ''' widest text per column and draws line by line. Bounds with zero width or height draw
    ''' nothing, and no background is painted in that case.
    ''' </summary>
    Protected Overridable Sub CopyClip_TablePart(ByVal g As Graphics, ByVal imageBounds As Rectangle, ByVal addSysmolCell As Boolean)
        '## Arguement Guard
        If imageBounds.Height = 0 Then Exit Sub
        If imageBounds.Width = 0 Then Exit Sub

        '#### Table background
        g.FillRectangle(Brushes.White, imageBounds)
        '-----------------------
        If _testCopyClipBackColor Then
            ' Test mode paints over the white fill so the area covered by this part can be seen.
            g.FillRectangle(Brushes.Yellow, imageBounds)
        End If
        '-----------------------

        '------------------------------------------------------------
        Dim listOfRow_cc As New List(Of List(Of String))
        ' Holds one entry per data row, so the channel of text row i is at index i - 1, because
        ' text row 0 is the header.
        Dim listOfOsiChannel As New List(Of IOsiChannel)
        ' Holds one enum value per kept column, in column order. Later steps index it by cell
        ' position, so it must stay parallel with every text row.
        Dim listOfSpecialColumnNames As New List(Of Enums.PointStreamTrendDataGridViewSpecialColumnName)
        ' Index 0 is the fallback symbol for rows with no matching channel, so this array needs at
        ' least one element.
        Dim symbolArray As Bitmap() = SelectedViewer.SymbolArray
        Dim listOfSymbol As New List(Of Bitmap)
        '### serch for max Length from Cells
        Dim _rowCC As List(Of String)
        ' The temporary grid is placed off screen with an empty size, parented to this control and
        ' given this explorer and language before its columns are read. Using disposes it once the
        ' texts have been copied out.
        Using _DGVTrend As New DaldatorPointStreamTrendViewerDGV
            _DGVTrend.Location = New Point(-1000, -1000)
            _DGVTrend.Size = New Size
            _DGVTrend.Parent = Me
            _DGVTrend.SetExplorer(Me)
            '-------------------------------------------
            _DGVTrend.SetLanguage(Language)
            '---------------------------------
            '## Arguement 
            If _DGVTrend.Columns.Count = 0 Then
                'add a warning to rthe table
                '## Draw
                Using _strFoma As New StringFormat
                    ' The error icon is drawn at the top-left corner. The Offset then Inflate
                    ' steps move the text rectangle's left edge right by twice the icon width and
                    ' reduce its width by the same amount. For example, a 32-pixel icon and a
                    ' width of 400 give a start 64 pixels right and a width of 336.
                    Using _bmp As New Bitmap(My.Resources.Error_32)
                        g.DrawImage(_bmp, imageBounds.Location)
                        '-----------------------
                        imageBounds.Offset(_bmp.Width, 0)
                        imageBounds.Inflate(0 - _bmp.Width, 0)
                        g.DrawString((New ExErrorProgramingException).Message + vbCrLf + "Table cannot be drawn because of DataGridView. It has no columns.", Font, Brushes.Red, imageBounds, _strFoma)
                    End Using
                End Using
                '-----------------------
                Exit Sub
            End If
            '# Language
            _DGVTrend.SetLanguage(Language)
            '#################################################################
            For Each _dgvc As DataGridViewColumn In _DGVTrend.Columns
                Dim _specialColType As Enums.PointStreamTrendDataGridViewSpecialColumnName
                Try
                    ' Enum.Parse throws when DataPropertyName is not a member name (an empty name
                    ' included), and the Catch below then records the column as unknown.
                    _specialColType = CType(Enums.PointStreamTrendDataGridViewSpecialColumnName.Parse(GetType(Enums.PointStreamTrendDataGridViewSpecialColumnName), _dgvc.DataPropertyName), Enums.PointStreamTrendDataGridViewSpecialColumnName)
                    '----------
                    Select Case _specialColType
                        Case Enums.PointStreamTrendDataGridViewSpecialColumnName.Edit
                            Continue For
                        Case Enums.PointStreamTrendDataGridViewSpecialColumnName.SET_LtH, _
                             Enums.PointStreamTrendDataGridViewSpecialColumnName.SET_HtL
                            ' The set columns are kept only when the selected viewer is open in
                            ' Online or Demo mode and are skipped for every other mode.
                            If (SelectedViewer.OpenMode <> OsiOpenMode.Online) AndAlso (SelectedViewer.OpenMode <> OsiOpenMode.Demo) Then
                                Continue For
                            End If
                    End Select
                    '----------
                    listOfSpecialColumnNames.Add(_specialColType)
                    '-----------------
                Catch ex As Exception
                    ' Unknown columns are still kept, all under the same value, so any column
                    ' whose name fails to parse is included.
                    listOfSpecialColumnNames.Add(CType(_constUnknownColumn, Enums.PointStreamTrendDataGridViewSpecialColumnName))
                End Try
            Next
            ' The header row is built with the same parse-and-filter test as the first pass, so it
            ' keeps the same columns in the same order.
            _rowCC = New List(Of String)
            For Each _dgvc As DataGridViewColumn In _DGVTrend.Columns
                '-----------
                Dim _specialColType As Enums.PointStreamTrendDataGridViewSpecialColumnName
                Try
                    _specialColType = CType(Enums.PointStreamTrendDataGridViewSpecialColumnName.Parse(GetType(Enums.PointStreamTrendDataGridViewSpecialColumnName), _dgvc.DataPropertyName), Enums.PointStreamTrendDataGridViewSpecialColumnName)
                Catch ex As Exception
                    _specialColType = CType(_constUnknownColumn, Enums.PointStreamTrendDataGridViewSpecialColumnName)
                End Try
                '-----------
                If listOfSpecialColumnNames.Contains(_specialColType) Then
                    _rowCC.Add(_dgvc.HeaderText)
                End If
            Next
            listOfRow_cc.Add(_rowCC)
            '------------
            Dim _dgvrc As DataGridViewRowCollection = _DataGridViewRows
            ' Rows come from `_DataGridViewRows` when it is set, otherwise from the temporary grid
            ' itself.
            If _dgvrc Is Nothing Then _dgvrc = _DGVTrend.Rows
            '----------
            For Each _dgvr As DataGridViewRow In _dgvrc
                '---------------
                _rowCC = New List(Of String)
                For Each _dgvc As DataGridViewCell In _dgvr.Cells
                    Dim _specialColType As Enums.PointStreamTrendDataGridViewSpecialColumnName
                    '--------------
                    Try
                        ' The column type is looked up through the cell's ColumnIndex, so each
                        ' cell is filtered exactly like its header.
                        _specialColType = CType(Enums.PointStreamTrendDataGridViewSpecialColumnName.Parse(GetType(Enums.PointStreamTrendDataGridViewSpecialColumnName), _DGVTrend.Columns(_dgvc.ColumnIndex).DataPropertyName), Enums.PointStreamTrendDataGridViewSpecialColumnName)
                    Catch ex As Exception
                        _specialColType = CType(_constUnknownColumn, Enums.PointStreamTrendDataGridViewSpecialColumnName)
                    End Try
                    '---------
                    If listOfSpecialColumnNames.Contains(_specialColType) Then
                        Try
                            ' A cell whose Value is Nothing throws here and is shown as "??"
                            ' instead.
                            _rowCC.Add(_dgvc.Value.ToString())
                        Catch ex As Exception
                            _rowCC.Add("??")
                        End Try
                    End If
                Next
                listOfRow_cc.Add(_rowCC)
                '-------------
                ' One entry per data row, Nothing for a row whose tag is not a channel, so the
                ' entries stay aligned with listOfRow_cc.
                listOfOsiChannel.Add(TryCast(_dgvr.Tag, IOsiChannel))
                '------------
                If TypeOf _dgvr.Tag Is IOsiChannel Then
                    ' The symbol is chosen by the channel's position in the unique channel list.
                    ' For example, index 3 with only 3 symbols fails the bound check (3 + 1 > 3)
                    ' and falls back to symbol 0, as does a channel not found (-1).
                    Dim _idxChl As Integer = SelectedViewer.OsiChannels(UniqueState.unique).IndexOf(CType(_dgvr.Tag, IOsiChannel))
                    If _idxChl <> -1 AndAlso (_idxChl + 1) <= symbolArray.Length Then
                        listOfSymbol.Add(symbolArray(_idxChl))
                        Continue For
                    End If
                End If
                '----------
                listOfSymbol.Add(symbolArray(0))
                '------------
            Next
        End Using

        '### Add systbol cell
        If addSysmolCell Then
            ' The symbol column goes first in every row. The header shows `_msgSymbol`, data rows
            ' get an empty string, and the bitmaps themselves come from listOfSymbol at draw time.
            listOfSpecialColumnNames.Insert(0, Enums.PointStreamTrendDataGridViewSpecialColumnName.Symbol)
            listOfRow_cc(0).Insert(0, _msgSymbol)
            For _rowNr_cc As Integer = 1 To listOfRow_cc.Count - 1
                listOfRow_cc(_rowNr_cc).Insert(0, String.Empty)
            Next
        End If
        '------------------------------------------------------------

        Dim widestText2draw As New List(Of String)
        ' `_rowCC` is the same list object as the last entry of listOfRow_cc, so it already
        ' includes any inserted symbol cell and gives the column count.
        For Each s As String In _rowCC
            widestText2draw.Add(String.Empty)
        Next
        For _lineNr_cc As Integer = 0 To listOfRow_cc.Count - 1
            Dim _lineCC As List(Of String) = listOfRow_cc(_lineNr_cc)
            For _cellNr As Integer = 0 To _lineCC.Count - 1
                Dim _text2draw As String = _lineCC(_cellNr)
                '--------------
                Select Case listOfSpecialColumnNames(_cellNr)
                    Case Enums.PointStreamTrendDataGridViewSpecialColumnName.Symbol, _
                    Enums.PointStreamTrendDataGridViewSpecialColumnName.Color, Enums.PointStreamTrendDataGridViewSpecialColumnName.CheckBox
                        If _lineNr_cc = 0 Then
                            _text2draw = _text2draw
                        Else
                            _text2draw = Space(4)
                        End If
                End Select
                '-------------
                Dim _comp_widestText2draw As String = widestText2draw(_cellNr)
                '----------------
                Dim _w_width As Size = TextRenderer.MeasureText(_text2draw, Font)
                Dim _t_width As Size = TextRenderer.MeasureText(_comp_widestText2draw, Font)
                If _w_width.Width > _t_width.Width Then
                    widestText2draw(_cellNr) = _text2draw
                End If
            Next
        Next

        ' The rectangles are computed once for the top line only, and printLine moves them down
        ' for each line.
        Dim cellsBoundArray_cc As Rectangle() = calCellsBounds(imageBounds, widestText2draw.ToArray, listOfSpecialColumnNames.ToArray)
        For _lineNr_cc As Integer = 0 To listOfRow_cc.Count - 1
            ' The header line is drawn in black, and each data line uses its channel's pen colour
            ' when the row tag was a channel.
            Dim textPen As Pen = Pens.Black
            If _lineNr_cc > 0 AndAlso listOfOsiChannel(_lineNr_cc - 1) IsNot Nothing Then
                textPen = listOfOsiChannel(_lineNr_cc - 1).Pen
            End If
            printLine(g, imageBounds, _lineNr_cc, textPen, listOfRow_cc(_lineNr_cc).ToArray, cellsBoundArray_cc, listOfSpecialColumnNames.ToArray, listOfSymbol.ToArray, symbolArray(0))
        Next
        symbolArray = Nothing
    End Sub

    ''' <summary>
    ''' Each column starts as wide as its widest text plus one space. While the row is wider than
    ''' the image, Symbol, Color and CheckBox columns are first forced to 20 pixels, then one pixel
    ''' at a time is taken from the widest of those columns and the CommentText columns. Without a
    ''' CommentText column the loop stops and the row may stay wider than the image. Cells are then
    ''' placed left to right and all given one height.
    ''' </summary>
    Protected Overridable Function calCellsBounds(ByVal imageBounds As Rectangle, ByVal widestTextArray As String(), ByVal specialColumnNameArray As Enums.PointStreamTrendDataGridViewSpecialColumnName()) As Rectangle()
        Dim boundArray_cc As Rectangle() = Nothing
        Array.Resize(boundArray_cc, widestTextArray.Length)
        '--------------------
        For _cellNr As Integer = 0 To boundArray_cc.Length - 1
            With boundArray_cc(_cellNr)
                .Width = TextRenderer.MeasureText(widestTextArray(_cellNr) + " ", Font).Width
            End With
        Next
        '### Change the Widths
        Do
            Dim _rowWidth_cc As Integer = 0
            For Each _rcCell As Rectangle In boundArray_cc
                _rowWidth_cc += _rcCell.Width
            Next
            ' Example: a 300-pixel image with only a 110-pixel comment column beside 120 and 90
            ' pixels totals 320. The comment column then loses one pixel per pass until it reaches
            ' 90 and the row fits.
            If _rowWidth_cc <= imageBounds.Width Then
                Exit Do
            End If
            '----------------
            Dim symbolWidthProcessed As Boolean = False
            Dim minimumWidth As Integer = 20
            For _cellNr As Integer = 0 To boundArray_cc.Length - 1
                Select Case specialColumnNameArray(_cellNr)
                    Case Enums.PointStreamTrendDataGridViewSpecialColumnName.Symbol, Enums.PointStreamTrendDataGridViewSpecialColumnName.Color, Enums.PointStreamTrendDataGridViewSpecialColumnName.CheckBox
                        ' The loop restarts as soon as any icon-like column had to be changed, so
                        ' shrinking further only starts once all of them are at the minimum.
                        symbolWidthProcessed = (boundArray_cc(_cellNr).Width <> minimumWidth)
                        boundArray_cc(_cellNr).Width = minimumWidth
                End Select
                If symbolWidthProcessed Then
                    Continue Do
                End If
            Next
            '--------------------
            Dim _comment_cc As Integer = 0
            For _cellNr As Integer = 0 To boundArray_cc.Length - 1
                Select Case specialColumnNameArray(_cellNr)
                    Case Enums.PointStreamTrendDataGridViewSpecialColumnName.CommentText
                        _comment_cc += 1
                    Case Else
                        _comment_cc = _comment_cc
                End Select
            Next
            ' Only comment columns are allowed to absorb the overflow, so without any the row
            ' keeps its width.
            If _comment_cc <= 0 Then
                Exit Do
            End If
            '-------------------
            Dim _overWidth As Integer = _rowWidth_cc - imageBounds.Width
            Dim _reductionIndex As Integer = -1
            Dim _reductionWidth As Integer = -1
            For _cellNr As Integer = 0 To boundArray_cc.Length - 1
                Select Case specialColumnNameArray(_cellNr)
                    Case Enums.PointStreamTrendDataGridViewSpecialColumnName.Symbol, Enums.PointStreamTrendDataGridViewSpecialColumnName.Color, _
                         Enums.PointStreamTrendDataGridViewSpecialColumnName.CheckBox, _
                         Enums.PointStreamTrendDataGridViewSpecialColumnName.CommentText
                        ' Each pass picks the widest shrinkable column, with the first one winning
                        ' ties.
                        If boundArray_cc(_cellNr).Width > _reductionWidth Then
                            _reductionWidth = boundArray_cc(_cellNr).Width
                            _reductionIndex = _cellNr
                        End If
                End Select
            Next
            '------------------
            If _reductionIndex > -1 Then
                boundArray_cc(_reductionIndex).Width -= 1
                Continue Do
            End If
            '------------------
            Exit Do
            '----------------------
        Loop
        ' Cells touch edge to edge, each one starting at the previous cell's Right.
        For _cellNr As Integer = 0 To boundArray_cc.Length - 1
            If _cellNr = 0 Then
                boundArray_cc(_cellNr).Location = New Point(imageBounds.Left, imageBounds.Top)
            Else
                boundArray_cc(_cellNr).Location = New Point(boundArray_cc(_cellNr - 1).Right, imageBounds.Top)
            End If
        Next
        '-------------------
        Dim cellHight As Integer = TextRenderer.MeasureText(" ", Font).Height
        '---------------------
        For _cellNr As Integer = 0 To boundArray_cc.Length - 1
            ' All cells share one height, the height of a space in the control font plus
            ' `_table_hight_cc`, which printLine multiplies by the line number.
            boundArray_cc(_cellNr).Height = cellHight + _table_hight_cc
        Next

        '-------------------
        Return boundArray_cc
    End Function


    Protected Overridable Sub printLine(ByVal g As Graphics, ByVal imageBounds As Rectangle, ByVal lineNr As Integer, ByVal textPen As Pen, ByVal textArray As String(), ByVal cellsBoundArray As Rectangle(), ByVal specialColumnNameArray As Enums.PointStreamTrendDataGridViewSpecialColumnName(), ByVal symbolArray As Bitmap(), ByVal minusSymbol As Bitmap)
        If cellsBoundArray Is Nothing Then Exit Sub
        If cellsBoundArray.Length = 0 Then Exit Sub
        ' Example: cells 20 pixels high and lineNr 3 give an offset of 60.
        Dim offsetY As Integer = cellsBoundArray(0).Height * lineNr
        For _cellNr As Integer = 0 To cellsBoundArray.Length - 1
            cellsBoundArray(_cellNr).Offset(New Point(0, offsetY))
        Next

        ' One brush in the line's pen colour fills Color cells and draws all text.
        Using _strFormat As New StringFormat, _backBrush As New SolidBrush(textPen.Color)
            _strFormat.LineAlignment = StringAlignment.Center
            For _cellNr As Integer = 0 To textArray.Length - 1
                If lineNr <> 0 Then
                    Select Case specialColumnNameArray(_cellNr)
                        Case Enums.PointStreamTrendDataGridViewSpecialColumnName.Symbol
                            Dim _bmp As Bitmap = symbolArray(lineNr - 1)
                            ' The bitmap is centred in the cell. For example, a 20-pixel cell and
                            ' a 16-pixel image give a 2-pixel inset.
                            Dim _bmpRec As New Rectangle(cellsBoundArray(_cellNr).Location + New Point((cellsBoundArray(_cellNr).Width - _bmp.Width) / 2, (cellsBoundArray(_cellNr).Height - _bmp.Height) / 2), New Size(_bmp.Width, _bmp.Height))
                            g.DrawImage(_bmp, _bmpRec)
                            Continue For
                        Case Enums.PointStreamTrendDataGridViewSpecialColumnName.Color
                            g.FillRectangle(_backBrush, cellsBoundArray(_cellNr))
                            Continue For
                        Case Enums.PointStreamTrendDataGridViewSpecialColumnName.CheckBox
                            Dim _checkBoxState As Boolean = False
                            ' Only text that Boolean.TryParse accepts (True/False, any case)
                            ' becomes a check box. Other text falls through and is drawn as a
                            ' string.
                            If Boolean.TryParse(textArray(_cellNr), _checkBoxState) Then
                                Dim _boxCheckState As CheckBoxState = CType(IIf(_checkBoxState, CheckBoxState.CheckedNormal, CheckBoxState.UncheckedNormal), CheckBoxState)
                                '----------
                                Dim _boxSize As Integer = 13
                                Dim _boxTop As Integer = _boxSize
                                ' The 13-pixel box is centred in the cell the same way as the
                                ' symbol.
                                CheckBoxRenderer.DrawCheckBox(g, cellsBoundArray(_cellNr).Location + New Point((cellsBoundArray(_cellNr).Width - _boxSize) / 2, (cellsBoundArray(_cellNr).Height - _boxTop) / 2), _boxCheckState)
                                Continue For
                                '----------
                            End If
                    End Select
                End If
                '-----------------
                Dim _font As Font = Font
                '----
                If TextRenderer.MeasureText(textArray(_cellNr), Font).Width > cellsBoundArray(_cellNr).Size.Width Then
                    _font = New Font(Font.FontFamily, 8, Font.Style, Font.Unit)
                End If
                Dim _rect As Rectangle = cellsBoundArray(_cellNr)
                g.DrawString(textArray(_cellNr), _font, _backBrush, _rect, _strFormat)
                ' Only the font created above is disposed. The control's own Font must not be.
                If _font IsNot Font Then
                    _font.Dispose()
                End If
                _font = Nothing
            Next
        End Using
        '-------------
        For Each _rect As Rectangle In cellsBoundArray
            ' Cell borders are drawn after the contents so text and fills do not cover them.
            g.DrawRectangle(Pens.Black, _rect)
        Next
        '--------------
        For _cellNr As Integer = 0 To cellsBoundArray.Length - 1
            ' Undoes the shift above so the next call starts from the top-line positions.
            cellsBoundArray(_cellNr).Offset(New Point(0, -offsetY))
        Next
    End Sub

    ''' <summary>
    ''' Moves the left edge right by xCC and reduces the width by the same amount, keeping the right
    ''' edge, then draws the comment there.
    ''' </summary>
    Protected Overridable Sub CopyClip_CommtPart_ccBounds(ByVal g As Graphics, ByVal imageBounds As Rectangle, ByVal target As PointStreamTrendCopyClipTarget, ByVal xCC As Integer, ByVal yCC As Integer, ByVal commentText As String)
        imageBounds.Location += New Point(xCC, 0)
        imageBounds.Width -= xCC
        CopyClip_CommtPart(g, imageBounds, commentText)
    End Sub

    ''' <summary>
    ''' Paints a white background and draws the comment vertically centred. In test mode it uses a
    ''' light-green fill and the test text instead.
    ''' </summary>
    Protected Overridable Sub CopyClip_CommtPart(ByVal g As Graphics, ByVal imageBounds As Rectangle, ByVal commentText As String)
        '## Arguement Guard
        If imageBounds.Height = 0 Then Exit Sub
        If imageBounds.Width = 0 Then Exit Sub

        g.FillRectangle(Brushes.White, imageBounds)
        '-----------------------
        If _testCopyClipBackColor Then
            g.FillRectangle(Brushes.LightGreen, imageBounds)
        End If
        '-----------------------
        '## Draw
        Using _strFoma As New StringFormat
            _strFoma.LineAlignment = StringAlignment.Center
            If _testCopyClipBackColor Then
                g.DrawString(_testCopyClipText, Font, Brushes.Black, imageBounds, _strFoma)
            Else
                g.DrawString(commentText, Font, Brushes.Black, imageBounds, _strFoma)
            End If
        End Using
        '-----------------------
    End Sub

    ''' <summary>
    ''' Moves the left edge right by xCC while keeping the right edge, then draws the title and file
    ''' name part.
    ''' </summary>
    Protected Overridable Sub CopyClip_FilenPart_ccBounds(ByVal g As Graphics, ByVal imageBounds As Rectangle, ByVal target As PointStreamTrendCopyClipTarget, ByVal xCC As Integer, ByVal yCC As Integer)
        imageBounds.Location += New Point(xCC, 0)
        imageBounds.Width -= xCC
        CopyClip_FilenPart(g, imageBounds)
    End Sub

    ''' <summary>
    ''' The text is aligned to the bottom of the bounds. Without a selected viewer the string is
    ''' empty, so only the background is painted.
    ''' </summary>
    Protected Overridable Sub CopyClip_FilenPart(ByVal g As Graphics, ByVal imageBounds As Rectangle)
        '## Arguement Guard
        If imageBounds.Height = 0 Then Exit Sub
        If imageBounds.Width = 0 Then Exit Sub

        g.FillRectangle(Brushes.White, imageBounds)
        '-----------------------
        If _testCopyClipBackColor Then
            g.FillRectangle(Brushes.LightBlue, imageBounds)
        End If
        '-----------------------
        '## Draw
        Using _strFoma As New StringFormat()
            _strFoma.LineAlignment = StringAlignment.Far
            If _testCopyClipBackColor Then
                g.DrawString(_testCopyClipText, Font, Brushes.Black, imageBounds, _strFoma)
            Else
                g.DrawString(copyClip_FilenPart_string2draw, Font, Brushes.Black, imageBounds, _strFoma)
            End If
        End Using
        '-----------------------
    End Sub

    ''' <summary>
    ''' Returns the document name and full file name on two lines, or an empty string when no viewer
    ''' is selected.
    ''' </summary>
    Private ReadOnly Property copyClip_FilenPart_string2draw() As String
        Get
            Dim _title As String = String.Empty
            Dim _name_filename As String = String.Empty

            '----------------
            If SelectedViewer IsNot Nothing Then
                _title = SelectedViewer.CopyClipDocumentName
                _name_filename = SelectedViewer.FullFilename
                Return String.Format("{0}{1}{2}", _title, vbCrLf, _name_filename)
            End If
            '-----------
            Return String.Empty
        End Get
    End Property

    ''' <summary>
    ''' Moves the left edge right by xCC while keeping the right edge, then draws the page number.
    ''' </summary>
    Protected Overridable Sub CopyClip_PagenPart_ccBounds(ByVal g As Graphics, ByVal imageBounds As Rectangle, ByVal target As PointStreamTrendCopyClipTarget, ByVal xCC As Integer, ByVal yCC As Integer, ByVal pageNr As Integer, ByVal pageCount As Integer)
        imageBounds.Location += New Point(xCC, 0)
        imageBounds.Width -= xCC
        CopyClip_PagenPart(g, imageBounds, pageNr, pageCount)
    End Sub

    Protected Overridable Sub CopyClip_PagenPart(ByVal g As Graphics, ByVal imageBounds As Rectangle, ByVal pageNr As Integer, ByVal pageCount As Integer)
        ' A page number below 1 draws nothing at all, not even the background.
        If pageNr < 1 Then Exit Sub
        '## Arguement Guard
        If imageBounds.Height = 0 Then Exit Sub
        If imageBounds.Width = 0 Then Exit Sub
        '## Clear backgraund
        g.FillRectangle(Brushes.White, imageBounds)
        '-----------------------
        If _testCopyClipBackColor Then
            g.FillRectangle(Brushes.Khaki, imageBounds)
        End If
        '-----------------------
        '## Draw
        Using _strFoma As New StringFormat
            ' Draws in the bottom-right corner as "- 2/5 -" for page 2 of 5. pageCount is not
            ' checked against pageNr.
            _strFoma.Alignment = StringAlignment.Far
            _strFoma.LineAlignment = StringAlignment.Far
            '-------------------
            g.DrawString(String.Format("- {0}/{1} -", pageNr, pageCount), Font, Brushes.Black, imageBounds, _strFoma)
        End Using
        '-----------------------
    End Sub

#End Region

#Region " as DEMO dongle "

    Private Sub dispose__viewerDemo(ByVal sender As System.Object)
    End Sub

    ''' <summary>
    ''' Rejects Nothing, then opens a demo viewer for the file. MyClass calls this class's
    ''' OpenViewer even when a subclass overrides it.
    ''' </summary>
    Public Overridable Function LoadDemoFileAsync(ByVal fullFilename As String) As DALDATOR.Core.INTERFACEs.IPointStreamViewerOffline Implements DALDATOR.Core.INTERFACEs.IPointStreamViewerExplorer.LoadDemoFileAsync
        If fullFilename Is Nothing Then Throw New ExNullParamException("fullFilename")
        '#### Return
        Return MyClass.OpenViewer(fullFilename)
    End Function

    ''' <summary>
    ''' Rejects Nothing, then opens a demo viewer from the demo data through this class's own
    ''' OpenViewer.
    ''' </summary>
    Public Overridable Function LoadDemoFileAsync(ByVal demoData As OsiDemoData) As DALDATOR.Core.INTERFACEs.IPointStreamViewerOffline Implements DALDATOR.Core.INTERFACEs.IPointStreamViewerExplorer.LoadDemoFileAsync
        If demoData Is Nothing Then Throw New ExNullParamException("demoData")
        '#### Return
        Return MyClass.OpenViewer(demoData)
    End Function

    ''' <summary>
    ''' Creates an online viewer core, adds it with the tab settings read through the data's
    ''' OsiOpenData view, then opens it with the data. The CType calls throw InvalidCastException if
    ''' the objects do not support those types.
    ''' </summary>
    Public Overridable Function OpenViewer(ByVal onlineData As OsiOnlineData) As IPointStreamViewerOffline Implements IPointStreamViewerExplorer.OpenViewer
        If onlineData Is Nothing Then Throw New ExNullParamException("onlineData")
        '------
        Dim _viewer As IPointStreamViewerOffline = MyClass.AddViewer(createViewercore(OsiOpenMode.Online), CType(onlineData, OsiOpenData).TabpageSettings)
        '-------------
        CType(_viewer, IOsiControl).Open(onlineData)
        '-------------
        Return _viewer
    End Function

    ''' <summary>
    ''' The tab title is the file name followed by "(Demo)", for example "trend.dat (Demo)". The
    ''' added viewer must be an IPointStreamViewerDemo, because its own LoadDemoFileAsync loads the
    ''' file.
    ''' </summary>
    Public Overridable Function OpenViewer(ByVal demoFullFilename As String) As IPointStreamViewerOffline Implements IPointStreamViewerExplorer.OpenViewer
        '------
        Dim _viewer As IPointStreamViewerDemo = CType(MyClass.AddViewer(createViewercore(OsiOpenMode.Demo), String.Format("{0} ({1})", System.IO.Path.GetFileName(demoFullFilename), "Demo"), demoFullFilename), IPointStreamViewerDemo)
        '-------------
        _viewer.LoadDemoFileAsync(demoFullFilename)
        '-------------
        Return _viewer
    End Function

    ''' <summary>
    ''' Creates a demo viewer core, adds it with the data's tab settings, and opens it with the demo
    ''' data.
    ''' </summary>
    Public Overridable Function OpenViewer(ByVal demoData As OsiDemoData) As IPointStreamViewerOffline Implements IPointStreamViewerExplorer.OpenViewer
        If demoData Is Nothing Then Throw New ExNullParamException("offlineData")
        '------
        Dim _viewer As IPointStreamViewerDemo = CType(MyClass.AddViewer(createViewercore(OsiOpenMode.Demo), CType(demoData, OsiOpenData).TabpageSettings), IPointStreamViewerDemo)
        '-------------
        _viewer.Open(demoData)
        '-------------
        Return _viewer
    End Function


#End Region

#Region " DoubleFormat "

    ''' <summary>
    ''' Sets the default format "0.00" through MyClass, so a subclass override of SetDoubleFormat is
    ''' not called here.
    ''' </summary>
    Private Sub ctrDoubleFormat()

        MyClass.SetDoubleFormat("0.00")
    End Sub

    ''' <summary>
    ''' Stores the format string as given, without checking it.
    ''' </summary>
    Public Overridable Sub SetDoubleFormat(ByVal value As String) Implements INTERFACEs.IPointStreamViewerExplorer.SetDoubleFormat
        _DoubleFormat = value
    End Sub

    Public ReadOnly Property DoubleFormat() As String Implements IPointStreamViewerExplorer.DoubleFormat
        Get
            '#### Return
            Return _DoubleFormat
        End Get
    End Property


#End Region


    Private WithEvents _explorer_focus As IPointStreamViewerExplorer
End Class
