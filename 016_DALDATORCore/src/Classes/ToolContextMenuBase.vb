' Context menus built from tool menu items. _ToolContextMenuBase holds an array of
' _ToolMenuItemBase. Each time it opens, it clears itself and moves every item's sub-items in,
' separating the groups with a blank label and a separator. On close, each item's closed hook runs
' with its owner flag cleared, and the inserted labels and separators are disposed.
' ToolContextMenuBase, in the obsolete region, instead holds its own items and refreshes their
' state and language through IToolStateFunction and ILanguageProperty.
Namespace Classes

  ''' <summary>
  ''' Nicht ableiten und direkt verwenden!!!
  ''' </summary>
  <System.ComponentModel.TypeConverterAttribute(GetType(System.ComponentModel.ExpandableObjectConverter))> _
  <System.Diagnostics.DebuggerDisplay("{ToString}")> _
  Public Class _ToolContextMenuBase
    Inherits System.Windows.Forms.ContextMenuStrip

    Public Sub New(ByVal vToolMenuItems As _ToolMenuItemBase())
      MyBase.New()
      _vToolMenuItems = vToolMenuItems

      MyBase.Name = Me.GetType.Name
    End Sub

    Private Sub _ToolContextMenuBase_Disposed(sender As Object, e As System.EventArgs) Handles Me.Disposed
      If IsDisposed Then Exit Sub
      _vToolMenuItems = Nothing
    End Sub

    Public ReadOnly Property ToolMenuItems() As _ToolMenuItemBase()
      Get
        Return _vToolMenuItems
      End Get
    End Property
    Private _vToolMenuItems As _ToolMenuItemBase()

    Public ReadOnly Property IsOpening() As Boolean
      Get
        Return _vIsOpening
      End Get
    End Property
    Private _vIsOpening As Boolean

    Public Overrides Function ToString() As String
      Return MyBase.ToString()
    End Function

    Protected Overrides Sub OnOpening(ByVal e As System.ComponentModel.CancelEventArgs)
      Try
        _vIsOpening = True

        MyBase.OnOpening(e)

        ' Whatever the previous opening left behind is cleared first. With a Nothing array the
        ' method returns here, leaving the menu empty and e.Cancel as the Opening handlers set it.
        Me.Items.Clear()

        If _vToolMenuItems Is Nothing Then Exit Sub


        Dim vCurrentToolLabel As System.Windows.Forms.ToolStripLabel = Nothing
        Dim vCurrentToolSeparator As System.Windows.Forms.ToolStripSeparator = Nothing

        ' Walks the array backwards and always inserts at index 0, so the final order follows the
        ' array. With items A, B, C: C's sub-items go in first. For B, a separator and then a
        ' blank label are inserted at 0, followed by B's sub-items, giving B, label, separator, C.
        ' A then ends up first, so every group after the first is preceded by a label and a
        ' separator.
        For i As Integer = _vToolMenuItems.Length - 1 To 0 Step -1
          If i < (_vToolMenuItems.Length - 1) Then
            vCurrentToolSeparator = New System.Windows.Forms.ToolStripSeparator
            ' The "Inner" name is how DisposeToolStripInnerItems finds these after closing.
            vCurrentToolSeparator.Name = "Inner"
            Me.Items.Insert(0, vCurrentToolSeparator)

            vCurrentToolLabel = New System.Windows.Forms.ToolStripLabel(" ")
            vCurrentToolLabel.Name = "Inner"
            Me.Items.Insert(0, vCurrentToolLabel)
          End If

          ' The owner flag is set before the item's opening hook runs, so the hook already sees
          ' it.
          _vToolMenuItems(i).IsToolContextMyOwner = True
          _vToolMenuItems(i).PerformToolMenuItemOpening()
          MoveToolMenuItemToMe(_vToolMenuItems(i), 0)
        Next

        vCurrentToolLabel = Nothing
        vCurrentToolSeparator = Nothing

        ' Forces the menu to open even if an Opening handler, raised by the base call above, set
        ' Cancel.
        e.Cancel = False

      Catch ex As Exception
        DALDATOR.Core.Classes.Debug.WriteError(Me, ex.Message)
      Finally
        _vIsOpening = False
      End Try
    End Sub

    Protected Overrides Sub OnClosed(ByVal e As System.Windows.Forms.ToolStripDropDownClosedEventArgs)
      Try
        MyBase.OnClosed(e)

        ' Each item's closed hook runs, with its owner flag cleared, before the inserted labels
        ' and separators are disposed.
        Me.RestoreToolMenuItems()
        Me.DisposeToolStripInnerItems()

      Catch ex As Exception
        DALDATOR.Core.Classes.Debug.WriteError(Me, ex.Message)
      End Try
    End Sub

    Protected Overridable Sub MoveToolMenuItemToMe(ByVal vMenuItem As _ToolMenuItemBase, ByVal vIndex As Integer)
      vMenuItem.MoveSubMenuItemsTo(Me, vIndex)
    End Sub

    Protected Overridable Sub RestoreToolMenuItems()
      If _vToolMenuItems Is Nothing Then Exit Sub

      For Each _ToolMenuItems In _vToolMenuItems
        _ToolMenuItems.IsToolContextMyOwner = False
        _ToolMenuItems.PerformToolMenuItemClosed()
      Next
    End Sub

    Protected Sub DisposeToolStripInnerItems()
' Disposing a ToolStripItem removes it from Items, which would break the running For Each. The
' search therefore restarts from the top after each disposal until no "Inner" item is left.
SearchStart:
      For Each vToolStripItem As System.Windows.Forms.ToolStripItem In Me.Items
        If vToolStripItem.Name = "Inner" Then
          vToolStripItem.Dispose()
          GoTo SearchStart
        End If
      Next
    End Sub

    Protected Overridable Sub RestoreToolMenuItem(ByVal vMenuItem As _ToolMenuItemBase)
      vMenuItem.RestoreSubItems()
    End Sub


  End Class

#Region "OBSOLETE"

  ''' <summary>
  ''' OnOpening refreshes the items and OnClosed adds nothing; both call the base method, so
  ''' Opening and Closed handlers are raised for this menu.
  ''' </summary>
  Public MustInherit Class ToolContextMenuBase
    Inherits System.Windows.Forms.ContextMenuStrip
    Implements INTERFACEs.ILanguageProperty

    Public Sub New()
      MyBase.New()
      MyBase.Name = Me.GetType.Name

      MyBase.ShowCheckMargin = True

      PerformLanguageChanged()
    End Sub

    Protected Overrides Sub OnOpening(ByVal e As System.ComponentModel.CancelEventArgs)
      ' SetState runs before the base call, so items are refreshed before Opening handlers run and
      ' before the menu is shown.
      SetState()
      MyBase.OnOpening(e)
    End Sub

    Protected Overrides Sub OnClosed(ByVal e As System.Windows.Forms.ToolStripDropDownClosedEventArgs)
      MyBase.OnClosed(e)
    End Sub

    Public Overridable Sub SetState()
      For Each item In Me.Items
        If TypeOf item Is INTERFACEs.IToolStateFunction Then
          DirectCast(item, INTERFACEs.IToolStateFunction).SetState()
        End If
      Next
    End Sub

    Public Overrides Function ToString() As String
      Return MyBase.ToString
    End Function

#Region "LANGUAGE"
    <DebuggerNonUserCode()> _
    Public Sub PerformLanguageChanged() Implements INTERFACEs.ILanguageProperty.PerformLanguageChanged
      OnLanguageChanged(New EventArgs.LanguageChangedEventArgs(Language))
    End Sub

    Public Sub SetLanguage(value As INTERFACEs.ILanguage) Implements INTERFACEs.ILanguageProperty.SetLanguage
      If _Language Is value Then Exit Sub
      _Language = value

      ' Items implementing ILanguageProperty receive the new language before this menu raises its
      ' own event. The same-reference check above means nothing is forwarded when the language is
      ' unchanged.
      For Each item In Me.Items
        If TypeOf item Is INTERFACEs.ILanguageProperty Then
          DirectCast(item, INTERFACEs.ILanguageProperty).SetLanguage(value)
        End If
      Next
      OnLanguageChanged(New EventArgs.LanguageChangedEventArgs(value))
    End Sub

    <DebuggerNonUserCode()> _
    Protected Overridable Sub OnLanguageChanged(e As EventArgs.LanguageChangedEventArgs)
      RaiseEvent _LanguageChanged(Me, e)
    End Sub

    Public Event _LanguageChanged As INTERFACEs.ILanguageProperty._LanguageChangedEventHandler Implements INTERFACEs.ILanguageProperty._LanguageChanged

    Public ReadOnly Property Language() As INTERFACEs.ILanguage Implements INTERFACEs.ILanguageProperty.Language
      <DebuggerNonUserCode()> _
      Get
        Return _Language
      End Get
    End Property
    Private _Language As INTERFACEs.ILanguage

#End Region


  End Class

#End Region

End Namespace
