' Abstract menu-item base for tools that act on a car system. Subclasses supply the text,
' translation key, image, shortcut, support and enablement checks and the action itself. The base
' holds the explorer, car system, file manager and draw area, and each setter passes its value on
' to drop-down items that implement the matching interface. The setters chain in a fixed order:
' SetExplorer, then SetCarSystem with the explorer's selected viewer, then SetDrawArea with that
' system's draw area. Viewer, explorer and draw-area events, plus a one-second timer, call
' InvokeSetState, which recomputes the Enabled and Checked state on the viewer's UI thread.
Imports DALDATOR.Core.EventArgs
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.INTERFACEs

''' <summary>
''' Basisklasse für Tools (eingeschränkt auf die Ableitungshierachie eines ICarSystem
''' </summary>
Public MustInherit Class ToolMenuItemCarSystemcore
    Inherits ToolMenuItemBase
    Implements IToolCarSystem
    Implements IToolFileManager
    Implements IToolPointStreamViewerExplorer
    Implements IToolSupportedProperty
    Implements IToolEnabledProperty
    Implements IToolCheckedProperty


#Region "Function must be overwritten"

    ''' <remarks>Enabled, Checked und Do werden hier sichergestellt,
    ''' dann wird nach unten delegiert, wo jeweils volle Kontrolle besteht.</remarks>
    Public MustOverride Sub FunctionMethod()
    ''' <summary>
    ''' Gates everything else: when False, Enabled and Checked both report False and Clicked throws.
    ''' </summary>
    Public MustOverride ReadOnly Property Supported() As Boolean _
        Implements IToolSupportedProperty.Supported
    ''' <summary>
    ''' Read only through Enabled, and only after Supported has returned True.
    ''' </summary>
    Public MustOverride ReadOnly Property FunctionEnabled() As Boolean
    ''' <summary>
    ''' Untranslated default caption; the language handler translates it with ItemTranslate as the
    ''' key.
    ''' </summary>
    Public MustOverride Overloads ReadOnly Property ItemText() As String
    Public MustOverride Overloads ReadOnly Property ItemTranslate() As Enums.Translate
    ''' <summary>
    ''' Read once, during construction, by CreateInstance.
    ''' </summary>
    Public MustOverride ReadOnly Property ItemShortCutKeys() As System.Windows.Forms.Keys
    Public MustOverride ReadOnly Property ItemImage() As System.Drawing.Bitmap

#End Region 'Function must be overwritten'

#Region "Globale Variablen für die Klassen Attribute"

    ''' <summary>
    ''' WithEvents fields: assigning one moves the Handles subscriptions below to the new object,
    ''' and assigning Nothing detaches them.
    ''' </summary>
    Private WithEvents _explorer As IPointStreamViewerExplorer
    ''' <summary>
    ''' Set only in SetCarSystem, and only when the new car system is an offline viewer, so it can
    ''' still hold an earlier viewer. Dispose sets it to Nothing.
    ''' </summary>
    Private WithEvents _viewer As IPointStreamViewerOffline
    Private _carSystem As ICarSystemControl
    Private _fileManager As IFileManager
    Private WithEvents _drawArea As IDrawAreaBase
    ''' <summary>
    ''' Windows Forms timer (it raises Tick), started in every constructor to refresh state once per
    ''' second.
    ''' </summary>
    Private WithEvents _timer As Timer

#End Region 'Globale Variablen für die Klassen Attribute'

#Region "Timer"
    ''' <summary>
    ''' After disposal, the timer stops and releases itself so later ticks no longer reach this
    ''' item. Otherwise each tick re-evaluates state.
    ''' </summary>
    Private Sub _Timer_Tick(ByVal sender As System.Object, _
                    ByVal e As System.EventArgs) _
            Handles _timer.Tick
        ' just for intelligent application close
        If IsDisposed Then
            _timer.Enabled = False
            _timer.Dispose()
            _timer = Nothing
            Exit Sub
        End If
        InvokeSetState()
    End Sub

#End Region

#Region "Constructor / Initialization"


    ''' <summary>
    ''' All constructors build the same enabled 1000 ms timer before CreateInstance, which calls the
    ''' overridden Item* properties.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Dim Dummy8 As New Timer
        With Dummy8
            .Enabled = True
            .Interval = 1000
        End With
        _timer = Dummy8
        CreateInstance()
    End Sub

    ''' <summary>
    ''' SetExplorer also adopts the explorer's selected viewer as the car system, so the draw area
    ''' is wired here too.
    ''' </summary>
    Public Sub New(ByVal explorer As IPointStreamViewerExplorer, _
                        ByVal fileManager As IFileManager)
        MyBase.New()
        Dim Dummy8 As New Timer
        With Dummy8
            .Enabled = True
            .Interval = 1000
        End With
        _timer = Dummy8
        CreateInstance()
        Me.SetExplorer(explorer)
        Me.SetFileManager(fileManager)
    End Sub

    Public Sub New(ByVal carSystem As ICarSystem, _
                    ByVal fileManager As IFileManager)
        MyBase.New()
        Dim Dummy8 As New Timer
        With Dummy8
            .Enabled = True
            .Interval = 1000
        End With
        _timer = Dummy8
        CreateInstance()
        Me.SetCarSystem(carSystem)
        Me.SetFileManager(fileManager)
    End Sub

    ''' <summary>
    ''' Runs inside the base constructor, before any field initializers of the derived class, so
    ''' ItemImage, ItemText and ItemShortCutKeys must not depend on derived instance fields.
    ''' </summary>
    Private Sub CreateInstance()
        '   Menu

        'Icon
        Image = DirectCast(ItemImage, system.Drawing.Image)

        'Description
        Text = ItemText
        ' ShortCut Keys
        Me.SetShortCutKeys(ItemShortCutKeys)
    End Sub

    ''' <summary>
    ''' Passes the new language to child items first, then rebuilds this item's caption from
    ''' ItemText. When the language is Nothing, the caption goes back to the untranslated ItemText.
    ''' </summary>
    Private Sub ToolMenuItemCarSystemFileOpen__LanguageChanged(ByVal sender As Object, ByVal e As LanguageChangedEventArgs) Handles MyBase._LanguageChanged
        For Each Dummy As Object In DropDownItems
            If TypeOf (Dummy) Is ILanguageProperty Then
                CType(Dummy, ILanguageProperty).SetLanguage(e.Language)
            End If
        Next
        Dim Dummy2 As String = ItemText
        '*** Unübersetzt lassen
        If Not e.Language Is Nothing Then
            Dummy2 = e.Language.Get(ItemTranslate, Dummy2)
        End If
        Me.Text = Dummy2
    End Sub

    ''' <summary>
    ''' Clearing the WithEvents fields unhooks this item from the explorer, viewer and draw-area
    ''' events. The timer is left running and stops itself on its next tick.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        _carSystem = Nothing
        _fileManager = Nothing
        _explorer = Nothing
        _viewer = Nothing
        _drawArea = Nothing
        MyBase.Dispose(disposing)
    End Sub

#End Region 'Constructor / Initialization'

#Region "Event Handling"

    ''' <summary>
    ''' Follows the explorer's selection, which cascades into a new draw area and a state refresh.
    ''' </summary>
    Private Sub _ViewerExplorer__SelectedViewerChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _explorer._SelectedViewerChanged
        If _explorer Is Nothing Then Exit Sub
        Me.SetCarSystem(_explorer.SelectedViewer)
    End Sub

    Private Sub _ViewerControl__StreamHeaderLoaded(sender As System.Object, e As System.EventArgs) Handles _viewer._StreamHeaderLoaded
        InvokeSetState()
    End Sub

    Private Sub _ViewerControl__LoadEnd(sender As System.Object, e As System.EventArgs) Handles _viewer._LoadEnd
        InvokeSetState()
    End Sub

    ''' <summary>
    ''' Skips the refresh when no viewer is selected or when the finished load was canceled.
    ''' </summary>
    Private Sub _ViewerExplorer__ViewerLoadEnd(ByVal sender As Object, ByVal e As PointStreamViewerOfflineEventArgs) Handles _explorer._ViewerLoadEnd
        If _explorer Is Nothing Then Exit Sub
        If _explorer.SelectedViewer Is Nothing Then Exit Sub
        If e.Viewer.IsLoadCanceled Then Exit Sub
        InvokeSetState()
    End Sub

    Private Sub _ViewerControl__ZoomRangeChanged(sender As Object, _
                    e As AxisEventArgs) _
            Handles _viewer._ZoomRangeChanged
        InvokeSetState()
    End Sub

    Private Sub _DrawArea__EDrawObjectCreated(ByVal sender As Object, _
                    ByVal e As DrawObjectCreatedEventArgs) _
            Handles _drawArea._EDrawObjectCreated
        InvokeSetState()
    End Sub

    Private Sub _DrawArea__EDrawObjectDeleted(ByVal sender As Object, _
                    ByVal e As DrawObjectDeletedEventArgs) _
            Handles _drawArea._EDrawObjectDeleted
        InvokeSetState()
    End Sub

    Private Sub _DrawArea__EDrawObjectSelectionChanged(ByVal sender As Object, _
                    ByVal e As DrawObjectSelectionChangedEventArgs) _
            Handles _drawArea._EDrawObjectSelectionChanged
        InvokeSetState()
    End Sub

#End Region 'Event Handling'

#Region "IMPORTANT: This method invokes the SetState-Routine"

    ''' <summary>
    ''' Does nothing until an offline viewer has been assigned, so timer ticks and events are
    ''' ignored without one. SetState runs on the viewer's UI thread: called from another thread, it
    ''' is marshaled with a synchronous Invoke; on the UI thread it runs directly.
    ''' </summary>
    Private Sub InvokeSetState()
        If _viewer Is Nothing Then Exit Sub
        'nicht getested (nach dem release von 2.12)
        If _viewer.IsDisposed Then Exit Sub
        Try
            If TypeOf (_viewer) Is Control Then
                'in der Thread.CurrentThread-Abfrage darf die
                'Variable '_VIEWER' nicht gecastet werden !!!!
                'Sollte der Thread disposed werden geht dies schief
                If CType(_viewer, Control).InvokeRequired Then
                    ' Invoke blocks the caller until SetState has finished on the UI thread. Exit
                    ' Sub keeps SetState from running a second time on the calling thread.
                    CType(_viewer, Control).Invoke(New System.Threading.ThreadStart(AddressOf SetState))
                    Exit Sub
                End If
            Else
                ' A viewer that is not a Control cannot marshal. The exception goes to
                ' HandleException below, and SetState is skipped.
                Throw New NotSupportedException(_viewer.ToString)
            End If
        Catch ex As Exception
            ' The viewer may have been disposed between the IsDisposed check and Invoke. That case
            ' is dropped silently.
            If TypeOf (ex) Is ObjectDisposedException Then Exit Sub
            HandleException(Me, ex)
            Exit Sub
        End Try
        SetState()
    End Sub

#End Region 'IMPORTANT: This method invokes the SetState-Routine'

#Region "Iterface Implementation INTERFACEs.IToolCarSystem"

    ''' <summary>
    ''' set the explorer for possible modifications
    ''' </summary>
    ''' <remarks>optional - 'SetState' is invoked</remarks>
    Public Overridable Sub SetExplorer(ByVal value As IPointStreamViewerExplorer) _
            Implements INTERFACEs.IToolPointStreamViewerExplorer.SetExplorer
        ' The identity check stops repeated assignments from cascading through the children and
        ' refreshing again.
        If _explorer Is value Then Exit Sub
        _explorer = value
        For Each Dummy As Object In DropDownItems
            If TypeOf (Dummy) Is IToolPointStreamViewerExplorer Then
                CType(Dummy, IToolPointStreamViewerExplorer).SetExplorer(value)
            End If
        Next
        If value Is Nothing Then
            SetCarSystem(Nothing)
        Else
            ' Pushes the selected viewer down the chain, which also sets the draw area and
            ' refreshes state.
            SetCarSystem(_explorer.SelectedViewer)
        End If
        SetState()
    End Sub

    ''' <summary>
    ''' set the carSystem for possible modifications
    ''' </summary>
    ''' <remarks>optional - 'SetState' is invoked</remarks>
    Public Overridable Sub SetCarSystem(ByVal value As ICarSystemControl) _
            Implements INTERFACEs.IToolCarSystem.SetCarSystem
        If _carSystem Is value Then Exit Sub
        _carSystem = value
        ' Only offline viewers replace _viewer. A car system of any other kind leaves the previous
        ' viewer in place.
        If TypeOf (value) Is IPointStreamViewerOffline Then _viewer = DirectCast(value, IPointStreamViewerOffline)
        For Each Dummy As Object In DropDownItems
            If TypeOf (Dummy) Is IToolCarSystem Then
                CType(Dummy, IToolCarSystem).SetCarSystem(value)
            End If
        Next
        If value Is Nothing Then
            SetDrawArea(Nothing)
        Else
            ' DirectCast throws InvalidCastException if the value implements ICarSystemControl but
            ' not ICarSystem.
            SetDrawArea(DirectCast(value, ICarSystem).DrawArea)
        End If
        SetState()
    End Sub

    ''' <summary>
    ''' set the fileManager for possible modifications
    ''' </summary>
    ''' <remarks>optional - 'SetState' is invoked</remarks>
    Public Overridable Sub SetFileManager(ByVal value As IFileManager) _
            Implements IToolFileManager.SetFileManager
        If _fileManager Is value Then Exit Sub
        _fileManager = value
        For Each Dummy As Object In DropDownItems
            If TypeOf (Dummy) Is IToolFileManager Then
                CType(Dummy, IToolFileManager).SetFileManager(value)
            End If
        Next
        SetState()
    End Sub

    Public Overridable Sub SetDrawArea(ByVal value As IDrawAreaBase)
        If _drawArea Is value Then Exit Sub
        _drawArea = value
        For Each Dummy As Object In DropDownItems
            ' Only children that derive from this class receive the draw area, because SetDrawArea
            ' is not part of an interface.
            If TypeOf (Dummy) Is ToolStripMenuItem AndAlso _
                TypeOf (Dummy) Is ToolMenuItemCarSystemcore Then
                DirectCast(Dummy, ToolMenuItemCarSystemcore).SetDrawArea(value)
            End If
        Next
        SetState()
    End Sub

#End Region

#Region "Control coordinating"

    ''' <summary>
    ''' ShowWaitSignal sits inside the Try, so the Finally block still refreshes state and calls
    ''' HideWaitSignal if either it or FunctionMethod throws. The exception still propagates to the
    ''' caller.
    ''' </summary>
    Protected Overrides Sub Clicked(ByVal sender As Object, ByVal e As System.EventArgs)
        'should have been disabled
        If Not Me.Supported Then Throw New ExParamNotSupportedException(Me.GetType.Name)
        Try
            ShowWaitSignal()
            'klickbare Objekte sind Disabled
            FunctionMethod()
        Finally
            'Status wieder setzen
            SetState()
            'Cursor wieder setzen
            HideWaitSignal()
        End Try
    End Sub

    ''' <summary>
    ''' Empty hooks around FunctionMethod; override them to show and hide a busy indicator.
    ''' </summary>
    Protected Overridable Sub ShowWaitSignal()
    End Sub

    Protected Overridable Sub HideWaitSignal()
    End Sub

    ''' <summary>
    ''' Enabled here means this class's overload, which combines Supported and FunctionEnabled,
    ''' while MyBase.Enabled is the menu item's own flag. The DirectCast selects
    ''' ToolStripMenuItem.Checked rather than the read-only Checked below.
    ''' </summary>
    Protected Overrides Sub SetState()
        MyBase.Enabled = Enabled
        DirectCast(Me, ToolStripMenuItem).Checked = Checked
    End Sub

#End Region 'Control coordinating'

#Region "Properties"

    Public ReadOnly Property CarSystem() As ICarSystemControl Implements IToolCarSystem.CarSystem
        Get
            Return _carSystem
        End Get
    End Property

    Public ReadOnly Property DrawArea() As IDrawAreaBase
        Get
            Return _drawArea
        End Get
    End Property

    Public ReadOnly Property FileManager() As IFileManager Implements INTERFACEs.IToolFileManager.FileManager
        Get
            Return _fileManager
        End Get
    End Property

    ''' <summary>
    ''' These typed views cast the current car system each time and return Nothing when it lacks the
    ''' interface.
    ''' </summary>
    Public ReadOnly Property ZoomControl() As IZoomControl
        Get
            Return TryCast(CarSystem, IZoomControl)
        End Get
    End Property

    Public ReadOnly Property OsiControl() As IOsiControl
        Get
            Return TryCast(CarSystem, IOsiControl)
        End Get
    End Property

    Public ReadOnly Property OnlineViewer() As IPointStreamViewerOnline
        Get
            Return TryCast(CarSystem, IPointStreamViewerOnline)
        End Get
    End Property

    Public ReadOnly Property DemoViewer() As IPointStreamViewerDemo
        Get
            Return TryCast(CarSystem, IPointStreamViewerDemo)
        End Get
    End Property

    ''' <summary>
    ''' Reads the current car system, unlike the _viewer field, which can still hold an earlier
    ''' viewer.
    ''' </summary>
    Public ReadOnly Property Viewer() As IPointStreamViewerOffline
        Get
            Return TryCast(CarSystem, IPointStreamViewerOffline)
        End Get
    End Property

    Public ReadOnly Property Explorer() As IPointStreamViewerExplorer _
            Implements IToolPointStreamViewerExplorer.Explorer
        Get
            Return _explorer
        End Get
    End Property

#End Region 'Properties'

#Region "other Properties (Supported, FunctionEnabled, FunctionChecked, ...)"

    ''' <summary>INTERFACEs.ToolCarSystem</summary>
    ''' <remarks>kann überschrieben werden und nach unten delegieren</remarks>
    Public Overridable Overloads ReadOnly Property Enabled() As Boolean _
        Implements INTERFACEs.IToolEnabledProperty.Enabled
        Get
            ' Example: Supported = False gives False even if FunctionEnabled is True; Supported =
            ' True returns FunctionEnabled as is.
            If Not Supported Then Return False
            Return FunctionEnabled
        End Get
    End Property

    ''' <summary>INTERFACEs.ToolCarSystem</summary>
    ''' <remarks>kann überschrieben werden und nach unten delegieren</remarks>
    Public ReadOnly Property Checked() As Boolean _
        Implements INTERFACEs.IToolCheckedProperty.Checked
        Get
            ' Same gate as Enabled: an unsupported tool never shows a check mark.
            If Not Supported Then Return False
            Return FunctionChecked
        End Get
    End Property

    ''' <summary>
    ''' Defaults to False; override it to show the item as checked.
    ''' </summary>
    Public Overridable ReadOnly Property FunctionChecked() As Boolean
        Get
            Return False
        End Get
    End Property

#End Region

End Class
