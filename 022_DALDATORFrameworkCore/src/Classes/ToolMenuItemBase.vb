' Base for menu tools that keep their state current through PrepareSetStateCalling, which
' refreshes child tools, then the companion separator, then the item itself through SetState.
' Whenever the item gets a new owner, OwnerChanged chooses what triggers that refresh: the owning
' drop-down item's DropDownOpening, the internal timer when the item sits directly on a MenuStrip,
' or the owning ContextMenuStrip's Opening. Clicks go to the subclass's Clicked, and exceptions
' from each handler go to Basics.HandleException. SetLanguage and PerformLanguageChanged raise
' _LanguageChanged. Dispose stops the timer, drops the owners and releases the separator and child
' items.
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.EventArgs
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Namespace Classes

    <ToolboxBitmap(GetType(ToolStripMenuItem))> _
    <System.Diagnostics.DebuggerDisplay("{ToString}")> _
    Partial Public MustInherit Class ToolMenuItemBase : Inherits System.Windows.Forms.ToolStripMenuItem : Implements ITool

#Region "Fields"

        ''' <summary>
        ''' OwnerChanged switches this timer on only when the owner is a MenuStrip, and its Tick
        ''' then drives the refresh; SetState_Items reads its Enabled flag, so it must never be
        ''' Nothing before the first refresh.
        ''' </summary>
        Friend WithEvents _Updater__Default As ToolTimer
        ''' <summary>
        ''' Set by OwnerChanged to the drop-down item this item hangs under, so that item's
        ''' DropDownOpening refreshes this item's state.
        ''' </summary>
        Friend WithEvents _Updater__Owner_DropDownItem As System.Windows.Forms.ToolStripDropDownItem
        ''' <summary>
        ''' Set by OwnerChanged when the item sits directly on a context menu, whose Opening then
        ''' triggers the refresh.
        ''' </summary>
        Friend WithEvents _Updater__Owner_ContextMenuStrip As System.Windows.Forms.ContextMenuStrip
        Friend _SetStateEnabled As Boolean

#End Region '"Fields"

#Region "Construction and initialization."

        Public Sub New()

            MyBase.New()
            CreateInstance(100) 'Default interval is 100

        End Sub

        Public Sub New(ByVal vInterval As Integer)

            MyBase.New()
            CreateInstance(vInterval)

        End Sub

        ''' <summary>
        ''' Order matters: the timer must exist before SetState_Items reads its Enabled flag, the
        ''' separator before SetState_ToolStripSeparator reads it, and the subclass hooks must have
        ''' added child items before the first refresh walks DropDownItems.
        ''' </summary>
        Friend Sub CreateInstance(ByVal vInterval As Integer)

            _Updater__Default = New ToolTimer(Me)
            _Updater__Default.Interval = vInterval

            _ToolStripSeparator = CreateToolStripSeparator()
            _ToolStripSeparator.Visible = True

            Me.Name = Me.GetType.Name
            Me.Text = Me.GetType.Name

            SetToolTipText(Me.GetType.Name)
            SetShortCutKeys(System.Windows.Forms.Keys.None)

            CreateToolMenuItems()
            InsertToolMenuItems()

            PrepareSetStateCalling()

            ' Raised with the current Language, which is still Nothing here unless a subclass hook
            ' set it.
            PerformLanguageChanged()

        End Sub

#Region "Add here a customized initialization code."

        ''' <summary>
        ''' Run from CreateInstance before the first state refresh, so child items built and added
        ''' here are included in it.
        ''' </summary>
        Protected Overridable Sub CreateToolMenuItems()
        End Sub

        Protected Overridable Sub InsertToolMenuItems()
        End Sub

#End Region 'Add here a customized initialization code.

#End Region 'Construction and initialization.

#Region "Dispose"

        ''' <summary>
        ''' The timer is stopped before it is disposed, so no Tick arrives during teardown; clearing
        ''' the owner fields unhooks their events.
        ''' </summary>
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)

            If Not Me.IsDisposed Then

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
        ''' Disposing an item can remove it from DropDownItems and break the running For Each, so a
        ''' pass stops as soon as the count changes and starts over. The Do loop ends after a pass
        ''' leaves the count unchanged. If each Dispose removes its item, three children take three
        ''' passes that each dispose the first item, and a fourth pass over the empty collection
        ''' exits.
        ''' </summary>
        Protected Sub ReleaseToolMenuItems()

            Do
                Dim vCount As Integer = Me.DropDownItems.Count()
                For Each vToolMenuItem As System.IDisposable In Me.DropDownItems
                    vToolMenuItem.Dispose()
                    If vCount <> Me.DropDownItems.Count() Then
                        Exit For
                    End If
                Next vToolMenuItem

                If vCount = Me.DropDownItems.Count() Then
                    Exit Do
                End If
            Loop

        End Sub

#End Region 'Dispose

#Region "Subroutines and Classes"

        Protected MustOverride Sub Clicked(ByVal sender As Object, ByVal e As System.EventArgs)

        ''' <summary>
        ''' Stopping the timer and clearing both WithEvents fields first unhooks every trigger tied
        ''' to the previous owner, so at most one trigger is active after the switch.
        ''' </summary>
        Private Sub ToolMenuItemBase_OwnerChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.OwnerChanged

            If _Updater__Default Is Nothing Then Exit Sub

            _Updater__Default.Enabled = False

            _Updater__Owner_ContextMenuStrip = Nothing
            _Updater__Owner_DropDownItem = Nothing

            ' OwnerItem is tested before Owner, so an item nested in a drop-down uses
            ' DropDownOpening even when that menu starts on a MenuStrip; only an item placed
            ' directly on a MenuStrip gets the timer.
            If TypeOf Me.OwnerItem Is System.Windows.Forms.ToolStripDropDownItem Then

                _Updater__Owner_DropDownItem = CType(Me.OwnerItem, ToolStripDropDownItem)

            ElseIf TypeOf Me.Owner Is System.Windows.Forms.MenuStrip Then

                _Updater__Default.Enabled = True

            ElseIf TypeOf Me.Owner Is System.Windows.Forms.ContextMenuStrip Then

                _Updater__Owner_ContextMenuStrip = CType(Me.Owner, System.Windows.Forms.ContextMenuStrip)

            Else

                ' With no recognised owner, for example after removal from a strip, no trigger is
                ' set and no refresh runs.
                Exit Sub

            End If

            Try

                PrepareSetStateCalling()

            Catch ex As Exception

                Classes.Basics.HandleException(Me, ex)

            End Try

        End Sub

        ''' <summary>
        ''' One handler serves all three triggers; only the one OwnerChanged wired up is live.
        ''' </summary>
        Private Sub _Owner_DropDownItem_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles _Updater__Default.Tick, _Updater__Owner_DropDownItem.DropDownOpening, _Updater__Owner_ContextMenuStrip.Opening

            Try

                PrepareSetStateCalling()

            Catch ex As Exception

                Classes.Basics.HandleException(Me, ex)

            End Try

        End Sub

        Private Sub ToolButtonBase_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Click

            Try

                Clicked(sender, e)

            Catch ex As Exception

                Classes.Basics.HandleException(Me, ex)

            End Try

        End Sub

        Friend Sub PrepareSetStateCalling()

            SetState_Items()
            SetState_ToolStripSeparator()
            SetState()

        End Sub

        ''' <summary>
        ''' Skipped while the timer runs: a child of this type has this item as its OwnerItem, so it
        ''' refreshes itself through this item's DropDownOpening instead of on every tick.
        ''' </summary>
        Friend Sub SetState_Items()

            If Me.DropDownItems Is Nothing Then Exit Sub

            If Me.DropDownItems.Count = 0 Then Exit Sub
            If _Updater__Default.Enabled Then Exit Sub

            For Each vObject As Object In Me.DropDownItems

                If TypeOf vObject Is Global.DALDATOR.Framework.Core.INTERFACEs.ITool Then
                    CType(vObject, Global.DALDATOR.Framework.Core.INTERFACEs.ITool).SetState()
                End If

            Next vObject

        End Sub

        ''' <summary>
        ''' ShortcutKeys and ToolTipText are written through these ITool setters, because the
        ''' shadowing properties below expose only getters.
        ''' </summary>
        Public Sub SetShortCutKeys(ByVal value As System.Windows.Forms.Keys) Implements ITool.SetShortCutKeys
            MyBase.ShortcutKeys = value
        End Sub

        Public Sub SetToolTipText(ByVal value As String) Implements ITool.SetToolTipText

            MyBase.ToolTipText() = value

        End Sub

        Public Shadows ReadOnly Property ShortCutKeys() As System.Windows.Forms.Keys
            <System.Diagnostics.DebuggerNonUserCode()> Get
                Return MyBase.ShortCutKeys()
            End Get
        End Property

        Public Shadows ReadOnly Property ToolTipText() As String
            Get
                Return MyBase.ToolTipText()
            End Get
        End Property

        ''' <summary>
        ''' Feeds DebuggerDisplay. Each value comes from IToolEnabledProperty, IToolVisibleProperty
        ''' or IToolTextProperty when the subclass implements it, otherwise from the base property,
        ''' for example Text=Open, Enabled=True, Visible=False.
        ''' </summary>
        Public Overrides Function ToString() As String

            If Me.IsDisposed Then Return "<Disposed>"

            Dim vEnabled As Boolean

            If TypeOf Me Is IToolEnabledProperty Then
                vEnabled = (CType(Me, IToolEnabledProperty)).Enabled
            Else
                vEnabled = Me.Enabled
            End If

            Dim vVisible As Boolean

            If TypeOf Me Is IToolVisibleProperty Then
                vVisible = (CType(Me, IToolVisibleProperty)).Visible
            Else
                vVisible = Me.Visible
            End If

            Dim vText As String

            If TypeOf Me Is IToolTextProperty Then
                vText = (CType(Me, IToolTextProperty)).Text
            Else
                vText = Me.Text
            End If

            Return String.Format("Text={0}, Enabled={1}, Visible={2}", vText, vEnabled, vVisible)

        End Function

#End Region 'Subroutines and Classes

#Region "ILanguageProperty"

        <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
            Public Sub PerformLanguageChanged() Implements ILanguageProperty.PerformLanguageChanged
            OnLanguageChanged(New LanguageChangedEventArgs(Me.Language))
        End Sub

        ''' <summary>
        ''' Compares by reference: passing the instance already held raises no event, whereas
        ''' PerformLanguageChanged raises it every time with the current value.
        ''' </summary>
        Public Sub SetLanguage(ByVal value As Global.DALDATOR.Framework.Core.INTERFACEs.ILanguage) Implements Global.DALDATOR.Framework.Core.INTERFACEs.ILanguageProperty.SetLanguage

            If _Language Is value Then Exit Sub
            _Language = value
            OnLanguageChanged(New LanguageChangedEventArgs(value))

        End Sub

        <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
        Protected Overridable Sub OnLanguageChanged(ByVal e As Global.DALDATOR.Framework.Core.EventArgs.LanguageChangedEventArgs)
            RaiseEvent _LanguageChanged(Me, e)
        End Sub

        '''<summary> Implements ILanguageProperty Event _LanguageChanged. </summary>
        Public Event _LanguageChanged As Global.DALDATOR.Framework.Core.INTERFACEs.ILanguageProperty._LanguageChangedEventHandler Implements Global.DALDATOR.Framework.Core.INTERFACEs.ILanguageProperty._LanguageChanged

        '''<summary> Implements ILanguageProperty Property Language. </summary>
        Private _Language As ILanguage
        <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
        Public ReadOnly Property Language() As Global.DALDATOR.Framework.Core.INTERFACEs.ILanguage Implements Global.DALDATOR.Framework.Core.INTERFACEs.ILanguageProperty.Language
            Get
                Return _Language
            End Get
        End Property

#End Region 'ILanguageProperty

#Region "Fields for designer."

        Friend WithEvents _ToolStripSeparator As System.Windows.Forms.ToolStripSeparator

#End Region 'Fields for designer.


#Region "Subroutines and Classes"

        ''' <summary>
        ''' Overridable so a subclass can supply its own separator; called once, from
        ''' CreateInstance.
        ''' </summary>
        Protected Overridable Function CreateToolStripSeparator() As System.Windows.Forms.ToolStripSeparator
            Return New System.Windows.Forms.ToolStripSeparator
        End Function

        Friend Sub DisposeToolStripSeparator()

            If _ToolStripSeparator Is Nothing Then

                Exit Sub

            End If

            ' A separator that has an OwnerItem is only dereferenced here, not disposed.
            If _ToolStripSeparator.OwnerItem Is Nothing Then
                _ToolStripSeparator.Dispose()
            End If

            _ToolStripSeparator = Nothing


        End Sub

        ''' <summary>
        ''' The separator follows the item's IToolVisibleProperty.Visible; without that interface it
        ''' keeps the Visible=True set in CreateInstance.
        ''' </summary>
        Friend Sub SetState_ToolStripSeparator()

            If _ToolStripSeparator Is Nothing Then Exit Sub
            If Not TypeOf Me Is IToolVisibleProperty Then Exit Sub

            _ToolStripSeparator.Visible = CType(Me, IToolVisibleProperty).Visible

        End Sub

        Public ReadOnly Property ToolStripSeparator() As System.Windows.Forms.ToolStripSeparator
            Get
                Return _ToolStripSeparator
            End Get
        End Property

#End Region 'Subroutines and Classes

    End Class 'ToolMenuItemBase

End Namespace 'DALDATOR.Framework.Core.Classes
