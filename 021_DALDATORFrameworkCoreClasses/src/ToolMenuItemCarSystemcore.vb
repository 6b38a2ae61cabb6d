' An abstract menu item that follows an explorer, a car system (also used as the offline viewer),
' a file manager and a draw area, and refreshes its enabled and checked state from them. Each
' setter skips the same instance, passes the new value on to matching drop-down children and ends
' with SetState. SetExplorer picks the explorer's selected viewer through SetCarSystem, and
' SetCarSystem in turn sets that system's draw area. State is refreshed from events of these
' objects and from a one-second timer. Subclasses supply the text, image, shortcut, support test
' and action run on click.
Imports DALDATOR.Framework.Core.Classes
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.EventArgs

Namespace DALDATOR.Framework.Core.Classes
Public MustInherit Class ToolMenuItemCarSystemcore
    Inherits ToolMenuItemBase
    Implements IToolCarSystem
    Implements IToolFileManager
    Implements IToolPointStreamViewerExplorer
    Implements IToolSupportedProperty
    Implements IToolEnabledProperty
    Implements IToolCheckedProperty

    ''' <summary>
    ''' WithEvents fields: assigning a new object moves the Handles wiring below to it, and
    ''' assigning Nothing detaches it.
    ''' </summary>
    Private WithEvents _explorer As IPointStreamViewerExplorer
    ''' <summary>
    ''' Holds the same object as _carSystem, cast to the offline viewer interface; its thread is the
    ''' one SetState is marshalled to.
    ''' </summary>
    Private WithEvents _viewer As IPointStreamViewerOffline
    Private _carSystem As ICarSystemControl
    Private _fileManager As IFileManager
    Private WithEvents _drawArea As IDrawAreaBase
    Private WithEvents _timer As System.Windows.Forms.Timer

    ''' <summary>
    ''' Polls state once per interval. Dispose does not stop the timer, so the first tick after
    ''' disposal stops it, disposes it and releases it.
    ''' </summary>
    Private Sub _Timer_Tick(sender As Object, e As System.EventArgs) Handles _timer.Tick
        If Me.IsDisposed Then
            _timer.Enabled = False
            _timer.Dispose()
            _timer = Nothing
            Exit Sub
        End If

        ' Does nothing while no viewer is set, so the timer only has an effect once a car system
        ' is assigned.
        invokeSetState()
    End Sub

    Public Sub New()
        MyBase.New()

        _timer = New Windows.Forms.Timer() With {
            .Enabled = True,
            .Interval = 1000
        }

        ' Calls the MustOverride Item properties while the base constructor chain is still
        ' running, so overrides must not rely on fields set by the subclass constructor.
        createInstance()
    End Sub

    Public Sub New(ByVal explorer As IPointStreamViewerExplorer, ByVal fileManager As IFileManager)
        MyBase.New()

        _timer = New Windows.Forms.Timer() With {
            .Enabled = True,
            .Interval = 1000
        }

        createInstance()
        ' The explorer is set first; SetExplorer already binds the car system to the explorer's
        ' selected viewer.
        SetExplorer(explorer)
        SetFileManager(fileManager)
    End Sub

    Public Sub New(ByVal carSystem As ICarSystem, ByVal fileManager As IFileManager)
        MyBase.New()

        _timer = New Windows.Forms.Timer() With {
            .Enabled = True,
            .Interval = 1000
        }

        createInstance()
        ' Throws InvalidCastException if the given system does not also implement
        ' ICarSystemControl; Nothing passes through.
        SetCarSystem(DirectCast(carSystem, ICarSystemControl))
        SetFileManager(fileManager)
    End Sub

#Region "Abstract"
    Public MustOverride Sub FunctionMethod()

    Public MustOverride ReadOnly Property FunctionEnabled As Boolean
    Public MustOverride ReadOnly Property Supported As Boolean Implements IToolSupportedProperty.Supported
    Public MustOverride ReadOnly Property ItemText As String
    Public MustOverride ReadOnly Property ItemTranslate As Enums.Translate
    Public MustOverride ReadOnly Property ItemShortCutKeys As System.Windows.Forms.Keys
    Public MustOverride ReadOnly Property ItemImage As Bitmap
#End Region

    Private Sub createInstance()
        Image = ItemImage
        Text = ItemText
        SetShortCutKeys(ItemShortCutKeys)
    End Sub

    ''' <summary>
    ''' Passes the language to every child that implements ILanguageProperty, then retranslates this
    ''' item's own text.
    ''' </summary>
    Private Sub ToolMenuItemCarSystemFileOpen__LanguageChanged(sender As Object, e As LanguageChangedEventArgs) Handles MyBase._LanguageChanged
        'Language to my submenu items
        For Each obj As Object In Me.DropDownItems
            If TypeOf obj Is ILanguageProperty Then
                DirectCast(obj, ILanguageProperty).SetLanguage(Me.Language)
            End If
        Next

        ' This local shadows the Text property, hence Me.Text below; ItemText is the fallback and
        ' the default given to the translation lookup.
        Dim Text As String = ItemText
        If Not e.Language Is Nothing Then
            Text = Me.Language.Get(ItemTranslate, Text)
        End If

        Me.Text = Text
    End Sub

    ''' <summary>
    ''' Setting the WithEvents fields to Nothing unhooks the handlers, so a still-living explorer,
    ''' viewer or draw area no longer calls into this item.
    ''' </summary>
    Protected Overrides Sub Dispose(disposing As Boolean)
        _carSystem = Nothing
        _fileManager = Nothing
        _explorer = Nothing
        _viewer = Nothing
        _drawArea = Nothing
        MyBase.Dispose(disposing)
    End Sub


    ''' <summary>
    ''' A new selection in the explorer rebinds the car system, which also rebinds the viewer and
    ''' draw area.
    ''' </summary>
    Private Sub _ViewerExplorer__SelectedViewerChanged(sender As Object, e As System.EventArgs) Handles _explorer._SelectedViewerChanged
        If _explorer IsNot Nothing Then
            SetCarSystem(_explorer.SelectedViewer)
        End If
    End Sub
    Private Sub _ViewerControl__StreamHeaderLoaded(sender As Object, e As System.EventArgs) Handles _viewer._StreamHeaderLoaded
        invokeSetState()
    End Sub
    Private Sub _ViewerControl__LoadEnd(sender As Object, e As System.EventArgs) Handles _viewer._LoadEnd
        invokeSetState()
    End Sub
    Private Sub _ViewerExplorer__ViewerLoadEnd(sender As Object, e As PointStreamViewerOfflineEventArgs) Handles _explorer._ViewerLoadEnd
        ' Skips refreshing when no viewer is selected or the load was cancelled.
        If _explorer IsNot Nothing AndAlso _explorer.SelectedViewer IsNot Nothing AndAlso e.Viewer.IsLoadCanceled = False Then
            invokeSetState()
        End If
    End Sub


    Private Sub _ViewerControl__ZoomRangeChanged(sender As Object, e As AxisEventArgs) Handles _viewer._ZoomRangeChanged
        invokeSetState()
    End Sub

    Private Sub _DrawArea__EDrawObjectCreated(sender As Object, e As DrawObjectCreatedEventArgs) Handles _drawArea._EDrawObjectCreated
        invokeSetState()
    End Sub

    Private Sub _DrawArea__EDrawObjectDeleted(sender As Object, e As DrawObjectDeletedEventArgs) Handles _drawArea._EDrawObjectDeleted
        invokeSetState()
    End Sub

    Private Sub _DrawArea__EDrawObjectSelectionChanged(sender As Object, e As DrawObjectSelectionChangedEventArgs) Handles _drawArea._EDrawObjectSelectionChanged
        invokeSetState()
    End Sub

    ''' <summary>
    ''' Runs SetState on the viewer control's UI thread, waiting for it through Invoke when called
    ''' from another thread. The viewer must be a Control; a failed cast lands in the handler below.
    ''' </summary>
    Private Sub invokeSetState()
        If _viewer IsNot Nothing AndAlso _viewer.IsDisposed = False Then
            Try

                With DirectCast(_viewer, System.Windows.Forms.Control)
                    If .InvokeRequired = True Then
                        .Invoke(New System.Threading.ThreadStart(AddressOf SetState))
                        Exit Sub
                    Else
                        SetState()
                    End If
                End With
            Catch ex As Exception
                ' The viewer may be disposed between the IsDisposed check and the call, so that
                ' exception is ignored; others go to Basics.HandleException.
                If TypeOf ex Is System.ObjectDisposedException Then
                    'do nothing
                Else
                    Basics.HandleException(Me, ex)
                    Return
                End If
            End Try
        End If
    End Sub

    Public Overridable Sub SetExplorer(ByVal value As IPointStreamViewerExplorer) Implements IToolPointStreamViewerExplorer.SetExplorer
        ' Is and = share precedence and bind left to right, so this reads (_explorer Is value) =
        ' False. Passing the current instance again does nothing and sends nothing on to the
        ' children.
        If _explorer Is value = False Then
            _explorer = value

            For Each obj As Object In DropDownItems
                If TypeOf obj Is IToolPointStreamViewerExplorer Then DirectCast(obj, IToolPointStreamViewerExplorer).SetExplorer(value)
            Next

            If value Is Nothing Then
                SetCarSystem(Nothing)
            Else
                ' The car system follows whatever viewer the explorer has selected at this moment,
                ' possibly Nothing.
                SetCarSystem(_explorer.SelectedViewer)
            End If

            SetState()
        End If
    End Sub

    Public Overridable Sub SetCarSystem(ByVal value As ICarSystemControl) Implements IToolCarSystem.SetCarSystem
        If _carSystem Is value = False Then
            _carSystem = value
            ' The value must also implement IPointStreamViewerOffline or be Nothing, otherwise
            ' DirectCast throws.
            _viewer = DirectCast(value, IPointStreamViewerOffline)

            For Each obj As Object In DropDownItems
                If TypeOf obj Is IToolCarSystem Then DirectCast(obj, IToolCarSystem).SetCarSystem(value)
            Next

            If value Is Nothing Then
                SetDrawArea(Nothing)
            Else
                SetDrawArea(value.DrawArea)
            End If

            SetState()
        End If
    End Sub

    Public Overridable Sub SetFileManager(ByVal value As IFileManager) Implements IToolFileManager.SetFileManager
        If _fileManager Is value = False Then
            _fileManager = value

            For Each obj As Object In DropDownItems
                If TypeOf obj Is IToolFileManager Then DirectCast(obj, IToolFileManager).SetFileManager(value)
            Next

            SetState()
        End If
    End Sub

    ''' <summary>
    ''' Not part of an interface, so it reaches only children that derive from this class.
    ''' </summary>
    Public Overridable Sub SetDrawArea(ByVal value As IDrawAreaBase)
        If _drawArea Is value = False Then
            _drawArea = value

            For Each obj As Object In DropDownItems
                If TypeOf obj Is System.Windows.Forms.ToolStripMenuItem AndAlso TypeOf obj Is ToolMenuItemCarSystemcore Then
                    DirectCast(obj, ToolMenuItemCarSystemcore).SetDrawArea(value)
                End If
            Next

            SetState()
        End If
    End Sub

    Protected Overrides Sub Clicked(sender As Object, e As System.EventArgs)
        ' Throws ExParamNotSupportedException carrying the subclass name before any wait signal is
        ' shown.
        If Supported = False Then Throw New ExParamNotSupportedException(Me.GetType.Name)

        ' The Finally refreshes state and hides the wait signal even when FunctionMethod throws;
        ' the exception still propagates.
        Try
            ShowWaitSignal()
            FunctionMethod()
        Finally
            SetState()
            HideWaitSignal()
        End Try
    End Sub

    ''' <summary>
    ''' No-op hooks that subclasses can override to show and hide a busy indication around
    ''' FunctionMethod.
    ''' </summary>
    Protected Overridable Sub ShowWaitSignal()
        'do nothing
    End Sub

    Protected Overridable Sub HideWaitSignal()
        'do nothing
    End Sub

    ''' <summary>
    ''' MyBase reaches the inherited Enabled and Checked, which this class's read-only Enabled and
    ''' Checked properties hide.
    ''' </summary>
    Protected Overrides Sub SetState()
        MyBase.Enabled = Enabled
        MyBase.Checked = Checked
    End Sub


    Public ReadOnly Property CarSystem As ICarSystemControl Implements IToolCarSystem.CarSystem
        Get
            Return _carSystem
        End Get
    End Property
    Public ReadOnly Property DrawArea As IDrawAreaBase
        Get
            Return _drawArea
        End Get
    End Property
    Public ReadOnly Property FileManager As IFileManager Implements IToolFileManager.FileManager
        Get
            Return _fileManager
        End Get
    End Property
    ''' <summary>
    ''' Each typed view returns Nothing when the car system does not implement that interface,
    ''' including when no car system is set.
    ''' </summary>
    Public ReadOnly Property ZoomControl As IZoomControl
        Get
            If TypeOf CarSystem Is IZoomControl = False Then
                Return Nothing
            Else
                Return DirectCast(CarSystem, IZoomControl)
            End If
        End Get
    End Property
    Public ReadOnly Property OsiControl As IOsiControl
        Get
            If TypeOf CarSystem Is IOsiControl = False Then
                Return Nothing
            Else
                Return DirectCast(CarSystem, IOsiControl)
            End If
        End Get
    End Property
    Public ReadOnly Property OnlineViewer As IPointStreamViewerOnline
        Get
            If TypeOf CarSystem Is IPointStreamViewerOnline = False Then
                Return Nothing
            Else
                Return DirectCast(CarSystem, IPointStreamViewerOnline)
            End If
        End Get
    End Property
    Public ReadOnly Property DemoViewer As IPointStreamViewerDemo
        Get
            If TypeOf CarSystem Is IPointStreamViewerDemo = False Then
                Return Nothing
            Else
                Return DirectCast(CarSystem, IPointStreamViewerDemo)
            End If
        End Get
    End Property
    ''' <summary>
    ''' Derived from CarSystem, so it gives the same object as the _viewer field.
    ''' </summary>
    Public ReadOnly Property Viewer As IPointStreamViewerOffline
        Get
            If TypeOf CarSystem Is IPointStreamViewerOffline = False Then
                Return Nothing
            Else
                Return DirectCast(CarSystem, IPointStreamViewerOffline)
            End If
        End Get
    End Property
    Public ReadOnly Property Explorer As IPointStreamViewerExplorer Implements IToolPointStreamViewerExplorer.Explorer
        Get
            Return _explorer
        End Get
    End Property

    ''' <summary>
    ''' Support overrides the subclass's answer: with Supported False and FunctionEnabled True, the
    ''' item is disabled.
    ''' </summary>
    Public Overridable ReadOnly Property Enabled As Boolean Implements IToolEnabledProperty.Enabled
        Get
            If Supported = False Then
                Return False
            Else
                Return FunctionEnabled
            End If
        End Get
    End Property

    ''' <summary>
    ''' Follows the same rule as Enabled: an unsupported item is never shown checked.
    ''' </summary>
    Public ReadOnly Property Checked As Boolean Implements IToolCheckedProperty.Checked
        Get
            If Supported = False Then
                Return False
            Else
                Return FunctionChecked
            End If
        End Get
    End Property
    ''' <summary>
    ''' Defaults to unchecked; toggle-style subclasses override it.
    ''' </summary>
    Public Overridable ReadOnly Property FunctionChecked As Boolean
        Get
            Return False
        End Get
    End Property
End Class
End Namespace
