' Holds switch contacts on top of DALDATORBaseCollectionClass and turns each member's threshold,
' name and color change events into one collection-level _ESwitchContactEditted event. Add, Remove
' and SetRange keep these subscriptions in step with membership as items enter and leave the base
' collection. Find picks the contact whose threshold is the largest one not above a given value.
' Items and Item cast the base's untyped storage back to ISwitchContact.
Option Strict On
Option Explicit On

Imports System.ComponentModel

Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.BaseClass
Imports DALDATOR.Core.EventArgs

Namespace Classes

    <System.Diagnostics.DebuggerDisplay("{ToString}")> _
    <TypeConverter(GetType(ExpandableObjectConverter))> _
    Public Class DALDATORSwitchContactCollection
        Inherits DALDATORBaseCollectionClass
        Implements ISwitchContactCollection

#Region " ISwitchContactCollection "

#Region " Events "

#Region " SwitchContact "

        ''' <summary>
        ''' Each of the three change handlers passes the contact's event args on unchanged.
        ''' OnSwitchContactEditted raises the collection event with the collection as sender, so
        ''' listeners find the changed contact in e, not in sender.
        ''' </summary>
        Private Sub SwitchContact_ThresholdChanged(ByVal sender As Object, ByVal e As SwitchContactEventArgs)

            Me.OnSwitchContactEditted(e)

        End Sub

        Private Sub SwitchContact_NameChanged(ByVal sender As Object, ByVal e As SwitchContactEventArgs)

            Me.OnSwitchContactEditted(e)

        End Sub

        Private Sub SwitchContact_ColorChanged(ByVal sender As Object, ByVal e As SwitchContactEventArgs)

            Me.OnSwitchContactEditted(e)

        End Sub

#End Region

#End Region

#End Region

#Region " ISwitchContactCollectionEvent "

#Region " Declaration "

        ''' <summary>
        ''' Fires for a threshold, name or color change of any member subscribed through Add or
        ''' SetRange.
        ''' </summary>
        Public Event _ESwitchContactEditted(ByVal sender As Object, ByVal e As SwitchContactEventArgs) Implements INTERFACEs.ISwitchContactCollectionEvent._ESwitchContactEditted

#End Region

#Region " Actions "

#Region " On "

        Public Sub OnSwitchContactEditted(ByVal e As SwitchContactEventArgs) Implements ISwitchContactCollectionEvent.OnSwitchContactEditted

            RaiseEvent _ESwitchContactEditted(Me, e)

        End Sub

#End Region

#End Region

#End Region

#Region " ISwitchContactCollection "

#Region " Write "

#Region " Set Public "

        Private Sub SetSwitchContactCollection(ByVal value As INTERFACEs.ISwitchContactCollection) Implements INTERFACEs.ISwitchContactCollection.SetSwitchContactCollection

        End Sub

#End Region

#Region " Set Handles Clear Public "

        ''' <summary>
        ''' Subscribes after the base add, once per call, so an item added twice stays subscribed
        ''' twice and raises _ESwitchContactEditted twice for each change.
        ''' </summary>
        Public Overridable Shadows Sub Add(ByVal vItem As ISwitchContact) Implements INTERFACEs.ISwitchContactCollection.Add

            MyBase.Add(vItem)

            AddHandler vItem._EThresholdChanged, AddressOf Me.SwitchContact_ThresholdChanged
            AddHandler vItem._ENameChanged, AddressOf Me.SwitchContact_NameChanged
            AddHandler vItem._EColorChanged, AddressOf Me.SwitchContact_ColorChanged

        End Sub

#End Region

#End Region

#Region " Read "

#Region " Set Handle Clear Public "

        ''' <summary>
        ''' Returns the member with the highest threshold not above vThreshold, or Nothing when the
        ''' collection is empty or every threshold is above it. For thresholds 10, 20 and 30,
        ''' Find(25) takes 10, replaces it with 20, skips 30 and returns 20; Find(5) returns
        ''' Nothing.
        ''' </summary>
        Public Function Find(ByVal vThreshold As Double) As ISwitchContact Implements INTERFACEs.ISwitchContactCollection.Find

            Dim vFoundThreshold As Boolean
            Dim vSwitchContact As ISwitchContact = Nothing
            Dim vTempThreshold As Double

            For Each vContactFinding As ISwitchContact In Me

                If vThreshold >= vContactFinding.Threshold Then
                    ' The skip is strict, so among members with the same threshold the one
                    ' enumerated last is returned.
                    If vFoundThreshold AndAlso vContactFinding.Threshold < vTempThreshold Then Continue For
                    vSwitchContact = vContactFinding
                    vTempThreshold = vContactFinding.Threshold

                    vFoundThreshold = True
                End If
            Next

            Return vSwitchContact

        End Function

        ''' <summary>
        ''' The cast to ISwitchContact runs after the base removal, so an argument of another type
        ''' leaves the base before InvalidCastException is thrown.
        ''' </summary>
        Public Overrides Sub Remove(ByVal vItem As Object)

            MyBase.Remove(vItem)

            RemoveHandler DirectCast(vItem, ISwitchContact)._EThresholdChanged, AddressOf Me.SwitchContact_ThresholdChanged
            RemoveHandler DirectCast(vItem, ISwitchContact)._ENameChanged, AddressOf Me.SwitchContact_NameChanged
            RemoveHandler DirectCast(vItem, ISwitchContact)._EColorChanged, AddressOf Me.SwitchContact_ColorChanged

        End Sub

        ''' <summary>
        ''' Routes through Add so each item gets its event subscriptions.
        ''' </summary>
        Public Overridable Shadows Sub AddRange(ByVal collection As System.Collections.Generic.IEnumerable(Of INTERFACEs.ISwitchContact)) Implements INTERFACEs.ISwitchContactCollection.AddRange

            For Each vItem As ISwitchContact In collection
                Me.Add(vItem)
            Next

        End Sub

        ''' <summary>
        ''' Detaches from the current members before the base replaces them and attaches to whatever
        ''' the collection then holds, so a member kept across the call keeps a single subscription
        ''' instead of gaining a second.
        ''' </summary>
        Public Overridable Shadows Sub SetRange(ByVal collection As System.Collections.Generic.IEnumerable(Of INTERFACEs.ISwitchContact)) Implements INTERFACEs.ISwitchContactCollection.SetRange

            For Each vOldItem As ISwitchContact In Me
                RemoveHandler vOldItem._EThresholdChanged, AddressOf Me.SwitchContact_ThresholdChanged
                RemoveHandler vOldItem._ENameChanged, AddressOf Me.SwitchContact_NameChanged
                RemoveHandler vOldItem._EColorChanged, AddressOf Me.SwitchContact_ColorChanged
            Next

            MyBase.SetRange(collection)

            For Each vNewItem As ISwitchContact In Me
                AddHandler vNewItem._EThresholdChanged, AddressOf Me.SwitchContact_ThresholdChanged
                AddHandler vNewItem._ENameChanged, AddressOf Me.SwitchContact_NameChanged
                AddHandler vNewItem._EColorChanged, AddressOf Me.SwitchContact_ColorChanged
            Next

        End Sub

        Public Overridable Function Contains(ByVal vItem As ISwitchContact) As Boolean Implements INTERFACEs.ISwitchContactCollection.Contains

            Return MyBase.Contains(vItem)

        End Function

#End Region

#End Region

#End Region

#Region " Properties "

#Region " ISwitchContactCollection "

        ''' <summary>
        ''' Returns the instance itself, typed as the concrete class.
        ''' </summary>
        Public Overridable ReadOnly Property SwitchContactCollection() As DALDATORSwitchContactCollection

            Get
                Return Me
            End Get

        End Property

        Public Overridable Overloads ReadOnly Property IsDisposed() As Boolean Implements INTERFACEs.ISwitchContactCollection.IsDisposed

            Get
                Return MyBase.IsDisposed
            End Get

        End Property

#Region " Methods "

#Region " ISwitchContactCollection "

        ''' <summary>
        ''' Builds a new array on each read, so changing the array leaves the collection unchanged.
        ''' DirectCast throws InvalidCastException if the base holds anything that is not an
        ''' ISwitchContact.
        ''' </summary>
        Public Overridable ReadOnly Property Items() As INTERFACEs.ISwitchContact() Implements INTERFACEs.ISwitchContactCollection.Items

            Get

                Dim vList As New List(Of INTERFACEs.ISwitchContact)
                Dim vItem As INTERFACEs.ISwitchContact
                For Each vObject As Object In MyBase.Items
                    vItem = DirectCast(vObject, INTERFACEs.ISwitchContact)
                    vList.Add(vItem)
                Next
                Return vList.ToArray

            End Get

        End Property

        Default Public Overridable ReadOnly Property Item(ByVal vIndex As Integer) As INTERFACEs.ISwitchContact Implements INTERFACEs.ISwitchContactCollection.Item

            Get
                Return DirectCast(MyBase.Item(vIndex), INTERFACEs.ISwitchContact)
            End Get

        End Property

#End Region

#End Region

#End Region

#End Region

#Region " Constructors "

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' The list copy goes straight to the base, so these items get none of Add's event
        ''' subscriptions until SetRange attaches them.
        ''' </summary>
        Public Sub New(ByVal vCollection As ICollection(Of DALDATORSwitchContact))
            MyBase.New(New List(Of Object)(vCollection))
        End Sub

#End Region

#Region " Methods "

        Public Overrides Sub Dispose()

            ' Repeated Dispose calls return here without reaching the base.
            If Me.IsDisposed Then Exit Sub

            MyBase.Dispose()

        End Sub

        Public Overrides Function ToString() As String

            Return MyBase.ToString

        End Function

#End Region

    End Class

End Namespace
