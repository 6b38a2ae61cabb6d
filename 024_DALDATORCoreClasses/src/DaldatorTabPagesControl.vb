' Draws a strip of tabs along the top, below TopMargin, and stacks each page's control in the area
' beneath it, every control sized to PageBounds. Selecting a page brings its control to the front
' and repaints. Pages enter through Add and leave through Remove, which DaldatorTabPage.Close also
' calls, so the _TabPageRemoving veto applies to the close box as well. Tab geometry is recomputed
' from text, image and close-box widths on each paint, hit test and tooltip update rather than
' cached. The language given to SetLanguage is kept and handed to every page, including pages
' added later.
Imports DALDATOR.Core.EventArgs
Imports DALDATOR.Core.INTERFACEs

''' <summary>
''' A row of tabs over one page area. Each DaldatorTabPage shows its control (a viewer) in the page
''' area; a tab shows the page text, image and, when CloseBtnVisible, a close box.
''' </summary>
Public Class DaldatorTabPagesControl
    Inherits Control
    Implements ITabControl, IEnumerable

    ''' <summary>
    ''' _SelectingTabPage fires before the selection changes and cannot stop it;
    ''' _SelectedTabPageChanged fires after the new page is stored.
    ''' </summary>
    Public Event _SelectingTabPage(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event _SelectedTabPageChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event _TabPageAdded(ByVal sender As Object, ByVal e As DaldatorTabPageEventArgs)
    Public Event _TabPageRemoving(ByVal sender As Object, ByVal e As DaldatorTabPageRemovingEventArgs)
    Public Event _TabPageRemoved(ByVal sender As Object, ByVal e As DaldatorTabPageEventArgs)

    Private Const CloseBoxSize As Integer = 12
    ''' <summary>
    ''' The order of this list is the left-to-right order of the tabs and the index space used by
    ''' TabBounds and HitTab.
    ''' </summary>
    Private ReadOnly _pages As New List(Of DaldatorTabPage)
    ''' <summary>
    ''' Either Nothing or a page in _pages; Remove clears or moves it when that page leaves.
    ''' </summary>
    Private _selectedTabPage As DaldatorTabPage
    Private _tabColor As Color = Color.LightSteelBlue
    Private _topMargin As Integer
    Private _language As ILanguage
    Private ReadOnly _toolTip As New ToolTip
    Private _toolTipPage As DaldatorTabPage

    Public Sub New()
        SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.UserPaint, True)
    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            Return _pages.Count
        End Get
    End Property

    Public Property TabColor() As Color
        Get
            Return _tabColor
        End Get
        Set(ByVal value As Color)
            _tabColor = value
            Invalidate()
        End Set
    End Property

    Public Property TopMargin() As Integer
        Get
            Return _topMargin
        End Get
        Set(ByVal value As Integer)
            _topMargin = value
            ' Layout moves every page control to the new PageBounds; the repaint moves the tabs.
            PerformLayout()
            Invalidate()
        End Set
    End Property

    Public Property SelectedTabPage() As DaldatorTabPage
        Get
            Return _selectedTabPage
        End Get
        Set(ByVal value As DaldatorTabPage)
            ' Reselecting the current page raises no events, and a page that was not added here is
            ' ignored without error.
            If value Is _selectedTabPage Then Return
            If value IsNot Nothing AndAlso Not _pages.Contains(value) Then Return
            RaiseEvent _SelectingTabPage(Me, System.EventArgs.Empty)
            _selectedTabPage = value
            ' The previous page's control stays visible; the new one is only brought on top, which
            ' covers it because all page controls share the same bounds.
            If value IsNot Nothing AndAlso value.Control IsNot Nothing Then
                value.Control.Visible = True
                value.Control.BringToFront()
            End If
            Invalidate()
            RaiseEvent _SelectedTabPageChanged(Me, System.EventArgs.Empty)
        End Set
    End Property

    Public Sub Add(ByVal tabPage As DaldatorTabPage)
        ' Null and already added pages are ignored, so a page is never listed twice. Adding does
        ' not select the page.
        If tabPage Is Nothing OrElse _pages.Contains(tabPage) Then Return
        _pages.Add(tabPage)
        tabPage.SetParent(Me)
        AddHandler tabPage._TextChanged, AddressOf tabPage_TextChanged
        If tabPage.Control IsNot Nothing Then
            ' The control fills the page area and, anchored on all sides, resizes with this
            ' control; OnLayout also resets its bounds.
            tabPage.Control.Bounds = PageBounds
            tabPage.Control.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
            Controls.Add(tabPage.Control)
        End If
        If _language IsNot Nothing Then tabPage.SetLanguage(_language)
        Invalidate()
        RaiseEvent _TabPageAdded(Me, New DaldatorTabPageEventArgs(tabPage))
    End Sub

    ''' <summary>
    ''' Removes the page unless a _TabPageRemoving handler cancels; the next page (or the one before)
    ''' becomes selected when the selected page goes.
    ''' </summary>
    Public Function Remove(ByVal tabPage As DaldatorTabPage) As Boolean
        ' The index is taken before the event so that the replacement selection can be chosen by
        ' position afterwards.
        Dim index As Integer = _pages.IndexOf(tabPage)
        If index < 0 Then Return False
        Dim e As New DaldatorTabPageRemovingEventArgs(tabPage)
        RaiseEvent _TabPageRemoving(Me, e)
        If e.Cancel Then Return False
        _pages.RemoveAt(index)
        RemoveHandler tabPage._TextChanged, AddressOf tabPage_TextChanged
        tabPage.SetParent(Nothing)
        ' The page's control is only detached, not disposed; a control that is already disposed is
        ' skipped.
        If tabPage.Control IsNot Nothing AndAlso Not tabPage.Control.IsDisposed Then Controls.Remove(tabPage.Control)
        If tabPage Is _selectedTabPage Then
            ' Clearing first matters: with no page left, assigning Nothing through the property
            ' would return early because it equals the current value, so the change event is
            ' raised directly. Example: with pages A, B, C and B selected, removing B (index 1)
            ' leaves A, C and selects index Min(1, 1) = 1, which is C; removing a selected C
            ' (index 2) selects Min(2, 1) = 1, which is B.
            _selectedTabPage = Nothing
            If _pages.Count > 0 Then
                SelectedTabPage = _pages(Math.Min(index, _pages.Count - 1))
            Else
                RaiseEvent _SelectedTabPageChanged(Me, System.EventArgs.Empty)
            End If
        End If
        Invalidate()
        RaiseEvent _TabPageRemoved(Me, New DaldatorTabPageEventArgs(tabPage))
        Return True
    End Function

    Public Sub SetLanguage(ByVal language As ILanguage)
        _language = language
        For Each page As DaldatorTabPage In _pages
            page.SetLanguage(language)
        Next
    End Sub

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        ' A copy, so a page may close itself while the caller walks the pages.
        Return _pages.ToArray.GetEnumerator
    End Function

    Private Sub tabPage_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Invalidate()
    End Sub

#Region " Layout and drawing "

    Private ReadOnly Property TabHeight() As Integer
        Get
            ' At least 16 pixels, to fit the 16-pixel image, plus 6 pixels of padding; a font 13
            ' pixels high gives 22.
            Return Math.Max(Font.Height, 16) + 6
        End Get
    End Property

    Private ReadOnly Property PageBounds() As Rectangle
        Get
            ' The page area starts below the tab strip, and its height is clamped at 0 when the
            ' control is shorter than the strip.
            Dim top As Integer = _topMargin + TabHeight
            Return New Rectangle(0, top, ClientSize.Width, Math.Max(0, ClientSize.Height - top))
        End Get
    End Property

    ''' <summary>
    ''' Tabs sit side by side from x = 0, so a tab's left edge is the sum of the widths before it;
    ''' widths 50 and 70 put tab 1 at x = 50. A negative index gives Rectangle.Empty.
    ''' </summary>
    Private Function TabBounds(ByVal index As Integer) As Rectangle
        Dim x As Integer = 0
        For i As Integer = 0 To index
            Dim width As Integer = TabWidth(_pages(i))
            If i = index Then Return New Rectangle(x, _topMargin, width, TabHeight)
            x += width
        Next
        Return Rectangle.Empty
    End Function

    Private Function TabWidth(ByVal page As DaldatorTabPage) As Integer
        ' Adds 8 pixels of padding, 18 more for a 16-pixel image and its gap, and CloseBoxSize + 4
        ' for the close box: text 40 wide with both gives 48 + 18 + 16 = 82.
        Dim width As Integer = TextRenderer.MeasureText(If(page.Text, String.Empty), Font).Width + 8
        If page.Image IsNot Nothing Then width += 18
        If page.CloseBtnVisible Then width += CloseBoxSize + 4
        Return width
    End Function

    Private Function CloseBox(ByVal tab As Rectangle) As Rectangle
        ' A 12-pixel square set 4 pixels in from the tab's right edge and centred vertically; in a
        ' tab 22 high it starts 5 pixels below the top.
        Return New Rectangle(tab.Right - CloseBoxSize - 4, tab.Top + (tab.Height - CloseBoxSize) \ 2, CloseBoxSize, CloseBoxSize)
    End Function

    Private Function HitTab(ByVal location As Point) As Integer
        ' Returns -1 when the point is on no tab, for example to the right of the last tab or in
        ' the page area.
        For i As Integer = 0 To _pages.Count - 1
            If TabBounds(i).Contains(location) Then Return i
        Next
        Return -1
    End Function

    Protected Overrides Sub OnLayout(ByVal levent As LayoutEventArgs)
        MyBase.OnLayout(levent)
        For Each page As DaldatorTabPage In _pages
            If page.Control IsNot Nothing Then page.Control.Bounds = PageBounds
        Next
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        Dim g As Graphics = e.Graphics
        g.Clear(BackColor)
        For i As Integer = 0 To _pages.Count - 1
            Dim page As DaldatorTabPage = _pages(i)
            Dim tab As Rectangle = TabBounds(i)
            ' The selected tab gets TabColor and the others a lighter shade of it.
            Dim fill As Color = If(page Is _selectedTabPage, _tabColor, ControlPaint.Light(_tabColor))
            Using brush As New SolidBrush(fill)
                g.FillRectangle(brush, tab)
            End Using
            g.DrawRectangle(SystemPens.ControlDark, tab.X, tab.Y, tab.Width - 1, tab.Height - 1)
            Dim x As Integer = tab.X + 4
            If page.Image IsNot Nothing Then
                g.DrawImage(page.Image, New Rectangle(x, tab.Y + (tab.Height - 16) \ 2, 16, 16))
                x += 18
            End If
            ' TextEndColor, when set, colours the tab text; Color.Empty falls back to ForeColor.
            Dim textColor As Color = If(page.TextEndColor.IsEmpty, ForeColor, page.TextEndColor)
            TextRenderer.DrawText(g, page.Text, Font, New Rectangle(x, tab.Y, tab.Right - x, tab.Height), textColor, TextFormatFlags.VerticalCenter Or TextFormatFlags.Left)
            If page.CloseBtnVisible Then
                Dim box As Rectangle = CloseBox(tab)
                g.DrawLine(SystemPens.ControlText, box.Left + 2, box.Top + 2, box.Right - 2, box.Bottom - 2)
                g.DrawLine(SystemPens.ControlText, box.Left + 2, box.Bottom - 2, box.Right - 2, box.Top + 2)
            End If
        Next
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        Dim index As Integer = HitTab(e.Location)
        If index < 0 Then Return
        Dim page As DaldatorTabPage = _pages(index)
        ' Any mouse button counts. A press on the close box closes the page through Remove, so
        ' _TabPageRemoving handlers can keep it; a press elsewhere on the tab selects the page.
        If page.CloseBtnVisible AndAlso CloseBox(TabBounds(index)).Contains(e.Location) Then
            page.Close()
        Else
            SelectedTabPage = page
        End If
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        Dim index As Integer = HitTab(e.Location)
        Dim page As DaldatorTabPage = If(index < 0, Nothing, _pages(index))
        ' The tooltip text is chosen only when the hovered page changes, so it is not reset on
        ' every move within one tab.
        If page Is _toolTipPage Then Return
        _toolTipPage = page
        If page Is Nothing Then
            _toolTip.SetToolTip(Me, Nothing)
        ElseIf page.CloseBtnVisible AndAlso CloseBox(TabBounds(index)).Contains(e.Location) Then
            _toolTip.SetToolTip(Me, page.CloseToolTipText)
        Else
            _toolTip.SetToolTip(Me, page.ToolTipText)
        End If
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then _toolTip.Dispose()
        MyBase.Dispose(disposing)
    End Sub

#End Region

End Class

''' <summary>
''' One page of a DaldatorTabPagesControl: the control it shows and its tab's text, tooltip, image
''' and close box.
''' </summary>
Public Class DaldatorTabPage
    Inherits TabpageData
    Implements ITabpage

    ''' <summary>
    ''' Set only by Add and Remove of the owning control; Nothing while the page belongs to no
    ''' control.
    ''' </summary>
    Private _parent As DaldatorTabPagesControl
    Private _backup As TabpageData
    Private _closeToolTipText As String = "Close"

    Public Sub New(ByVal control As Control, ByVal text As String, ByVal toolTipText As String, ByVal closeBtnVisible As Boolean, ByVal textEndColor As Color)
        MyBase.New(text, toolTipText, closeBtnVisible, Nothing, Color.Empty, textEndColor)
        Me.Control = control
    End Sub

    Public Overrides ReadOnly Property Parent() As ITabControl
        Get
            Return _parent
        End Get
    End Property

    Friend Sub SetParent(ByVal value As DaldatorTabPagesControl)
        _parent = value
    End Sub

    Friend ReadOnly Property CloseToolTipText() As String
        Get
            Return _closeToolTipText
        End Get
    End Property

    Public Sub SetLanguage(ByVal language As ILanguage)
        ' Resetting first means a Nothing language brings back the default; otherwise the language
        ' lookup falls back to the default text.
        _closeToolTipText = "Close"
        If language IsNot Nothing Then _closeToolTipText = language.Get(Enums.Translate.Close, _closeToolTipText)
    End Sub

    ''' <summary>
    ''' Keeps the tab's text, tooltip, close box, image and colours (while a viewer shows progress
    ''' in them) until Restore puts them back.
    ''' </summary>
    Public Sub Backup() Implements ITabpageBackup.Backup
        Backup(Me)
    End Sub

    Public Sub Backup(ByVal tabPageData As ITabpageData) Implements ITabpageBackup.Backup
        ' Keeps the values in a new TabpageData built from the given data; a second call replaces
        ' the earlier backup.
        _backup = New TabpageData(tabPageData)
    End Sub

    Public Sub Restore() Implements ITabpageBackup.Restore
        ' Without a backup nothing changes. Restoring consumes the backup, so a second Restore
        ' does nothing until Backup is called again.
        If _backup Is Nothing Then Return
        Text = _backup.Text
        ToolTipText = _backup.ToolTipText
        CloseBtnVisible = _backup.CloseBtnVisible
        Image = _backup.Image
        TextStartColor = _backup.TextStartColor
        TextEndColor = _backup.TextEndColor
        _backup = Nothing
        ' The parent is repainted so that the tab shows the restored text, image and colours.
        If _parent IsNot Nothing Then _parent.Invalidate()
    End Sub

    Public Function ClearBackup() As Boolean Implements ITabpageBackup.ClearBackup
        If _backup Is Nothing Then Return False
        _backup = Nothing
        Return True
    End Function

    Public ReadOnly Property BackupSupported() As Boolean Implements ITabpageBackup.BackupSupported
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property BackupAvailable() As Boolean Implements ITabpageBackup.BackupAvailable
        Get
            Return _backup IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Removes the page from its tab control (the control's _TabPageRemoving handlers may refuse).
    ''' </summary>
    Public Function Close() As Boolean
        ' A page that belongs to no control reports False; otherwise the result is Remove's, which
        ' is False when a handler cancels.
        If _parent Is Nothing Then Return False
        Return _parent.Remove(Me)
    End Function

End Class
