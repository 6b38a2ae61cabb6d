' Keeps a list of channel objects and the child controls of one container control in step. Adding,
' inserting, replacing or removing a channel in the list adds it to or removes it from the
' container's children. In the other direction, a channel control added to or removed from the
' container joins or leaves the list through the container's ControlAdded and ControlRemoved
' events. Each side first checks whether the item is already present, and that check stops the two
' directions from re-entering each other endlessly. A second class is a filtered view that holds
' only the source collection's channels whose Unique state matches its own. It rebuilds whenever
' the source container's children change or the container raises _UniqueChanged.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Windows.Forms
Imports DALDATOR.Core.EventArgs
Imports DALDATOR.Core.INTERFACEs

''' <summary>
''' DebuggerDisplay shows the ToString result, Count=N, and the expandable converter lets a property
''' grid open the collection's members.
''' </summary>
<Diagnostics.DebuggerDisplay("{ToString}"), TypeConverter(GetType(ExpandableObjectConverter))>
Public Class OsiChannelCollection
    Inherits Collection(Of IOsiChannel)
    Implements IOsiChannelCollection

#Region "Constructor"
    ''' <summary>
    ''' The container is stored in a WithEvents field, so its ControlAdded and ControlRemoved
    ''' handlers attach here; passing Nothing leaves the list unlinked, because AddControl and
    ''' RemoveControl then return at once.
    ''' </summary>
    Public Sub New(vOsiControl As Control)
        _OsiControl = vOsiControl
    End Sub
#End Region

#Region "Properties"
    Private WithEvents _OsiControl As Control
#End Region

#Region "Overrides"
    Public Overrides Function ToString() As String
        Return String.Format("Count={0}", Count)
    End Function
#End Region

#Region "IDisposable Members"
    Public ReadOnly Property IsDisposed() As Boolean Implements IOsiChannelCollection.IsDisposed

    ''' <summary>
    ''' Runs only once; with disposing False it only marks the collection disposed and leaves the
    ''' channels and the container link alone.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If IsDisposed Then
            Exit Sub
        End If
        If disposing Then
            'Dispose OsiChannels in current Collection
            Dim restart As Boolean
            ' Each pass disposes and removes one channel, then leaves the For Each and starts
            ' over, because changing the list during enumeration invalidates the enumerator; the
            ' loop ends on a pass that finds no item. Every channel must implement IDisposable or
            ' the DirectCast throws.
            Do
                restart = False
                For Each _osiChannel In Me
                    DirectCast(_osiChannel, IDisposable).Dispose()
                    Remove(_osiChannel)
                    restart = True
                    Exit For
                Next
            Loop While restart
            'Dispose Managed Resources
            _OsiControl = Nothing
        End If
        _IsDisposed = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Me.Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#Region "Methods"
    ''' <summary>
    ''' Adds an osiChannel  
    ''' </summary>
    Public Sub Add(vOsiChannel As IOsiChannel) Implements IOsiChannelCollection.Add
        MyBase.Add(vOsiChannel)
    End Sub

    ''' <summary>
    ''' Removes an item with a specific index from the collection.
    ''' </summary>
    ''' <param name="index">The zero-based index of the element to remove.</param>
    Public Shadows Sub RemoveAt(index As Integer) Implements IOsiChannelCollection.RemoveAt
        MyBase.RemoveAt(index)
    End Sub

    Public Overloads Function Remove(osiChannel As IOsiChannel) As Boolean Implements INTERFACEs.IOsiChannelCollection.Remove
        Return MyBase.Remove(osiChannel)
    End Function

    Public Sub AddRange(collection As IOsiChannel()) Implements IOsiChannelCollection.AddRange
        For Each channel In collection
            Add(channel)
        Next
    End Sub

    Public Overloads Function IndexOf(osiChannel As IOsiChannel) As Integer Implements IOsiChannelCollection.IndexOf
        Return MyBase.IndexOf(osiChannel)
    End Function

    Public Overloads Function Contains(osiChannel As IOsiChannel) As Boolean Implements IOsiChannelCollection.Contains
        Return (MyBase.IndexOf(osiChannel) > -1)
    End Function

    ''' <summary>
    ''' Empties the list one channel at a time through Remove, so each one also passes through
    ''' RemoveItem and leaves the container; after one removal the enumeration is left and the
    ''' method calls itself, once per channel, until the base clear runs on an empty list.
    ''' </summary>
    Protected Overrides Sub ClearItems() Implements INTERFACEs.IOsiChannelCollection.ClearItems
        'Remove OsiChannel from Enumeration
        For Each _osiChannel As OsiChannel In Me
            Remove(_osiChannel)
            Exit For
        Next
        If Count = 0 Then
            MyBase.ClearItems()
        Else
            ClearItems()
        End If
    End Sub

    Public Overloads Sub Insert(index As Integer, osiChannel As IOsiChannel) Implements IOsiChannelCollection.Insert
        MyBase.Insert(index, osiChannel)
    End Sub
#End Region

#Region "Elements"
    Default Public Overloads ReadOnly Property Item(index As Integer) As IOsiChannel Implements INTERFACEs.IOsiChannelCollection.Item
        Get
            Return MyBase.Item(index)
        End Get
    End Property

    Public Overridable Overloads ReadOnly Property Items() As IList(Of IOsiChannel) Implements IOsiChannelCollection.Items
        Get
            Return MyBase.Items
        End Get
    End Property

    Public Shadows ReadOnly Property Owner() As IOsiControl Implements IOsiChannelCollection.Owner
        Get
            Return _OsiControl
        End Get
    End Property

    ''' <summary>
    ''' A channel control placed in the container has zoom switched off and joins the list; when the
    ''' list itself put it there, InsertItem finds it already present and does nothing, so it is not
    ''' stored twice.
    ''' </summary>
    Private Sub _OsiControl_ControlAdded(sender As Object, e As ControlEventArgs) Handles _OsiControl.ControlAdded
        If TypeOf e.Control Is IOsiChannel Then
            'disable zoom for this channel control
            DirectCast(DirectCast(e.Control, IOsiChannel), IZoomControl).SetZoomEnabled(False)
            Add(DirectCast(e.Control, OsiChannel))
        End If

    End Sub

    ''' <summary>
    ''' The old channel leaves the container only when a different object replaces it; AddControl
    ''' skips the new one if it is already a child, so setting the same item again changes nothing.
    ''' </summary>
    Protected Overrides Sub SetItem(index As Integer, item As IOsiChannel)
        Dim oldItem = Me(index)
        MyBase.SetItem(index, item)
        If oldItem IsNot item Then Me.RemoveControl(oldItem)
        Me.AddControl(item)
    End Sub

    Protected Overrides Sub InsertItem(index As Integer, item As IOsiChannel)
        Dim i = IndexOf(item)
        ' Duplicates are refused only when appending: with 3 items and the channel already at
        ' index 1, Add arrives with index 3 and returns, while Insert at index 0 would still store
        ' it again. This guard also ends the round trip in which AddControl raises ControlAdded
        ' and its handler calls Add.
        If i > -1 AndAlso index >= Count Then
            Exit Sub
        End If
        MyBase.InsertItem(index, item)
        Me.AddControl(item)
    End Sub

    ''' <summary>
    ''' Links only a channel that is a Control to a container that is a Control, and only when the
    ''' container does not already contain it, so ControlAdded is not raised again for an existing
    ''' child.
    ''' </summary>
    Private Sub AddControl(channel As IOsiChannel)
        If Not (TypeOf channel Is Control) Then
            Exit Sub
        End If
        If Not (TypeOf _OsiControl Is Control) Then
            Exit Sub
        End If
        If _OsiControl.Contains(DirectCast(channel, Control)) Then
            Exit Sub
        End If
        _OsiControl.Controls.Add(DirectCast(channel, Control))
    End Sub

    Public ReadOnly Property Count() As Integer Implements IOsiChannelCollection.Count
        Get
            Return MyBase.Count
        End Get
    End Property

    Public ReadOnly Property OsiControl As IOsiControl Implements IOsiChannelCollection.OsiControl
        Get
            Return _OsiControl
        End Get
    End Property

    ''' <summary>
    ''' When RemoveItem started this removal, the item is already gone from the list, so Remove just
    ''' returns False.
    ''' </summary>
    Private Sub _OsiControl_ControlRemoved(sender As Object, e As ControlEventArgs) Handles _OsiControl.ControlRemoved
        If TypeOf e.Control Is IOsiChannel Then
            Remove(DirectCast(e.Control, OsiChannel))
        End If
    End Sub

    ''' <summary>
    ''' The list entry is removed before the control, so the ControlRemoved handler that
    ''' RemoveControl triggers finds nothing left to remove.
    ''' </summary>
    Protected Overrides Sub RemoveItem(index As Integer)
        Dim channel = Item(index)
        MyBase.RemoveItem(index)
        Me.RemoveControl(channel)
    End Sub

    Private Sub RemoveControl(channel As IOsiChannel)
        If Not (TypeOf channel Is Control) Then
            Exit Sub
        End If
        If Not (TypeOf _OsiControl Is Control) Then
            Exit Sub
        End If
        If Not _OsiControl.Contains(DirectCast(channel, Control)) Then
            Exit Sub
        End If
        _OsiControl.Controls.Remove(DirectCast(channel, Control))
    End Sub
#End Region

End Class

''' <summary>
''' Passes Nothing to the base, so its own adds, removes and clears never touch the container's
''' children; it follows the source's container only through its own WithEvents fields.
''' </summary>
Public Class OsiChannelUniqueCollection
    Inherits OsiChannelCollection

#Region "Private Fields"
    Private WithEvents _OsiControl As IOsiControl
    Private WithEvents _OsiControlc As Control
    Private WithEvents _OsiChannels As IOsiChannelCollection
#End Region

#Region "Properties"
    Public ReadOnly Property Unique() As Enums.UniqueState
#End Region

#Region "Constructors"
    ''' <summary>
    ''' Both fields refer to the source's container, one typed for _UniqueChanged and one as Control
    ''' for the child events; the DirectCast throws unless that container is a Control or Nothing.
    ''' The list stays empty until one of those events arrives.
    ''' </summary>
    Public Sub New(osiChannels As IOsiChannelCollection, unique As Enums.UniqueState)
        MyBase.New(Nothing)
        Me._OsiChannels = osiChannels
        Me._Unique = unique
        Me._OsiControl = osiChannels.OsiControl
        Me._OsiControlc = DirectCast(Me._OsiControl, Control)
    End Sub
#End Region

#Region "IDiposable Members"
    Protected Overrides Sub Dispose(disposing As Boolean)
        If Me.IsDisposed Then
            Exit Sub
        End If
        ' Clearing the WithEvents fields detaches the rebuild handlers, and the list is then
        ' emptied, so the base disposes none of the channels owned by the source collection.
        Me._OsiControl = Nothing
        Me._OsiControlc = Nothing
        Me._OsiChannels = Nothing
        Me.Clear()
        MyBase.Dispose(disposing)
    End Sub
#End Region

#Region "Events"
    Private Sub _OsiControl_ControlAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles _OsiControlc.ControlAdded
        Me.SetStateUniqueChannels()
    End Sub

    Private Sub _OsiControl_ControlRemoved(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles _OsiControlc.ControlRemoved
        Me.SetStateUniqueChannels()
    End Sub

    Private Sub _OsiControl__UniqueChanged(ByVal sender As Object, ByVal e As OsiChannelEventArgs) Handles _OsiControl._UniqueChanged
        Me.SetStateUniqueChannels()
    End Sub

    ''' <summary>
    ''' Rebuilds from scratch: it clears the view, then adds every source channel whose Unique
    ''' equals this view's state, in source order.
    ''' </summary>
    Private Sub SetStateUniqueChannels()
        Me.Clear()
        Dim osiChannel As IOsiChannel
        For Each osiChannel In Me._OsiChannels
            If (osiChannel.Unique = Me.Unique) Then
                Me.Add(osiChannel)
            End If
        Next
    End Sub
#End Region

End Class
