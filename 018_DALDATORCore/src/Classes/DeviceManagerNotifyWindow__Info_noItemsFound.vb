' Shows a label reading "No items found" over the split window's panel whenever the item
' collection it watches is empty. It takes the collection from the split window and takes it again
' each time the split window reports that its items changed. Every change to that collection's
' content or status re-runs setState.
Imports DALDATOR.Core.Classes
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.EventArgs
Namespace Classes
Friend Class DeviceManagerNotifyWindow__Info_noItemsFound

    Friend WithEvents _splittedWindow As DeviceManagerSplittedWindow
    Friend WithEvents _items As INTERFACEs.ITCollection

    Public Sub New(ByVal splittedWindow As DeviceManagerSplittedWindow, ByVal deviceManager__lng As INTERFACEs.IDeviceManager)
        MyBase.New(splittedWindow._panel_window, deviceManager__lng)
        Me.InitializeComponent()
        Me._splittedWindow = splittedWindow
        ' Assigning this WithEvents field attaches the Handles subscriptions below to the split
        ' window's current collection.
        Me._items = splittedWindow.Items
        Me._label.Dock = DockStyle.Fill
        Me.setState()
    End Sub

    Private Sub _splittedWindow__itemsChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _splittedWindow._itemsChanged
        ' Re-reading Items detaches the handlers from the old collection and attaches them to the
        ' new one before the state is recomputed.
        Me._items = Me._splittedWindow.Items
        Call Me.setState()
    End Sub
    
    Private Sub _items__MonitoredContentChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _items._MonitoredContentChanged
        Call Me.setState()
    End Sub
    Private Sub _items__Refreshed(ByVal sender As Object, ByVal e As System.EventArgs) Handles _items._Refreshed
    End Sub
    Private Sub _items__StatusChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _items._StatusChanged
        Me.setState()
    End Sub

    Public Overrides Sub OnShowing()
        Call MyBase.OnShowing()
    End Sub
    Public Overrides Sub OnHiding()
        Call MyBase.OnHiding()
    End Sub
    
    Protected Overrides Sub setStateLanguage(ByVal language As INTERFACEs.ILanguage)
        Dim no_items_found As String = "No items found"
        ' The English text is passed to Get as the default, and it stays as it is when no language
        ' is given.
        If language IsNot Nothing Then no_items_found = language.Get(TranslateDeviceManager.NotItemsFound, no_items_found)
        Me._label.Text = no_items_found
    End Sub
    Public Overrides ReadOnly Property Shown() As Boolean
        Get
            ' True only when both references are set and the collection holds zero items; a Count
            ' of 3 gives False.
            If Me._splittedWindow Is Nothing Then
                Return False
            ElseIf Me._items Is Nothing Then
                Return False
            Else
                Return Me._items.Count = 0
            End If
        End Get
    End Property

End Class
End Namespace
