Imports System.Windows.Forms

''' <summary>
''' ContextMenu für die Aufnahme von Toolitems
''' </summary>
Public Class ToolContextMenuCarSystemTools
    Inherits ToolContextMenuBase

    ''' <summary>
    ''' ctor - Der übergebene Menüpunkt kann ein Submenu haben
    ''' </summary>
    Public Sub New(ByVal topMenuItem As System.Windows.Forms.ToolStripMenuItem)
        MyBase.New()
        ' CType throws InvalidCastException unless topMenuItem is a
        ' ToolMenuItemCarSystemTools.
        moveItems(CType(topMenuItem, ToolMenuItemCarSystemTools))
        MyBase.ShowCheckMargin = False
    End Sub

    ''' <summary>
    ''' ctor - Der Array kann vom Typ ToolMenuItemBase[] sein und umfganreiche Submenus enthalten
    ''' </summary>
    Public Sub New(ByVal menuItemArray() As ToolStripItem)
        MyBase.New()
        MyBase.Items.AddRange(menuItemArray)
        MyBase.ShowCheckMargin = False
    End Sub

    ''' <summary>
    ''' Kopiert die ToolMenuItemBase-Items in die eigentliche Collection
    ''' </summary>
    Private Sub moveItems(ByVal toolMenuItemBase As ToolMenuItemCarSystemTools)
        Dim _items() As ToolStripItem = ItemsFromToolMenuItem(toolMenuItemBase)
        ' The dropdown is already cleared when the items are added here.
        MyBase.Items.AddRange(_items)
        _items = Nothing
    End Sub

    ''' <summary>
    ''' Extrahiert die SubItems und entfernt sie aus der übergebenen Instanz
    ''' </summary>
    Protected Function ItemsFromToolMenuItem(ByVal toolMenuItem As ToolMenuItemBase) As ToolStripItem()
        Dim _itemArray As New List(Of ToolStripItem)
        Dim _del As Integer
TopLevel:
        ' _del holds the count at the start of a pass. If the count changes during the pass,
        ' it restarts, and items already collected stay in the list.
        _del = toolMenuItem.DropDownItems.Count
        For i As Integer = 0 To toolMenuItem.DropDownItems.Count - 1
            _itemArray.Add(toolMenuItem.DropDownItems(i))
            If TypeOf toolMenuItem.DropDownItems(i) Is ToolStripSeparator Then
            ElseIf i = 0 Then
            End If
            If _del <> toolMenuItem.DropDownItems.Count Then
                GoTo TopLevel
            End If
        Next
        ' Runs only after collecting, so indexing is not disturbed. An empty dropdown yields
        ' an empty array.
        toolMenuItem.DropDownItems.Clear()
        Return _itemArray.ToArray()
    End Function
End Class
