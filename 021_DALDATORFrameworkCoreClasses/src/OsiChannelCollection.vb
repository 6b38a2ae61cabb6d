' Keeps a list of measurement channels in step, both ways, with the child controls of one owning
' WinForms control. Adding or inserting a channel ends in InsertItem, which attaches the channel
' control to the owner. The owner's ControlAdded event appends any IOsiChannel child to the list,
' with zoom switched off. Removal mirrors this through RemoveItem, RemoveControl and
' ControlRemoved. The round trips stop at three points: the duplicate guard in InsertItem, the
' Contains checks on the owner, and Remove returning False for items already gone.
Option Explicit On
Option Strict On


Imports System.ComponentModel
Imports System.Linq
Imports DALDATOR.Framework.Core.Basics
Imports DALDATOR.Framework.Core.Classes
Imports DALDATOR.Framework.Core.INTERFACEs

Namespace DALDATOR.Framework.Core.Classes


   ''' <summary>
   ''' Sammlung der Messkanaele
   ''' </summary>
   <DebuggerDisplay("{ToString}")>
    <TypeConverter(GetType(ExpandableObjectConverter))>
   Public Class OsiChannelCollection
      Inherits System.Collections.ObjectModel.Collection(Of IOsiChannel)
      Implements IOsiChannelCollection

#Region "Friend"

      ''' <summary>_IsDisposed</summary>
      Private _IsDisposed As Boolean

      ''' <summary>_OsiControl</summary>
      Private WithEvents _OsiControl As System.Windows.Forms.Control


#End Region

#Region "Constructor"


      ''' <summary>
      ''' Only later ControlAdded and ControlRemoved events are followed; channels the owner already
      ''' holds are not picked up here.
      ''' </summary>
      Public Sub New(ByVal vOsiControl As System.Windows.Forms.Control)

         Me._OsiControl = vOsiControl

      End Sub

#End Region

#Region "Public"

      Public Overrides Function ToString() As String
         Return String.Format("Count={0}", Me.Count)
      End Function


#End Region

      Public ReadOnly Property IsDisposed As Boolean
         Get

            Return Me._IsDisposed

         End Get
      End Property

      ''' <summary>
      ''' _IsDisposed is set even when disposing is False, and a second call does nothing. Clearing
      ''' the WithEvents field also unhooks the owner's event handlers. Every item must implement
      ''' IDisposable or the DirectCast throws.
      ''' </summary>
      Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)

         If Not Me._IsDisposed Then
            If disposing Then

               ' Removing an item breaks the running For Each, so Continue Do restarts enumeration
               ' from the new first item; Exit Do is reached only when a pass finds the list
               ' empty.
               Do
                  For Each item As IOsiChannel In Me
                     DirectCast(item, IDisposable).Dispose()
                     Remove(item)
                     Continue Do
                  Next
                  Exit Do
               Loop

               Me._OsiControl = Nothing

            End If

         End If
         Me._IsDisposed = True

      End Sub

      Public Overloads Sub Dispose() Implements IOsiChannelCollection.Dispose
         Me.Dispose(True)
         System.GC.SuppressFinalize(Me)
      End Sub


      Public Overloads Sub Add(ByVal vOsiChannel As IOsiChannel)
         MyBase.Add(vOsiChannel)
      End Sub

      Public Shadows Sub RemoveAt(ByVal index As Integer)

         MyBase.RemoveAt(index)

      End Sub

      Public Shadows Function Remove(osiChannel As IOsiChannel) As Boolean
         Return MyBase.Remove(osiChannel)
      End Function

      Public Shadows Sub AddRange(collection As IOsiChannel())
         For Each item In collection
            Me.Add(item)
         Next
      End Sub

      Public Shadows Function IndexOf(osiChannel As IOsiChannel) As Integer
         Return MyBase.IndexOf(osiChannel)
      End Function

      Public Shadows Function Contains(osiChannel As IOsiChannel) As Boolean
         Return MyBase.IndexOf(osiChannel) > -1
      End Function

      ''' <summary>
      ''' Channels entfernen
      ''' </summary>
      Protected Overrides Sub ClearItems()

         ' Only the first item is removed per call, through RemoveItem, so its control also leaves
         ' the owner. The For Each is then left before the changed list is enumerated again. The
         ' method calls itself until Count is 0, so three channels take three calls. Items must be
         ' OsiChannel or the loop cast fails.
         For Each item As OsiChannel In Me
            Me.Remove(item)
            Exit For
         Next item

         If Me.Count = 0 Then
            Try
               MyBase.ClearItems()
            Catch e As Exception
               Console.WriteLine(e.Message)
            End Try

            Return
         End If

         Me.ClearItems()
      End Sub

      Public Overloads Sub Insert(index As Integer, osiChannel As IOsiChannel)
         MyBase.Insert(index, osiChannel)
      End Sub

#Region "Properties"

      ''' <summary> Gets the instance of a control that owns the Osi control </summary>
      Public ReadOnly Property Owner As IOsiControl
         Get

            ' Throws if the owner does not implement IOsiControl; returns Nothing after Dispose.
            Return DirectCast(Me._OsiControl, IOsiControl)

         End Get
      End Property


      Public Overridable Shadows ReadOnly Property Items As IList(Of IOsiChannel)
         Get

            Return MyBase.Items

         End Get
      End Property

      ''' <summary>
      ''' Zugriff auf OsiChannels per Index
      ''' </summary>
      Default Public Shadows ReadOnly Property Item(ByVal index As Integer) As IOsiChannel Implements IOsiChannelCollection.Item
         Get

            Return MyBase.Item(index)

         End Get
      End Property

#End Region

      ''' <summary>
      ''' A channel added directly to the owner's Controls is appended here; when the add came from
      ''' AddControl the channel is already listed and InsertItem drops the append.
      ''' </summary>
      Private Sub _OsiControl_ControlAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles _OsiControl.ControlAdded

         If TypeOf e.Control Is IOsiChannel Then

            DirectCast(e.Control, IOsiChannel).SetZoomEnabled(False)

            Me.Add(DirectCast(e.Control, OsiChannel))

         End If

      End Sub

      ''' <summary>
      ''' The old control is detached only when a different channel takes the slot.
      ''' </summary>
      Protected Overrides Sub SetItem(index As Integer, item As IOsiChannel)
         Dim oldItem = Me(index)
         MyBase.SetItem(index, item)
         If oldItem IsNot item Then RemoveControl(oldItem)

         AddControl(item)
      End Sub

      Protected Overrides Sub InsertItem(index As Integer, item As IOsiChannel)
         ' Ignoring an append of a listed channel ends the loop AddControl, ControlAdded, Add.
         ' Example: with list [A], Controls.Add(A) raises ControlAdded and Add(A) calls
         ' InsertItem(1, A); IndexOf(A) is 0 and 1 >= Count 1, so it returns.
         If IndexOf(item) > -1 AndAlso index >= Me.Count Then
            Return
         End If

         MyBase.InsertItem(index, item)

         AddControl(item)
      End Sub

      ''' <summary>
      ''' AddControl
      ''' </summary>
      ''' <param name="channel"></param>
      Private Sub AddControl(channel As IOsiChannel)

         ' Control.Contains checks every descendant, so a channel nested anywhere below the owner
         ' is not attached again.
         If TypeOf channel Is System.Windows.Forms.Control AndAlso
         TypeOf _OsiControl Is System.Windows.Forms.Control AndAlso
         Not _OsiControl.Contains(TryCast(channel, System.Windows.Forms.Control)) Then
            _OsiControl.Controls.Add(TryCast(channel, System.Windows.Forms.Control))

         End If

      End Sub

      ''' <summary>
      ''' Anzahl Items liefern
      ''' </summary>
      Public Overloads ReadOnly Property Count As Integer Implements IOsiChannelCollection.Count
         Get

            Return MyBase.Items.Count

         End Get
      End Property

      Public ReadOnly Property OsiControl As IOsiControl Implements IOsiChannelCollection.OsiControl
         Get

            Return DirectCast(Me._OsiControl, IOsiControl)

         End Get
      End Property

      ''' <summary>
      ''' Control entfernt
      ''' </summary>
      Private Sub _OsiControl_ControlRemoved(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles _OsiControl.ControlRemoved

         ' If the removal started in RemoveItem, the channel is already gone and Remove returns
         ' False without a second RemoveItem.
         If TypeOf e.Control Is IOsiChannel Then
            Me.Remove(DirectCast(e.Control, OsiChannel))
         End If
      End Sub

      ''' <summary>
      ''' The item is fetched before removal so its control can be detached afterwards.
      ''' </summary>
      Protected Overrides Sub RemoveItem(index As Integer)
         Dim item = Me(index)

         MyBase.RemoveItem(index)

         RemoveControl(item)
      End Sub

      Private Sub RemoveControl(ByVal channel As IOsiChannel)

         If TypeOf channel Is System.Windows.Forms.Control AndAlso
         TypeOf _OsiControl Is System.Windows.Forms.Control AndAlso
         _OsiControl.Contains(TryCast(channel, System.Windows.Forms.Control)) Then
            _OsiControl.Controls.Remove(TryCast(channel, System.Windows.Forms.Control))

         End If
      End Sub

   End Class
End Namespace
