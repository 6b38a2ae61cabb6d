' Menu item base that keeps its state, its drop-down children and a companion separator current by
' calling the abstract SetState whenever the user can see it. When the owner changes, one refresh
' trigger is chosen: the parent item's DropDownOpening, a ContextMenuStrip's Opening, or the
' ToolTimer's ticks when the item sits on a MenuStrip. Each refresh runs PrepareSetStateCalling,
' which updates ITool children first, then the separator, then the item itself. Subclasses build
' the drop-down in the CreateToolMenuItems and InsertToolMenuItems hooks and handle clicks in
' Clicked. Exceptions from refreshes and clicks go to HandleException.
Imports System.ComponentModel
Imports System.Windows.Forms
Imports DALDATOR.Core.EventArgs
Imports DALDATOR.Core.INTERFACEs

Namespace Classes

    <ToolboxBitmap(GetType(ToolStripMenuItem)), DebuggerDisplay("{ToString}")> Partial Public MustInherit Class ToolMenuItemBase
        Inherits ToolStripMenuItem
        Implements ITool

        ''' <summary>
        ''' This class creates the separator and keeps its visibility in step, but never adds it to
        ''' any strip.
        ''' </summary>
        Friend WithEvents _ToolStripSeparator As ToolStripSeparator

        Protected Overridable Function CreateToolStripSeparator() As ToolStripSeparator
            Return New ToolStripSeparator
        End Function

        ''' <summary>
        ''' An owned separator is left for its owner item to dispose, so only an unowned one is
        ''' disposed here. The field is cleared either way, which makes later calls no-ops.
        ''' </summary>
        Friend Sub DisposeToolStripSeparator()
            If _ToolStripSeparator Is Nothing Then
                Return
            End If

            If _ToolStripSeparator.OwnerItem Is Nothing Then
                _ToolStripSeparator.Dispose()
            End If

            _ToolStripSeparator = Nothing
        End Sub

        ''' <summary>
        ''' Visibility is copied only from items that implement IToolVisibleProperty; for other
        ''' items the separator keeps whatever it was set to.
        ''' </summary>
        Friend Sub SetState_ToolStripSeparator()
            If _ToolStripSeparator Is Nothing Then
                Return
            End If

            If TypeOf Me Is IToolVisibleProperty Then
                _ToolStripSeparator.Visible = CType(Me, IToolVisibleProperty).Visible
            End If
        End Sub

        Public ReadOnly Property ToolStripSeparator() As ToolStripSeparator
            Get
                Return _ToolStripSeparator
            End Get
        End Property

        ''' <summary>
        ''' At most one of these three drives refreshes, and OwnerChanged chooses which. Because
        ''' they are WithEvents, assigning Nothing to one unhooks its handler.
        ''' </summary>
        Friend WithEvents _Updater__Default As ToolTimer
        Friend WithEvents _Updater__Owner_DropDownItem As ToolStripDropDownItem
        Friend WithEvents _Updater__Owner_ContextMenuStrip As ContextMenuStrip

        Friend _SetStateEnabled As Boolean

        Public Sub New()
            MyBase.New()

            CreateInstance(100)
        End Sub

        Public Sub New(ByVal vInterval As Integer)
            MyBase.New()

            CreateInstance(vInterval)
        End Sub

        ''' <summary>
        ''' Runs from the base constructor, so the overridable hooks and SetState reached here
        ''' execute before any derived constructor body or field initializer. Children are built
        ''' before the first refresh walks them.
        ''' </summary>
        Friend Sub CreateInstance(ByVal vInterval As Integer)
            _Updater__Default = New ToolTimer(Me)
            _Updater__Default.Interval = vInterval

            _ToolStripSeparator = CreateToolStripSeparator()
            _ToolStripSeparator.Visible = True

            Name = MyBase.GetType.Name
            Text = MyBase.GetType.Name
            SetToolTipText(MyBase.GetType.Name)
            SetShortCutKeys(Keys.None)

            CreateToolMenuItems()
            InsertToolMenuItems()
            PrepareSetStateCalling()
            PerformLanguageChanged()
        End Sub

        Protected Overridable Sub CreateToolMenuItems()

        End Sub

        Protected Overridable Sub InsertToolMenuItems()

        End Sub

        ''' <summary>
        ''' Stops the timer before disposing it. Clearing the owner fields detaches the handlers
        ''' from menus that may outlive this item.
        ''' </summary>
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If Not IsDisposed Then
                If _Updater__Default IsNot Nothing Then
                    _Updater__Default.Enabled = False
                    _Updater__Default.Dispose()
                    _Updater__Default = Nothing
                End If
                _Updater__Owner_ContextMenuStrip = Nothing
                _Updater__Owner_DropDownItem = Nothing
                DisposeToolStripSeparator()
                ReleaseToolMenuItems()
            End If

            MyBase.Dispose(disposing)
        End Sub

        ''' <summary>
        ''' Disposing an item can remove it from DropDownItems, which would break the For Each. So
        ''' whenever the count changes, the loop restarts on a fresh enumeration, and it ends after
        ''' a pass with no count change or at once on an empty list.
        ''' </summary>
        Protected Sub ReleaseToolMenuItems()
            Dim old As Integer
restart:
            old = DropDownItems.Count

            For Each x As IDisposable In DropDownItems

                x.Dispose()

                If old <> DropDownItems.Count Then
                    GoTo restart
                End If
            Next
        End Sub

        Private Sub ToolMenuItemBase_OwnerChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.OwnerChanged
            If _Updater__Default Is Nothing Then
                Return
            End If

            ' All triggers are reset first. A parent drop-down item is checked before the strip
            ' type, so an item moved from a MenuStrip into a submenu stops its timer and refreshes
            ' on DropDownOpening instead. Any other owner, including none, gets no trigger and no
            ' refresh.
            _Updater__Default.Enabled = False
            _Updater__Owner_ContextMenuStrip = Nothing
            _Updater__Owner_DropDownItem = Nothing

            If TypeOf Me.OwnerItem Is ToolStripDropDownItem Then
                _Updater__Owner_DropDownItem = CType(Me.OwnerItem, ToolStripDropDownItem)
            ElseIf TypeOf Me.Owner Is MenuStrip Then
                _Updater__Default.Enabled = True
            ElseIf TypeOf Me.Owner Is ContextMenuStrip Then
                _Updater__Owner_ContextMenuStrip = CType(Me.Owner, ContextMenuStrip)
            Else
                Return
            End If

            ' Refreshes at once so the item is correct in its new place without waiting for the
            ' first trigger.
            Try
                PrepareSetStateCalling()
            Catch ex As Exception
                HandleException(Me, ex)
            End Try
        End Sub

        Private Sub _Owner_DropDownItem_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles _Updater__Owner_DropDownItem.DropDownOpening, _Updater__Default.Tick, _Updater__Owner_ContextMenuStrip.Opening
            Try
                PrepareSetStateCalling()
            Catch ex As Exception
                HandleException(Me, ex)
            End Try
        End Sub

        Private Sub ToolButtonBase_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Click
            Try
                Clicked(sender, e)
            Catch ex As Exception
                HandleException(Me, ex)
            End Try
        End Sub

        Protected MustOverride Sub Clicked(ByVal sender As Object, ByVal e As System.EventArgs)
        ''' <summary>
        ''' Refreshes the tool's state; the timer calls it on every tick.
        ''' </summary>
        Protected MustOverride Sub SetState() Implements INTERFACEs.IToolStateFunction.SetState

        ''' <summary>
        ''' The separator copies Visible before SetState runs, so a change that SetState makes to
        ''' Visible reaches the separator only on the next refresh.
        ''' </summary>
        Friend Sub PrepareSetStateCalling()

            SetState_Items()
            SetState_ToolStripSeparator()
            SetState()
        End Sub

        Friend Sub SetState_Items()
            If DropDownItems Is Nothing Then
                Return
            End If

            If DropDownItems.Count = 0 Then
                Return
            End If

            ' Children are refreshed from here only when the timer is off, that is, in a drop-down
            ' or a context menu. Entries that are not ITool are skipped.
            If _Updater__Default.Enabled Then
                Return
            End If

            For Each item As Object In DropDownItems
                If TypeOf item Is ITool Then
                    CType(item, ITool).SetState()
                End If
            Next
        End Sub

#Region "Properties"

        Public Sub SetShortCutKeys(ByVal value As Keys) Implements ITool.SetShortCutKeys
            MyBase.ShortcutKeys = value
        End Sub

        Public Sub SetToolTipText(ByVal value As String) Implements ITool.SetToolTipText
            MyBase.ToolTipText = value
        End Sub

        <DebuggerNonUserCode()> Overloads ReadOnly Property ShortCutKeys() As Keys Implements IToolShortcutProperty.ShortCutKeys
            Get
                Return MyBase.ShortcutKeys
            End Get
        End Property

        Overloads ReadOnly Property ToolTipText() As String Implements IToolTipTextProperty.ToolTipText
            Get
                Return MyBase.ToolTipText
            End Get
        End Property
#End Region

#Region "Events & Methods"

        ''' <summary>
        ''' Shown by DebuggerDisplay. Values from IToolEnabledProperty, IToolVisibleProperty or
        ''' IToolTextProperty are preferred over the base ones, giving for example "Text=Open,
        ''' Enabled=True, Visible=False".
        ''' </summary>
        Public Overrides Function ToString() As String
            If IsDisposed Then
                Return "<Disposed>" ' do not localize
            End If

            Dim enabled As Boolean
            If TypeOf Me Is IToolEnabledProperty Then
                enabled = CType(Me, IToolEnabledProperty).Enabled
            Else
                enabled = Me.Enabled
            End If

            Dim visible As Boolean
            If TypeOf Me Is IToolVisibleProperty Then
                visible = CType(Me, IToolVisibleProperty).Visible
            Else
                visible = Me.Visible
            End If

            Dim text As String
            If TypeOf Me Is IToolTextProperty Then
                text = CType(Me, IToolTextProperty).Text
            Else
                text = Me.Text
            End If

            Return String.Format("Text={0}, Enabled={1}, Visible={2}", text, enabled, visible) ' do not localize
        End Function
#End Region

#Region "Language"

        ''' <summary>
        ''' Raises the event even when nothing changed, with the current language, which is Nothing
        ''' during construction.
        ''' </summary>
        <DebuggerNonUserCode()> Public Sub PerformLanguageChanged() Implements ILanguageProperty.PerformLanguageChanged
            OnLanguageChanged(New LanguageChangedEventArgs(Language))
        End Sub

        Private _Language As ILanguage
        ''' <summary>
        ''' Compared by reference, so assigning the same instance again raises nothing.
        ''' </summary>
        Public Sub SetLanguage(ByVal value As ILanguage) Implements ILanguageProperty.SetLanguage
            If _Language Is value Then Return

            _Language = value
            OnLanguageChanged(New LanguageChangedEventArgs(value))
        End Sub

        <DebuggerNonUserCode()> Protected Overridable Sub OnLanguageChanged(ByVal e As LanguageChangedEventArgs)
            RaiseEvent _LanguageChanged(Me, e)
        End Sub
        Public Event _LanguageChanged As ILanguageProperty._LanguageChangedEventHandler Implements ILanguageProperty._LanguageChanged
        <DebuggerNonUserCode()> Public ReadOnly Property Language() As ILanguage Implements ILanguageProperty.Language
            Get
                Return _Language
            End Get
        End Property

#End Region

    End Class

End Namespace
