' Defines the menu and toolbar entries that drive a measurement chart view, plus a few blue label
' items that head groups of those entries. The zoom entries derive from
' ToolMenuItemCarSystemZoomcore and hand their work to ZoomControl: the item reads a "...Possible"
' or state property to enable or check itself, then calls a Set... member and redraws only when
' that call returns True. The remaining items derive from ToolMenuItemCarSystemcore and read or
' flip flags on OsiControl, the online viewer or the viewer, then refresh. Several classes inherit
' from a sibling item rather than from the core class (ZoomOut from ZoomIn; Stepped, MarkPoints
' and SameScalingOn from RangeXcounted; SameScalingOff from SameScalingOn), so a base override's
' logic also runs for the subclass whenever that subclass calls MyBase. The label classes set
' their caption only in a _LanguageChanged handler, which falls back to English when no language
' is set.
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.EventArgs

''' <summary>
''' Menu item whose checked state mirrors ZoomControl.ZoomYenabled; activating it reads
''' ZoomControl.SetZoomYenabled and redraws the control when that read returns True.
''' </summary>
Public Class ToolMenuItemCarSystemZoomY
    Inherits DALDATOR.Core.Classes.ToolMenuItemCarSystemZoomcore

    ' Zusammenfassung:
    '     Initializes a new toolmenu item with default settings.
    Public Sub New()
        MyBase.New()
    End Sub

    ' Zusammenfassung:
    '     Initializes a new toolmenu item with default settings. ZoomControl is initialized with
    'the given CarSystemControl.
    Public Sub New(ByVal carSystem As ICarSystem)
        MyBase.New(carSystem)
    End Sub

    ' Zusammenfassung:
    '     Initializes a new toolmenu item with default settings. ZoomControl is initialized with
    'the given explorer.
    Public Sub New(ByVal explorer As IPointStreamViewerExplorer)
        MyBase.New(explorer)
    End Sub

    ''' <summary>
    ''' Each item class pairs a 16-pixel resource image, a shortcut, an English caption (ItemText)
    ''' and a translation key (ItemTranslate); these are fixed per class and never change at run
    ''' time.
    ''' </summary>
    Public Overrides ReadOnly Property ItemImage() As System.Drawing.Bitmap
        Get
            Return My.Resources.ZoomH_16
        End Get
    End Property

    ''' <summary>
    ''' Keys is a flags enum, so Or merges the Control modifier with the Y key code into a single
    ''' shortcut value (Ctrl+Y).
    ''' </summary>
    Public Overrides ReadOnly Property ItemShortCutKeys() As System.Windows.Forms.Keys
        Get
            Return CType(System.Windows.Forms.Keys.Control, System.Windows.Forms.Keys) Or CType(System.Windows.Forms.Keys.Y, System.Windows.Forms.Keys)
        End Get
    End Property

    ''' <summary>
    ''' The English caption stays next to the ItemTranslate key below, so both should be changed
    ''' together when the wording changes.
    ''' </summary>
    Public Overrides ReadOnly Property ItemText() As String
        Get
            Return "Zoom vertical"
        End Get
    End Property

    Public Overrides ReadOnly Property ItemTranslate() As DALDATOR.Core.Enums.Translate
        Get
            Return DALDATOR.Core.Enums.Translate.MenuZoomVertical
        End Get
    End Property

    ''' <summary>
    ''' The check mark shows whether vertical zoom is currently enabled on ZoomControl; the item has
    ''' no FunctionEnabled override, so its enabled state comes entirely from the zoom core class.
    ''' </summary>
    Public Overrides ReadOnly Property FunctionChecked() As Boolean
        Get
            Return ZoomControl.ZoomYenabled
        End Get
    End Property

    ''' <summary>
    ''' SetZoomYenabled takes no argument here; only a True result leads to a Refresh, so a False
    ''' result leaves the display untouched.
    ''' </summary>
    Public Overrides Sub FunctionMethod()
        If ZoomControl.SetZoomYenabled = True Then
            ZoomControl.Refresh()
        End If
    End Sub
End Class

''' <summary>
''' Zoom-in item; ToolMenuItemCarSystemZoomOut inherits from it, so the FunctionEnabled getter below
''' also runs as the base step of the zoom-out item.
''' </summary>
Public Class ToolMenuItemCarSystemZoomIn
    Inherits DALDATOR.Core.Classes.ToolMenuItemCarSystemZoomcore

    ' Zusammenfassung:
    '     Initializes a new toolmenu item with default settings.
    Public Sub New()
        MyBase.New()
    End Sub

    ' Zusammenfassung:
    '     Initializes a new toolmenu item with default settings. ZoomControl is initialized with
    'the given CarSystemControl.
    Public Sub New(ByVal carSystem As ICarSystem)
        MyBase.New(carSystem)
    End Sub

    ' Zusammenfassung:
    '     Initializes a new toolmenu item with default settings. ZoomControl is initialized with
    'the given explorer.
    Public Sub New(ByVal explorer As IPointStreamViewerExplorer)
        MyBase.New(explorer)
    End Sub

    Public Overrides ReadOnly Property ItemImage() As System.Drawing.Bitmap
        Get
            Return My.Resources.ZoomIn_16
        End Get
    End Property

    Public Overrides ReadOnly Property ItemShortCutKeys() As System.Windows.Forms.Keys
        Get
            ' Keys.Add is the numeric keypad plus key, so the shortcut is Ctrl+Num+; the zoom-out
            ' item pairs it with Keys.Subtract.
            Return CType(System.Windows.Forms.Keys.Control, System.Windows.Forms.Keys) Or CType(System.Windows.Forms.Keys.Add, System.Windows.Forms.Keys)
        End Get
    End Property

    Public Overrides ReadOnly Property ItemText() As String
        Get
            Return "Zoom +"
        End Get
    End Property

    Public Overrides ReadOnly Property ItemTranslate() As DALDATOR.Core.Enums.Translate
        Get
            Return DALDATOR.Core.Enums.Translate.MenuZoomPlus
        End Get
    End Property

    ''' <summary>
    ''' The core class's FunctionEnabled is consulted first and can veto the item; only after that
    ''' does zoom-in availability matter.
    ''' </summary>
    Public Overrides ReadOnly Property FunctionEnabled() As Boolean
        Get
            If MyBase.FunctionEnabled = False Then Return False
            ' ZoomOut's FunctionEnabled calls MyBase.FunctionEnabled, which lands here. Without
            ' this type test, zoom-out would be disabled whenever ZoomInPossible is False. Trace
            ' for a ZoomOut instance: the core class returns True, this line returns True, and
            ' ZoomOut then decides on ZoomOutPossible alone.
            If TypeOf Me Is ToolMenuItemCarSystemZoomOut Then Return True
            Return ZoomControl.ZoomInPossible
        End Get
    End Property

    Public Overrides Sub FunctionMethod()
        ' The step is the fixed factor 0.1; SetZoomIn reports whether the zoom changed, and only
        ' then is the control repainted.
        If ZoomControl.SetZoomIn(0.1) = True Then
            ZoomControl.Refresh()
        End If
    End Sub
End Class

''' <summary>
''' Overrides every item property from the zoom-in class; its FunctionEnabled still runs the zoom-in
''' getter through MyBase, which passes straight through for this type.
''' </summary>
Public Class ToolMenuItemCarSystemZoomOut
    Inherits DALDATOR.Core.Classes.ToolMenuItemCarSystemZoomIn

    ' Zusammenfassung:
    '     Initializes a new toolmenu item with default settings.
    Public Sub New()
        MyBase.New()
    End Sub

    ' Zusammenfassung:
    '     Initializes a new toolmenu item with default settings. ZoomControl is initialized with
    'the given CarSystemControl.
    Public Sub New(ByVal carSystem As ICarSystem)
        MyBase.New(carSystem)
    End Sub

    ' Zusammenfassung:
    '     Initializes a new toolmenu item with default settings. ZoomControl is initialized with
    'the given explorer.
    Public Sub New(ByVal explorer As IPointStreamViewerExplorer)
        MyBase.New(explorer)
    End Sub

    Public Overrides ReadOnly Property ItemImage() As System.Drawing.Bitmap
        Get
            Return My.Resources.ZoomOut_16
        End Get
    End Property

    Public Overrides ReadOnly Property ItemShortCutKeys() As System.Windows.Forms.Keys
        Get
            Return CType(System.Windows.Forms.Keys.Control, System.Windows.Forms.Keys) Or CType(System.Windows.Forms.Keys.Subtract, System.Windows.Forms.Keys)
        End Get
    End Property

    Public Overrides ReadOnly Property ItemText() As String
        Get
            Return "Zoom -"
        End Get
    End Property

    Public Overrides ReadOnly Property ItemTranslate() As DALDATOR.Core.Enums.Translate
        Get
            Return DALDATOR.Core.Enums.Translate.MenuZoomMinus
        End Get
    End Property

    Public Overrides ReadOnly Property FunctionEnabled() As Boolean
        Get
            ' MyBase here is ToolMenuItemCarSystemZoomIn, whose getter applies the core class
            ' check and then returns True for this type, so in practice only the core veto and
            ' ZoomOutPossible decide.
            If MyBase.FunctionEnabled = False Then Return False
            Return ZoomControl.ZoomOutPossible
        End Get
    End Property

    Public Overrides Sub FunctionMethod()
        ' Uses the same 0.1 step as zoom-in and repaints only when SetZoomOut returns True.
        If ZoomControl.SetZoomOut(0.1) = True Then
            ZoomControl.Refresh()
        End If
    End Sub
End Class

''' <summary>
''' Moves the X range of the zoomed view forward by a fixed step; enabled only while ZoomControl
''' reports that a forward step is possible.
''' </summary>
Public Class ToolMenuItemCarSystemZoomStepforward
    Inherits DALDATOR.Core.Classes.ToolMenuItemCarSystemZoomcore

    ' Zusammenfassung:
    '     Initializes a new toolmenu item with default settings.
    Public Sub New()
        MyBase.New()
    End Sub

    ' Zusammenfassung:
    '     Initializes a new toolmenu item with default settings. ZoomControl is initialized with
    'the given CarSystemControl.
    Public Sub New(ByVal carSystem As ICarSystem)
        MyBase.New(carSystem)
    End Sub

    ' Zusammenfassung:
    '     Initializes a new toolmenu item with default settings. ZoomControl is initialized with
    'the given explorer.
    Public Sub New(ByVal explorer As IPointStreamViewerExplorer)
        MyBase.New(explorer)
    End Sub

    Public Overrides ReadOnly Property ItemImage() As System.Drawing.Bitmap
        Get
            Return My.Resources.Forward_16
        End Get
    End Property

    Public Overrides ReadOnly Property ItemShortCutKeys() As System.Windows.Forms.Keys
        Get
            ' With the standard Keys values, LButton (1), RButton (2), MButton (4) and Space (32)
            ' OR together to 39, which is Keys.Right, so the shortcut works out to Ctrl+Right
            ' arrow.
            Return CType(System.Windows.Forms.Keys.Control, System.Windows.Forms.Keys) Or CType(System.Windows.Forms.Keys.LButton, System.Windows.Forms.Keys) Or CType(System.Windows.Forms.Keys.RButton, System.Windows.Forms.Keys) Or CType(System.Windows.Forms.Keys.MButton, System.Windows.Forms.Keys) Or CType(System.Windows.Forms.Keys.Space, System.Windows.Forms.Keys)
        End Get
    End Property

    Public Overrides ReadOnly Property ItemText() As String
        Get
            Return "Vertical step forward"
        End Get
    End Property

    Public Overrides ReadOnly Property ItemTranslate() As DALDATOR.Core.Enums.Translate
        Get
            Return DALDATOR.Core.Enums.Translate.MenuZoomStepforward
        End Get
    End Property

    Public Overrides ReadOnly Property FunctionEnabled() As Boolean
        Get
            If MyBase.FunctionEnabled = False Then Return False
            Return ZoomControl.RangeXzoomStepForwardPossible
        End Get
    End Property

    Public Overrides Sub FunctionMethod()
        ' The step argument is 0.25, larger than the 0.1 zoom factor; Refresh runs only when the
        ' range actually moved.
        If ZoomControl.SetRangeXzoomStepForward(0.25) = True Then
            ZoomControl.Refresh()
        End If
    End Sub
End Class

''' <summary>
''' Counterpart of the step-forward item: it moves the X range backward and checks the
''' RangeXzoomStepBackwordPossible property, whose spelling must match the ZoomControl member.
''' </summary>
Public Class ToolMenuItemCarSystemZoomStepbackward
    Inherits DALDATOR.Core.Classes.ToolMenuItemCarSystemZoomcore

    ' Zusammenfassung:
    '     Initializes a new toolmenu item with default settings.
    Public Sub New()
        MyBase.New()
    End Sub

    ' Zusammenfassung:
    '     Initializes a new toolmenu item with default settings. ZoomControl is initialized with
    'the given CarSystemControl.
    Public Sub New(ByVal carSystem As ICarSystem)
        MyBase.New(carSystem)
    End Sub

    ' Zusammenfassung:
    '     Initializes a new toolmenu item with default settings. ZoomControl is initialized with
    'the given explorer.
    Public Sub New(ByVal explorer As IPointStreamViewerExplorer)
        MyBase.New(explorer)
    End Sub

    Public Overrides ReadOnly Property ItemImage() As System.Drawing.Bitmap
        Get
            Return My.Resources.Backward_16
        End Get
    End Property

    Public Overrides ReadOnly Property ItemShortCutKeys() As System.Windows.Forms.Keys
        Get
            ' LButton (1) OR MButton (4) OR Space (32) gives 37, which is Keys.Left, so this is
            ' Ctrl+Left arrow.
            Return CType(System.Windows.Forms.Keys.Control, System.Windows.Forms.Keys) Or CType(System.Windows.Forms.Keys.LButton, System.Windows.Forms.Keys) Or CType(System.Windows.Forms.Keys.MButton, System.Windows.Forms.Keys) Or CType(System.Windows.Forms.Keys.Space, System.Windows.Forms.Keys)
        End Get
    End Property

    Public Overrides ReadOnly Property ItemText() As String
        Get
            Return "Vertical step backward"
        End Get
    End Property

    Public Overrides ReadOnly Property ItemTranslate() As DALDATOR.Core.Enums.Translate
        Get
            Return DALDATOR.Core.Enums.Translate.MenuZoomStepbackward
        End Get
    End Property

    Public Overrides ReadOnly Property FunctionEnabled() As Boolean
        Get
            If MyBase.FunctionEnabled = False Then Return False
            Return ZoomControl.RangeXzoomStepBackwordPossible
        End Get
    End Property

    Public Overrides Sub FunctionMethod()
        ' Same 0.25 step as the forward item, so one forward step followed by one backward step
        ' uses equal step sizes.
        If ZoomControl.SetRangeXzoomStepBackword(0.25) = True Then
            ZoomControl.Refresh()
        End If
    End Sub
End Class

''' <summary>
''' Steps the Y range up by 0.25 via ZoomControl, enabled only while RangeYzoomStepUpPossible is
''' True.
''' </summary>
Public Class ToolMenuItemCarSystemZoomStepup
    Inherits DALDATOR.Core.Classes.ToolMenuItemCarSystemZoomcore

    ' Zusammenfassung:
    '     Initializes a new toolmenu item with default settings.
    Public Sub New()
        MyBase.New()
    End Sub

    ' Zusammenfassung:
    '     Initializes a new toolmenu item with default settings. ZoomControl is initialized with
    'the given CarSystemControl.
    Public Sub New(ByVal carSystem As ICarSystem)
        MyBase.New(carSystem)
    End Sub

    ' Zusammenfassung:
    '     Initializes a new toolmenu item with default settings. ZoomControl is initialized with
    'the given explorer.
    Public Sub New(ByVal explorer As IPointStreamViewerExplorer)
        MyBase.New(explorer)
    End Sub

    Public Overrides ReadOnly Property ItemImage() As System.Drawing.Bitmap
        Get
            Return My.Resources.Up_16
        End Get
    End Property

    Public Overrides ReadOnly Property ItemShortCutKeys() As System.Windows.Forms.Keys
        Get
            ' RButton (2) OR MButton (4) OR Space (32) gives 38, which is Keys.Up, so this is
            ' Ctrl+Up arrow.
            Return CType(System.Windows.Forms.Keys.Control, System.Windows.Forms.Keys) Or CType(System.Windows.Forms.Keys.RButton, System.Windows.Forms.Keys) Or CType(System.Windows.Forms.Keys.MButton, System.Windows.Forms.Keys) Or CType(System.Windows.Forms.Keys.Space, System.Windows.Forms.Keys)
        End Get
    End Property

    Public Overrides ReadOnly Property ItemText() As String
        Get
            Return "Horizontal step up"
        End Get
    End Property

    Public Overrides ReadOnly Property ItemTranslate() As DALDATOR.Core.Enums.Translate
        Get
            Return DALDATOR.Core.Enums.Translate.MenuZoomStepup
        End Get
    End Property

    Public Overrides ReadOnly Property FunctionEnabled() As Boolean
        Get
            If MyBase.FunctionEnabled = False Then Return False
            Return ZoomControl.RangeYzoomStepUpPossible
        End Get
    End Property

    Public Overrides Sub FunctionMethod()
        If ZoomControl.SetRangeYzoomStepUp(0.25) = True Then
            ZoomControl.Refresh()
        End If
    End Sub
End Class

''' <summary>
''' Steps the Y range down by 0.25, the mirror of the step-up item.
''' </summary>
Public Class ToolMenuItemCarSystemZoomStepdown
    Inherits DALDATOR.Core.Classes.ToolMenuItemCarSystemZoomcore

    ' Zusammenfassung:
    '     Initializes a new toolmenu item with default settings.
    Public Sub New()
        MyBase.New()
    End Sub

    ' Zusammenfassung:
    '     Initializes a new toolmenu item with default settings. ZoomControl is initialized with
    'the given CarSystemControl.
    Public Sub New(ByVal carSystem As ICarSystem)
        MyBase.New(carSystem)
    End Sub

    ' Zusammenfassung:
    '     Initializes a new toolmenu item with default settings. ZoomControl is initialized with
    'the given explorer.
    Public Sub New(ByVal explorer As IPointStreamViewerExplorer)
        MyBase.New(explorer)
    End Sub

    Public Overrides ReadOnly Property ItemImage() As System.Drawing.Bitmap
        Get
            Return My.Resources.Down_16
        End Get
    End Property

    Public Overrides ReadOnly Property ItemShortCutKeys() As System.Windows.Forms.Keys
        Get
            ' Back (8) OR Space (32) gives 40, which is Keys.Down, so this is Ctrl+Down arrow.
            Return CType(System.Windows.Forms.Keys.Control, System.Windows.Forms.Keys) Or CType(System.Windows.Forms.Keys.Back, System.Windows.Forms.Keys) Or CType(System.Windows.Forms.Keys.Space, System.Windows.Forms.Keys)
        End Get
    End Property

    Public Overrides ReadOnly Property ItemText() As String
        Get
            Return "Horizontal step down"
        End Get
    End Property

    Public Overrides ReadOnly Property ItemTranslate() As DALDATOR.Core.Enums.Translate
        Get
            Return DALDATOR.Core.Enums.Translate.MenuZoomStepdown
        End Get
    End Property

    Public Overrides ReadOnly Property FunctionEnabled() As Boolean
        Get
            If MyBase.FunctionEnabled = False Then Return False
            Return ZoomControl.RangeYzoomStepDownPossible
        End Get
    End Property

    Public Overrides Sub FunctionMethod()
        If ZoomControl.SetRangeYzoomStepDown(0.25) = True Then
            ZoomControl.Refresh()
        End If
    End Sub
End Class

''' <summary>
''' Returns the zoom to the whole data range through ShowTotalClip.
''' </summary>
Public Class ToolMenuItemCarSystemShowTotalView
    Inherits DALDATOR.Core.Classes.ToolMenuItemCarSystemZoomcore

    ' Zusammenfassung:
    '     Initializes a new toolmenu item with default settings.
    Public Sub New()
        MyBase.New()
    End Sub

    ' Zusammenfassung:
    '     Initializes a new toolmenu item with default settings. ZoomControl is initialized with
    'the given CarSystemControl.
    Public Sub New(ByVal carSystem As ICarSystem)
        MyBase.New(carSystem)
    End Sub

    ' Zusammenfassung:
    '     Initializes a new toolmenu item with default settings. ZoomControl is initialized with
    'the given explorer.
    Public Sub New(ByVal explorer As IPointStreamViewerExplorer)
        MyBase.New(explorer)
    End Sub

    Public Overrides ReadOnly Property ItemImage() As System.Drawing.Bitmap
        Get
            Return My.Resources.TotalView_16
        End Get
    End Property

    Public Overrides ReadOnly Property ItemShortCutKeys() As System.Windows.Forms.Keys
        Get
            Return CType(System.Windows.Forms.Keys.Control, System.Windows.Forms.Keys) Or CType(System.Windows.Forms.Keys.T, System.Windows.Forms.Keys)
        End Get
    End Property

    Public Overrides ReadOnly Property ItemText() As String
        Get
            Return "Total view"
        End Get
    End Property

    Public Overrides ReadOnly Property ItemTranslate() As DALDATOR.Core.Enums.Translate
        Get
            Return DALDATOR.Core.Enums.Translate.MenuTotalView
        End Get
    End Property

    Public Overrides ReadOnly Property FunctionEnabled() As Boolean
        Get
            If MyBase.FunctionEnabled = False Then Return False
            ' Enabled only while the view is zoomed; the IsNot Nothing test runs before Zoomed is
            ' read, and AndAlso keeps Zoomed from being read on a missing control.
            Return (ZoomControl IsNot Nothing) AndAlso (ZoomControl.Zoomed)
        End Get
    End Property

    Public Overrides Sub FunctionMethod()
        ' ShowTotalClip is read without arguments; a True result triggers the redraw.
        If ZoomControl.ShowTotalClip = True Then
            ZoomControl.Refresh()
        End If
    End Sub
End Class

''' <summary>
''' Non-clickable caption label that heads the measured-values group in the menu.
''' </summary>
Public Class ToolStripLabelCarSystemMeasuredValues
    Inherits ToolMenuLabelBase

    ''' <summary>
    ''' The blue fore color sets these labels apart from clickable items; PerformLanguageChanged is
    ''' called in the constructor because the caption is assigned only by the _LanguageChanged
    ''' handler.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.ForeColor = System.Drawing.Color.Blue
        PerformLanguageChanged()
    End Sub


    ''' <summary>
    ''' Left empty because the label has no enabled or checked state to sync.
    ''' </summary>
    Public Overrides Sub SetState()

    End Sub


    ''' <summary>
    ''' A Nothing language gives the English caption; otherwise Language.Get looks up
    ''' MenuChartYmeasure, with the same English text as its default.
    ''' </summary>
    Private Sub ToolMenuItemCarSystemFileOpen__LanguageChanged(ByVal sender As Object, ByVal e As LanguageChangedEventArgs) Handles MyBase._LanguageChanged
        If e.Language Is Nothing Then
            Me.Text = "Measured values"
        Else
            Me.Text = Language.Get(DALDATOR.Core.Enums.Translate.MenuChartYmeasure, "Measured values")
        End If

    End Sub

End Class

''' <summary>
''' Toggles the counted X-axis mode on OsiControl. Stepped, mark-points and same-scaling items
''' inherit from this class, so its FunctionEnabled also applies to any of them that does not
''' override it.
''' </summary>
Public Class ToolMenuItemCarSystemRangeXcounted
    Inherits ToolMenuItemCarSystemcore

    ' Zusammenfassung:
    '     Initializes a new toolmenu item with default settings.
    Public Sub New()
        MyBase.New()
    End Sub

    ' Zusammenfassung:
    '     Initializes a new toolmenu item with default settings. OsiControl is initialized with
    'the given OsiControl.
    Public Sub New(ByVal osiControl As IOsiControl)
        ' Passes Nothing as the second argument of the core constructor; the explorer overload
        ' below does the same.
        MyBase.New(osiControl, Nothing)
    End Sub

    ' Zusammenfassung:
    '     Initializes a new toolmenu item with default settings. OsiControl is initialized with
    'the given explorer.
    Public Sub New(ByVal explorer As IPointStreamViewerExplorer)
        MyBase.New(explorer, Nothing)
    End Sub

    Public Overrides ReadOnly Property ItemImage() As System.Drawing.Bitmap
        Get
            Return My.Resources.Counted_16
        End Get
    End Property

    Public Overrides ReadOnly Property ItemShortCutKeys() As System.Windows.Forms.Keys
        Get
            Return CType(System.Windows.Forms.Keys.Control, System.Windows.Forms.Keys) Or CType(System.Windows.Forms.Keys.Shift, System.Windows.Forms.Keys) Or CType(System.Windows.Forms.Keys.C, System.Windows.Forms.Keys)
        End Get
    End Property

    Public Overrides ReadOnly Property ItemText() As String
        Get
            Return "Counted"
        End Get
    End Property

    Public Overrides ReadOnly Property ItemTranslate() As DALDATOR.Core.Enums.Translate
        Get
            Return DALDATOR.Core.Enums.Translate.MenuCounted
        End Get
    End Property


    ''' <summary>
    ''' The item is reported as supported only when an OsiControl is attached.
    ''' </summary>
    Public Overrides ReadOnly Property Supported() As Boolean
        Get
            Return (Not OsiControl Is Nothing)
        End Get
    End Property

    ''' <summary>
    ''' Returns False when there are no channels, when online data is present (except for the
    ''' Stepped subclass), or when an attached viewer is still loading; in every other case it
    ''' returns True.
    ''' </summary>
    Public Overrides ReadOnly Property FunctionEnabled() As Boolean
        Get
            If OsiControl.OsiChannels.Count = 0 Then Return False
            If Not OsiControl.OnlineData Is Nothing Then
                ' ToolMenuItemCarSystemRangeXstepped does not override FunctionEnabled, so this
                ' exception keeps the stepped item usable with online data while the counted item
                ' is disabled.
                If Not TypeOf Me Is ToolMenuItemCarSystemRangeXstepped Then Return False
            End If
            Select Case OsiControl.OpenMode
                Case Enums.OsiOpenMode.open
                    If OsiControl.OsiChannel(0).PointCount = 0 Then
                    End If
                Case Enums.OsiOpenMode.import
                Case Enums.OsiOpenMode.new_
            End Select
            ' The Not Nothing check runs first, so an item with no viewer skips the loading test
            ' and stays enabled.
            If (Not Viewer Is Nothing) AndAlso (Viewer.IsLoading = True) Then Return False
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property FunctionChecked() As Boolean
        Get
            ' The check mark reflects the current RangeXcounted flag on the OsiControl.
            Return OsiControl.RangeXcounted
        End Get
    End Property

    ''' <summary>
    ''' Toggles by inverting the current flag and always refreshes, whether or not the value was
    ''' accepted.
    ''' </summary>
    Public Overrides Sub FunctionMethod()
        OsiControl.SetRangeXcounted(Not OsiControl.RangeXcounted)
        OsiControl.Refresh()
    End Sub
End Class

''' <summary>
''' Toggles the stepped X-axis mode; it keeps the base FunctionEnabled, so the online-data exception
''' there is what enables it while live data is present.
''' </summary>
Public Class ToolMenuItemCarSystemRangeXstepped
    Inherits ToolMenuItemCarSystemRangeXcounted

    ' Zusammenfassung:
    '     Initializes a new toolmenu item with default settings.
    Public Sub New()
        MyBase.New()
    End Sub

    ' Zusammenfassung:
    '     Initializes a new toolmenu item with default settings. OsiControl is initialized with
    'the given explorer.
    Public Sub New(ByVal explorer As IPointStreamViewerExplorer)
        MyBase.New(explorer)
    End Sub

    ' Zusammenfassung:
    '     Initializes a new toolmenu item with default settings. OsiControl is initialized with
    'the given Viewer.
    Public Sub New(ByVal viewer As IPointStreamViewerOffline)
        MyBase.New(viewer)
    End Sub

    Public Overrides ReadOnly Property ItemImage() As System.Drawing.Bitmap
        Get
            Return My.Resources.Stepped_16
        End Get
    End Property

    Public Overrides ReadOnly Property ItemShortCutKeys() As System.Windows.Forms.Keys
        Get
            ' Ctrl+Shift+M; the mark-points item uses Ctrl+M, and the Shift modifier keeps the two
            ' shortcuts distinct.
            Return CType(System.Windows.Forms.Keys.Control, System.Windows.Forms.Keys) Or CType(System.Windows.Forms.Keys.Shift, System.Windows.Forms.Keys) Or CType(System.Windows.Forms.Keys.M, System.Windows.Forms.Keys)
        End Get
    End Property

    Public Overrides ReadOnly Property ItemText() As String
        Get
            Return "Stepped"
        End Get
    End Property

    Public Overrides ReadOnly Property ItemTranslate() As DALDATOR.Core.Enums.Translate
        Get
            Return DALDATOR.Core.Enums.Translate.MenuStepped
        End Get
    End Property

    Public Overrides ReadOnly Property FunctionChecked() As Boolean
        Get
            Return OsiControl.RangeXstepped
        End Get
    End Property

    ''' <summary>
    ''' Same toggle-then-refresh pattern as the counted item, but for the RangeXstepped flag.
    ''' </summary>
    Public Overrides Sub FunctionMethod()
        OsiControl.SetRangeXstepped(Not OsiControl.RangeXstepped)
        OsiControl.Refresh()
    End Sub
End Class

''' <summary>
''' Toggles point marking; it replaces the inherited FunctionEnabled completely, so the online-data
''' and loading checks of the counted item do not apply to it.
''' </summary>
Public Class ToolMenuItemCarSystemMarkPoints
    Inherits ToolMenuItemCarSystemRangeXcounted

    ' Zusammenfassung:
    '     Initializes a new toolmenu item with default settings.
    Public Sub New()
        MyBase.New()
    End Sub

    ' Zusammenfassung:
    '     Initializes a new toolmenu item with default settings. OsiControl is initialized with
    'the given OsiControl.
    Public Sub New(ByVal osiControl As IOsiControl)
        MyBase.New(osiControl)
    End Sub

    ' Zusammenfassung:
    '     Initializes a new toolmenu item with default settings. OsiControl is initialized with
    'the given explorer.
    Public Sub New(ByVal explorer As IPointStreamViewerExplorer)
        MyBase.New(explorer)
    End Sub

    ' Zusammenfassung:
    '     Initializes a new toolmenu item with default settings. OsiControl is initialized with
    'the given Viewer.
    Public Sub New(ByVal viewer As IPointStreamViewerOffline)
        MyBase.New(viewer)
    End Sub

    Public Overrides ReadOnly Property ItemImage() As System.Drawing.Bitmap
        Get
            Return My.Resources.markPoint16
        End Get
    End Property

    Public Overrides ReadOnly Property ItemShortCutKeys() As System.Windows.Forms.Keys
        Get
            Return CType(System.Windows.Forms.Keys.Control, System.Windows.Forms.Keys) Or CType(System.Windows.Forms.Keys.M, System.Windows.Forms.Keys)
        End Get
    End Property

    Public Overrides ReadOnly Property ItemText() As String
        Get
            Return "Mark points"
        End Get
    End Property

    Public Overrides ReadOnly Property ItemTranslate() As DALDATOR.Core.Enums.Translate
        Get
            Return DALDATOR.Core.Enums.Translate.MenuMarkpoints
        End Get
    End Property


    Public Overrides ReadOnly Property FunctionEnabled() As Boolean
        Get
            ' Checks OsiControl for Nothing before counting channels and needs at least one
            ' channel (OsiChannelCount > 0).
            If OsiControl Is Nothing Then Return False
            Return (OsiControl.OsiChannelCount > 0)
        End Get
    End Property

    Public Overrides ReadOnly Property FunctionChecked() As Boolean
        Get
            Return OsiControl.PointMarked
        End Get
    End Property

    Public Overrides Sub FunctionMethod()
        ' Assigns the PointMarked property directly instead of calling a Set... method, then
        ' always refreshes.
        OsiControl.PointMarked = Not OsiControl.PointMarked
        OsiControl.Refresh()
    End Sub
End Class

''' <summary>
''' Blue caption label heading the scaling group; the caption comes from the MenuScaling key, with
''' "Scaling" as its English fallback.
''' </summary>
Public Class ToolStripLabelCarSystemSameScaling
    Inherits ToolMenuLabelBase

    Public Sub New()
        MyBase.New()
        Me.ForeColor = System.Drawing.Color.Blue
        PerformLanguageChanged()
    End Sub

    Public Overrides Sub SetState()

    End Sub

    Private Sub ToolMenuItemCarSystemFileOpen__LanguageChanged(ByVal sender As Object, ByVal e As LanguageChangedEventArgs) Handles MyBase._LanguageChanged
        If e.Language Is Nothing Then
            Me.Text = "Scaling"
        Else
            Me.Text = Language.Get(DALDATOR.Core.Enums.Translate.MenuScaling, "Scaling")
        End If

    End Sub


End Class

''' <summary>
''' "Individual scaling" item. It inherits from the same-scaling item, so it shares that class's
''' FunctionEnabled (more than one channel), and its check logic is the inverse of the same-scaling
''' item's.
''' </summary>
Public Class ToolMenuItemCarSystemSameScalingOff
    Inherits ToolMenuItemCarSystemSameScalingOn

    Public Sub New()
        ' The base constructor already runs SameScalingOn.createInstance; calling this class's
        ' createInstance afterwards overwrites the image and caption. Trace for New():
        ' ScaleSame_16 is set first, then ScaleDiff_16.
        MyBase.New()
        createInstance()
    End Sub

    ' Zusammenfassung:
    '     Initializes a new toolmenu item with default settings. OsiControl is initialized with
    'the given OsiControl.
    Public Sub New(ByVal osiControl As IOsiControl)
        MyBase.New(osiControl)
        createInstance()
    End Sub

    ' Zusammenfassung:
    '     Initializes a new toolmenu item with default settings. OsiControl is initialized with
    'the given explorer.
    Public Sub New(ByVal explorer As IPointStreamViewerExplorer)
        MyBase.New(explorer)
        createInstance()
    End Sub

    Private Sub createInstance()
        Me.Image = My.Resources.ScaleDiff_16
        Me.Text = "Individual scaling for each channels"
        ' Keys.None leaves the item without a keyboard shortcut.
        SetShortCutKeys(Keys.None)
    End Sub

    ''' <summary>
    ''' Uses the MenuScalingOff key, with the English text as the fallback when no language is set.
    ''' </summary>
    Private Sub ToolMenuItemCarSystemFileOpen__LanguageChanged(ByVal sender As Object, ByVal e As LanguageChangedEventArgs) Handles MyBase._LanguageChanged
        Dim retText As String = "Individual scaling for each channels"
        If (Not e.Language Is Nothing) Then
            retText = Language.Get(Enums.Translate.MenuScalingOff, retText)
        End If
        Me.Text = retText
    End Sub

    Public Overrides ReadOnly Property FunctionChecked() As Boolean
        Get
            ' MyBase.FunctionEnabled resolves to SameScalingOn's override, so with one channel or
            ' none the item is unchecked. With two channels, the item is checked exactly when same
            ' scaling is off, which makes it the complement of the same-scaling item.
            If MyBase.FunctionEnabled = False Then Return False
            If OsiControl.SameScalingForAllChannelsEnabled = True Then Return False
            Return True
        End Get
    End Property

    Public Overrides Sub FunctionMethod()
        ' Sets the flag to False rather than toggling it, so choosing the item again while it is
        ' already checked keeps individual scaling.
        OsiControl.SetSameScalingForAllChannelsEnabled(False)
        OsiControl.Refresh()
    End Sub
End Class

''' <summary>
''' "Same scaling for all channels" item. It forms a radio-style pair with the individual-scaling
''' item: both write the same OsiControl flag, one to True and one to False.
''' </summary>
Public Class ToolMenuItemCarSystemSameScalingOn
    Inherits ToolMenuItemCarSystemRangeXcounted

    Public Sub New()
        MyBase.New()
        createInstance()
    End Sub

    ' Zusammenfassung:
    '     Initializes a new toolmenu item with default settings. OsiControl is initialized with
    'the given OsiControl.
    Public Sub New(ByVal osiControl As IOsiControl)
        MyBase.New(osiControl)
        createInstance()
    End Sub

    ' Zusammenfassung:
    '     Initializes a new toolmenu item with default settings. OsiControl is initialized with
    'the given explorer.
    Public Sub New(ByVal explorer As IPointStreamViewerExplorer)
        MyBase.New(explorer)
        createInstance()
    End Sub

    ''' <summary>
    ''' Sets the image, the English caption and no shortcut, since this item builds its appearance
    ''' here instead of through the ItemImage and ItemText overrides used elsewhere.
    ''' </summary>
    Private Sub createInstance()
        Me.Image = My.Resources.ScaleSame_16
        Me.Text = "Same scaling for all channels"
        SetShortCutKeys(Keys.None)
    End Sub

    Private Sub ToolMenuItemCarSystemFileOpen__LanguageChanged(ByVal sender As Object, ByVal e As LanguageChangedEventArgs) Handles MyBase._LanguageChanged
        Dim retText As String = "Same scaling for all channels"
        If (Not e.Language Is Nothing) Then
            retText = Language.Get(Enums.Translate.MenuScalingOn, retText)
        End If
        Me.Text = retText
    End Sub


    ''' <summary>
    ''' Replaces the counted item's checks. TypeOf yields False for Nothing or for a non-IOsiControl
    ''' CarSystem, and AndAlso then skips the cast. It needs at least two channels, because same
    ''' scaling has no effect on a single channel.
    ''' </summary>
    Public Overrides ReadOnly Property FunctionEnabled() As Boolean
        Get
            Return (TypeOf CarSystem Is IOsiControl) AndAlso (CType(CarSystem, IOsiControl).OsiChannels.Count > 1)
        End Get
    End Property
    Public Overrides ReadOnly Property FunctionChecked() As Boolean
        Get
            ' Unchecked whenever the item is disabled, so with one channel neither scaling item
            ' shows a check mark.
            If Me.FunctionEnabled = False Then Return False
            Return OsiControl.SameScalingForAllChannelsEnabled
        End Get
    End Property

    Public Overrides Sub FunctionMethod()
        ' Always sets True instead of toggling, matching the individual-scaling item, which always
        ' sets False.
        OsiControl.SetSameScalingForAllChannelsEnabled(True)
        OsiControl.Refresh()
    End Sub
End Class

''' <summary>
''' Blue caption label heading the trends group; the MenuChartTrend key is looked up only when a
''' language is set.
''' </summary>
Public Class ToolStripLabelCarSystemTrends
    Inherits ToolMenuLabelBase

    Public Sub New()
        MyBase.New()
        Me.ForeColor = System.Drawing.Color.Blue
        PerformLanguageChanged()
    End Sub


    Public Overrides Sub SetState()

    End Sub

    Private Sub ToolMenuItemCarSystemFileOpen__LanguageChanged(ByVal sender As Object, ByVal e As LanguageChangedEventArgs) Handles MyBase._LanguageChanged
        If e.Language Is Nothing Then
            Me.Text = "Trends"
        Else
            Me.Text = Language.Get(DALDATOR.Core.Enums.Translate.MenuChartTrend, "Trends")
        End If

    End Sub


End Class

''' <summary>
''' Toggles whether the selected channel is shown focused. It is enabled only with more than one
''' channel, so with a single channel it cannot be switched.
''' </summary>
Public Class ToolMenuItemCarSystemFocusSelectedChannel
    Inherits ToolMenuItemCarSystemcore

    ' Zusammenfassung:
    '     Initializes a new toolmenu item with default settings.
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal explorer As IPointStreamViewerExplorer)
        MyBase.New(explorer, Nothing)
    End Sub
    Public Sub New(ByVal viewer As IPointStreamViewerOffline)
        MyBase.New(viewer, Nothing)
    End Sub

    Public Overrides ReadOnly Property ItemImage() As System.Drawing.Bitmap
        Get
            ' The resource is named Fucosed_16, and that name must match the resource file
            ' exactly.
            Return My.Resources.Fucosed_16
        End Get
    End Property

    Public Overrides ReadOnly Property ItemShortCutKeys() As System.Windows.Forms.Keys
        Get
            Return CType(System.Windows.Forms.Keys.Control, System.Windows.Forms.Keys) Or CType(System.Windows.Forms.Keys.F, System.Windows.Forms.Keys)
        End Get
    End Property

    Public Overrides ReadOnly Property ItemText() As String
        Get
            Return "Focused"
        End Get
    End Property

    Public Overrides ReadOnly Property ItemTranslate() As DALDATOR.Core.Enums.Translate
        Get
            Return DALDATOR.Core.Enums.Translate.MenuFocuced
        End Get
    End Property


    ''' <summary>
    ''' Supported only when an OsiControl is present; FunctionEnabled below reads OsiChannels
    ''' without its own Nothing check.
    ''' </summary>
    Public Overrides ReadOnly Property Supported() As Boolean
        Get
            Return (Not OsiControl Is Nothing)
        End Get
    End Property


    Public Overrides ReadOnly Property FunctionEnabled() As Boolean

        Get
            Return (OsiControl.OsiChannels.Count > 1)
        End Get
    End Property

    Public Overrides ReadOnly Property FunctionChecked() As Boolean
        Get
            Return (OsiControl.SelectedChannelFocused = True)
        End Get
    End Property

    Public Overrides Sub FunctionMethod()
        ' Inverts SelectedChannelFocused and always refreshes the OsiControl.
        OsiControl.SetSelectedChannelFocused(Not OsiControl.SelectedChannelFocused)
        OsiControl.Refresh()
    End Sub


End Class

Public Class ToolStripLabelCarSystemShowBars
    Inherits ToolMenuLabelBase

    Public Sub New()
        MyBase.New()
        Me.ForeColor = System.Drawing.Color.Blue
        PerformLanguageChanged()
    End Sub


    Public Overrides Sub SetState()

    End Sub

    ''' <summary>
    ''' Assigns the English caption first and then passes Me.Text as Language.Get's default, so a
    ''' missing translation leaves "Bars".
    ''' </summary>
    Private Sub ToolMenuItemCarSystemFileOpen__LanguageChanged(ByVal sender As Object, ByVal e As LanguageChangedEventArgs) Handles MyBase._LanguageChanged
        Me.Text = "Bars"
        If (Not e.Language Is Nothing) Then
            Me.Text = Language.Get(DALDATOR.Core.Enums.Translate.MenuChartBars, Me.Text)
        End If
    End Sub

End Class

''' <summary>
''' Toggles bar display on the online viewer. Support depends on OnlineViewer, while the enabled
''' state counts OsiControl channels and the redraw goes to OsiControl.
''' </summary>
Public Class ToolMenuItemCarSystemShowBars
    Inherits ToolMenuItemCarSystemcore

    ' Zusammenfassung:
    '     Initializes a new toolmenu item with default settings.
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal explorer As IPointStreamViewerExplorer)
        MyBase.New(explorer, Nothing)
    End Sub

    ' Zusammenfassung:
    '     Initializes a new toolmenu item with default settings.
    Public Sub New(ByVal viewer As IPointStreamViewerOffline)
        MyBase.New(viewer, Nothing)
    End Sub


    Public Overrides ReadOnly Property ItemImage() As System.Drawing.Bitmap
        Get
            Return My.Resources.Bar_16
        End Get
    End Property

    Public Overrides ReadOnly Property ItemShortCutKeys() As System.Windows.Forms.Keys
        Get
            Return CType(System.Windows.Forms.Keys.Control, System.Windows.Forms.Keys) Or CType(System.Windows.Forms.Keys.D, System.Windows.Forms.Keys)
        End Get
    End Property

    Public Overrides ReadOnly Property ItemText() As String
        Get
            Return "Show bars"
        End Get
    End Property

    Public Overrides ReadOnly Property ItemTranslate() As DALDATOR.Core.Enums.Translate
        Get
            Return DALDATOR.Core.Enums.Translate.MenuShowBars
        End Get
    End Property

    Public Overrides ReadOnly Property Supported() As Boolean
        Get
            ' Supported only when an online viewer is present; the offline constructor overloads
            ' alone do not guarantee one.
            Return (Not OnlineViewer Is Nothing)
        End Get
    End Property

    Public Overrides ReadOnly Property FunctionEnabled() As Boolean
        Get
            Return (OsiControl.OsiChannels.Count > 0)
        End Get
    End Property

    Public Overrides ReadOnly Property FunctionChecked() As Boolean
        Get
            Return OnlineViewer.ShowBars
        End Get
    End Property

    Public Overrides Sub FunctionMethod()
        ' SetShowBars receives the inverted current value; OsiControl is refreshed only when the
        ' call returns True.
        If OnlineViewer.SetShowBars(Not OnlineViewer.ShowBars) = True Then OsiControl.Refresh()
    End Sub

End Class

Public Class ToolStripLabelCarSystemShowCursors
    Inherits ToolMenuLabelBase

    Public Sub New()
        MyBase.New()
        Me.ForeColor = System.Drawing.Color.Blue
        PerformLanguageChanged()
    End Sub


    Public Overrides Sub SetState()

    End Sub

    Private Sub ToolMenuItemCarSystemFileOpen__LanguageChanged(ByVal sender As Object, ByVal e As LanguageChangedEventArgs) Handles MyBase._LanguageChanged
        ' Same default-then-lookup pattern as the bars label, using the MenuCursors key; the
        ' show-cursors item uses the same key for its own caption.
        Me.Text = "Cursor"
        If (Not e.Language Is Nothing) Then
            Me.Text = Language.Get(DALDATOR.Core.Enums.Translate.MenuCursors, Me.Text)
        End If
    End Sub


End Class

''' <summary>
''' Toggles cursor display on the viewer; while a comment tool is active, the item is both disabled
''' and shown unchecked.
''' </summary>
Public Class ToolMenuItemCarSystemShowCursors
    Inherits ToolMenuItemCarSystemcore

    ' Zusammenfassung:
    '     Initializes a new toolmenu item with default settings.
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal explorer As IPointStreamViewerExplorer)
        MyBase.New(explorer, Nothing)
    End Sub

    ' Zusammenfassung:
    '     Initializes a new toolmenu item with default settings.
    Public Sub New(ByVal viewer As IPointStreamViewerOffline)
        MyBase.New(viewer, Nothing)
    End Sub


    Public Overrides ReadOnly Property ItemImage() As System.Drawing.Bitmap
        Get
            Return My.Resources.cursors_16
        End Get
    End Property

    Public Overrides ReadOnly Property ItemShortCutKeys() As System.Windows.Forms.Keys
        Get
            ' Ctrl+Alt+C; this is kept apart from the Ctrl+Shift+C shortcut of the counted item.
            Return CType(System.Windows.Forms.Keys.Control, System.Windows.Forms.Keys) Or CType(System.Windows.Forms.Keys.Alt, System.Windows.Forms.Keys) Or CType(System.Windows.Forms.Keys.C, System.Windows.Forms.Keys)
        End Get
    End Property

    Public Overrides ReadOnly Property ItemText() As String
        Get
            Return "Show cursor"
        End Get
    End Property

    Public Overrides ReadOnly Property ItemTranslate() As DALDATOR.Core.Enums.Translate
        Get
            Return DALDATOR.Core.Enums.Translate.MenuCursors
        End Get
    End Property


    Public Overrides ReadOnly Property Supported() As Boolean
        Get
            Return (Not Viewer Is Nothing)
        End Get
    End Property

    Public Overrides ReadOnly Property FunctionEnabled() As Boolean
        Get
            ' Only viewers that also implement IPointStreamViewerComment are tested; any
            ' ActiveTool value above ActiveCommentTool.unknown counts as an active comment tool
            ' and disables cursors.
            If TypeOf Viewer Is IPointStreamViewerComment Then
                If CType(Viewer, IPointStreamViewerComment).ActiveTool > Enums.ActiveCommentTool.unknown Then Return False
            End If
            ' Otherwise the item needs at least one channel on the viewer.
            Return (Viewer.OsiChannelCount > 0)
        End Get
    End Property

    Public Overrides ReadOnly Property FunctionChecked() As Boolean
        Get
            ' Repeats the comment-tool test so the check mark is cleared while a comment tool is
            ' active, even if ShowCursors is still True.
            If TypeOf Viewer Is IPointStreamViewerComment Then
                If CType(Viewer, IPointStreamViewerComment).ActiveTool > Enums.ActiveCommentTool.unknown Then Return False
            End If
            Return Viewer.ShowCursors
        End Get
    End Property

    Public Overrides Sub FunctionMethod()
        ' Inverts ShowCursors and repaints the viewer only when SetShowCursors returns True.
        If Viewer.SetShowCursors(Not Viewer.ShowCursors) = True Then Viewer.Refresh()
    End Sub
End Class
