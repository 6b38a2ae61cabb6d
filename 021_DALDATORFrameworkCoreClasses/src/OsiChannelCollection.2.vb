Option Strict On
Option Explicit On

Imports System.ComponentModel
Imports System.Collections.ObjectModel

Imports DALDATOR.Framework.Core.INTERFACEs

Namespace DALDATOR.Framework.Core.Classes
    ''' <summary>
    ''' This Class allows to handle IOsiChannel in a collection. This collection can be add/fill/remove channels into a IOsiControl.
    ''' This class inherites a collection of IOsiChannel so you can use all the methods and properties of Collection
    ''' </summary>
    ''' <remarks>You must create a new instance of this class by precising the IOsiControl that will own this collection</remarks>
    <DebuggerDisplay("{ToString}")> _
    <TypeConverter(GetType(ExpandableObjectConverter))> _
    Public Class OsiChannelCollection : Inherits Collection(Of IOsiChannel) : Implements IOsiChannelCollection

        ''' <summary>
        ''' The Control that owns this collection
        ''' </summary>
        Private WithEvents _OsiControl As Control

        ''' <summary>
        ''' Create a new collection of IOsiChannel and specify the Control that will own this Collection to manage channels into the good
        ''' Control
        ''' </summary>
        Public Sub New(ByVal vOsiControl As Control)
            Me._OsiControl = vOsiControl
        End Sub

        ''' <summary>
        ''' Override the method to display the informations on ToString
        ''' </summary>
        Public Overrides Function ToString() As String
            Return String.Format("Count={0}", Me.Count)
        End Function

        ''' <summary>
        ''' Indicates if the collection was disposed. 
        ''' </summary>
        Public ReadOnly Property IsDisposed() As Boolean Implements INTERFACEs.IDisposed.IsDisposed
            Get
                Return Me._IsDisposed
            End Get
        End Property
        Dim _IsDisposed As Boolean

        ''' <summary>
        ''' Dispose the collection
        ''' </summary>
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Me._IsDisposed Then Return
            If disposing Then
                ' Each pass disposes the first channel and restarts enumeration, since disposing
                ' may remove it from this collection. The loop ends only when a pass finds no
                ' items, so a channel that its Dispose leaves here is removed explicitly.
                Dim disposedOne As Boolean = True
                Do While disposedOne
                    disposedOne = False
                    For Each channel As INTERFACEs.IOsiChannel In Me
                        channel.Dispose()
                        Remove(channel)
                        disposedOne = True
                        Exit For
                    Next
                Loop
                Me._OsiControl = Nothing
            End If
            Me._IsDisposed = True
        End Sub

        ''' <summary>
        ''' Dipose collection
        ''' </summary>
        Public Sub Dispose() Implements INTERFACEs.ICollection(Of INTERFACEs.IOsiChannel).Dispose
            Me.Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

        ''' <summary>
        ''' Add a channel into the collection
        ''' </summary>
        ''' <param name="vOsiChannel">The channel to add</param>
        ''' <remarks>If Me._OsiControl is valid then we add also the channel to the control</remarks>
        Public Shadows Sub Add(ByVal vOsiChannel As INTERFACEs.IOsiChannel) Implements INTERFACEs.IOsiChannelCollection.Add
            MyBase.Add(vOsiChannel)
        End Sub

        ''' <summary>
        ''' Remove the channel at the specified index
        ''' </summary>
        Public Shadows Sub RemoveAt(ByVal index As Integer) Implements INTERFACEs.IOsiChannelCollection.RemoveAt
            MyBase.RemoveAt(index)
        End Sub

        ''' <summary>
        ''' Remove the specify channel
        ''' </summary>
        Public Shadows Function Remove(ByVal osiChannel As INTERFACEs.IOsiChannel) As Boolean Implements INTERFACEs.IOsiChannelCollection.Remove
            Return MyBase.Remove(osiChannel)
        End Function

        Public Sub AddRange(ByVal collection As INTERFACEs.IOsiChannel()) Implements INTERFACEs.IOsiChannelCollection.AddRange
            For Each channel As IOsiChannel In collection
                Me.Add(channel)
            Next
        End Sub

        ''' <summary>
        ''' Return the index of a specify channel
        ''' </summary>
        Public Shadows Function IndexOf(ByVal osiChannel As INTERFACEs.IOsiChannel) As Integer Implements INTERFACEs.IOsiChannelCollection.IndexOf
            Return MyBase.IndexOf(osiChannel)
        End Function

        ''' <summary>
        ''' Returns if the channel is into the collection
        ''' </summary>
        ''' <param name="osiChannel">The channel to check</param>
        Public Shadows Function Contains(ByVal osiChannel As INTERFACEs.IOsiChannel) As Boolean Implements INTERFACEs.IOsiChannelCollection.Contains
            Return MyBase.IndexOf(osiChannel) > -1
        End Function

        ''' <summary>
        ''' Clear all channels
        ''' </summary>
        Protected Overrides Sub ClearItems()
            ' Removes one channel per call and recurses, so the list is never changed
            ' mid-enumeration. With three channels, three calls remove one each and a fourth finds
            ' Count 0. Items are cast to OsiChannel, so any other IOsiChannel implementation
            ' raises InvalidCastException here.
            For Each osiChannel As OsiChannel In Me
                Me.Remove(osiChannel)
                Exit For
            Next

            If Me.Count = 0 Then
                MyBase.ClearItems()
            Else
                ClearItems()
            End If

        End Sub

        ''' <summary>
        ''' Insert a channel at the specify index
        ''' </summary>
        Public Shadows Sub Insert(ByVal index As Integer, ByVal osiChannel As INTERFACEs.IOsiChannel) Implements INTERFACEs.IOsiChannelCollection.Insert
            MyBase.Insert(index, osiChannel)
        End Sub

        ''' <summary>
        ''' Get the IControl that encapsulate this channel
        ''' </summary>
        Public ReadOnly Property Owner() As INTERFACEs.IOsiControl
            Get
                Return CType(Me._OsiControl, IOsiControl)
            End Get
        End Property

        ''' <summary>
        ''' Get the IList that capsulate all channels in this collection
        ''' </summary>
        Public Overridable ReadOnly Property Items() As System.Collections.Generic.IList(Of INTERFACEs.IOsiChannel) Implements INTERFACEs.IOsiChannelCollection.Items
            Get
                Return MyBase.Items
            End Get
        End Property

        ''' <summary>
        ''' Get the IOsiChannel at the specified index
        ''' </summary>
        Public ReadOnly Property Item(ByVal index As Integer) As INTERFACEs.IOsiChannel Implements INTERFACEs.IOsiChannelCollection.Item
            Get
                Return Me(index)
            End Get
        End Property

        ''' <summary>
        ''' This method control is Control is inherit form IOsiChannel. If yes we add it to the collection
        ''' </summary>
        Private Sub _OsiControl_ControlAdded(ByVal sender As Object, ByVal e As ControlEventArgs) Handles _OsiControl.ControlAdded
            If Not TypeOf e.Control Is INTERFACEs.IOsiChannel Then Return

            ' Runs for every channel child, including ones this collection added itself, because
            ' Controls.Add in AddControl raises this event. The channel must also implement
            ' IZoomControl.
            CType(CType(e.Control, INTERFACEs.IOsiChannel), INTERFACEs.IZoomControl).SetZoomEnabled(False)
            ' For a channel already in the list, the append is dropped by the guard in InsertItem.
            Me.Add(CType(e.Control, OsiChannel))
        End Sub

        ''' <summary>
        ''' Set the channel at the specify index to this collection and insert it into _osiControl if isvalid
        ''' </summary>
        Protected Overrides Sub SetItem(ByVal index As Integer, ByVal item As INTERFACEs.IOsiChannel)
            Dim oldItem = Me(index)
            MyBase.SetItem(index, item)
            If oldItem IsNot item Then RemoveControl(oldItem)

            AddControl(item)
        End Sub

        ''' <summary>
        ''' Insert a channel at the specify index then we add it to the _osiControl
        ''' </summary>
        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As INTERFACEs.IOsiChannel)
            ' Only appends of a channel already present are skipped. This ends the loop where
            ' AddControl raises ControlAdded and the handler calls Add again. Insert at an index
            ' below Count still stores a second reference.
            Dim idx As Integer = Me.IndexOf(item)
            If idx > -1 AndAlso index >= Me.Count Then Return
            MyBase.InsertItem(index, item)

            AddControl(item)
        End Sub

        ''' <summary>
        ''' Add a channel to _OsiControl 
        ''' </summary>
        Private Sub AddControl(ByVal channel As INTERFACEs.IOsiChannel)
            If Not TypeOf channel Is Control Then Return
            ' The owner is Nothing for derived views, so they only maintain the list.
            If Not TypeOf Me._OsiControl Is Control Then Return
            ' Keeps Controls.Add from running for a channel that is already a child.
            If Me._OsiControl.Contains(CType(channel, Control)) Then Return
            Me._OsiControl.Controls.Add(CType(channel, Control))
        End Sub

        ''' <summary>
        ''' Get the count of channels into this collection
        ''' </summary>
        Public Shadows ReadOnly Property Count() As Integer Implements INTERFACEs.IOsiChannelCollection.Count
            Get
                Return MyBase.Count
            End Get
        End Property

        ''' <summary>
        ''' Get the IOsiControl owner of this collection
        ''' </summary>
        Public ReadOnly Property OsiControl() As INTERFACEs.IOsiControl Implements INTERFACEs.IOsiChannelCollection.OsiControl
            Get
                Return CType(Me._OsiControl, INTERFACEs.IOsiControl)
            End Get

        End Property

        ''' <summary>
        ''' This method is used to remove the channel when it will be removed from the control
        ''' </summary>
        Private Sub _OsiControl_ControlRemoved(ByVal sender As Object, ByVal e As ControlEventArgs) Handles _OsiControl.ControlRemoved
            If Not TypeOf e.Control Is INTERFACEs.IOsiChannel Then Return

            ' Cast to OsiChannel, so a removed child implementing IOsiChannel but not OsiChannel
            ' raises InvalidCastException.
            Me.Remove(CType(e.Control, OsiChannel))
        End Sub

        ''' <summary>
        ''' Remove a item of the collection at the specify index
        ''' </summary>
        Protected Overrides Sub RemoveItem(ByVal index As Integer)
            ' Read before removal, since the index no longer points at this channel afterwards.
            Dim channel As IOsiChannel = Me(index)
            ' The channel leaves the list before it leaves the control, so the Remove in the
            ' ControlRemoved handler finds nothing and returns False instead of recursing.
            MyBase.RemoveItem(index)

            RemoveControl(channel)
        End Sub

        ''' <summary>
        ''' Remove a channel to the _OsiControl
        ''' </summary>
        Private Sub RemoveControl(ByVal channel As INTERFACEs.IOsiChannel)
            If Not TypeOf channel Is Control Then Return
            If Not TypeOf Me._OsiControl Is Control Then Return
            If Not Me._OsiControl.Contains(CType(channel, Control)) Then Return
            Me._OsiControl.Controls.Remove(CType(channel, Control))
        End Sub

    End Class

End Namespace
