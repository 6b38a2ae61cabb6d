' Holds switch contacts and turns each contact's threshold, name and colour change events into one
' edited event, raised with the collection as sender. Handlers are attached when contacts arrive
' through Add, AddRange or SetRange, and detached on Remove and SetRange. Find chooses the contact
' whose threshold is the highest one not above a given value.
Imports DALDATOR.Framework.Core.INTERFACEs

Namespace Classes

    <System.ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter)), System.Diagnostics.DebuggerDisplay("{ToString}")>
    Public Class DALDATORSwitchContactCollection
        Inherits DALDATORBaseCollectionClass
        Implements ISwitchContactCollection

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Copies the contacts into a list of objects for the base constructor. Change events are
        ''' subscribed only for contacts that arrive through Add, AddRange or SetRange.
        ''' </summary>
        Public Sub New(ByVal vCollection As ICollection(Of DALDATORSwitchContact))
            MyBase.New(New List(Of Object)(vCollection))
        End Sub

        Public Overrides Sub Dispose()
            ' A second call on a disposed instance stops here and does not reach the base Dispose.
            If Not IsDisposed Then
                MyBase.Dispose()
            End If
        End Sub

        Public Overrides Function ToString() As String
            Return MyBase.ToString
        End Function

#Region "ISwitchContactCollectionEvent"

        Public Event _ESwitchContactEditted(ByVal sender As Object, ByVal e As DALDATOR.Framework.Core.EventArgs.SwitchContactEventArgs) Implements DALDATOR.Framework.Core.INTERFACEs.ISwitchContactCollectionEvent._ESwitchContactEditted

        Public Sub OnSwitchContactEditted(ByVal e As DALDATOR.Framework.Core.EventArgs.SwitchContactEventArgs) Implements DALDATOR.Framework.Core.INTERFACEs.ISwitchContactCollectionEvent.OnSwitchContactEditted
            ' All three contact change handlers funnel into this, passing the contact's event
            ' arguments through unchanged.
            RaiseEvent _ESwitchContactEditted(Me, e)
        End Sub

#End Region

#Region "ISwitchContactCollection"

        Private Sub SwitchContact_ThresholdChanged(sender As Object, e As DALDATOR.Framework.Core.EventArgs.SwitchContactEventArgs)
            OnSwitchContactEditted(e)
        End Sub

        Private Sub SwitchContact_NameChanged(sender As Object, e As DALDATOR.Framework.Core.EventArgs.SwitchContactEventArgs)
            OnSwitchContactEditted(e)
        End Sub

        Private Sub SwitchContact_ColorChanged(sender As Object, e As DALDATOR.Framework.Core.EventArgs.SwitchContactEventArgs)
            OnSwitchContactEditted(e)
        End Sub

        Private Sub ISwitchContactCollection_SetSwitchContactCollection(value As ISwitchContactCollection) Implements ISwitchContactCollection.SetSwitchContactCollection

        End Sub

        ''' <summary>
        ''' Nothing is unsubscribed first, so adding the same contact twice subscribes it twice, and
        ''' each of its changes then raises the edited event twice.
        ''' </summary>
        Public Overridable Overloads Sub Add(ByVal vItem As ISwitchContact) Implements ISwitchContactCollection.Add
            MyBase.Add(vItem)
            AddHandler vItem._EThresholdChanged, AddressOf SwitchContact_ThresholdChanged
            AddHandler vItem._ENameChanged, AddressOf SwitchContact_NameChanged
            AddHandler vItem._EColorChanged, AddressOf SwitchContact_ColorChanged
        End Sub

        ''' <summary>
        ''' Returns the contact with the largest threshold that is still at or below vThreshold, or
        ''' Nothing when every threshold is above it or the list is empty. Example: with thresholds
        ''' 0, 10 and 20, a value of 15 gives the 10 contact, 20 gives the 20 contact, and -5 gives
        ''' Nothing. Among equal thresholds the later contact in the list wins, because an equal
        ''' value also replaces the current pick.
        ''' </summary>
        Public Overloads Function Find(vThreshold As Double) As ISwitchContact Implements ISwitchContactCollection.Find
            Dim vTemp As ISwitchContact = Nothing
            Dim vIsFound As Boolean
            Dim vFoundThreshold As Double
            ' Each item must be an ISwitchContact, or the loop conversion throws.
            For Each vObj As ISwitchContact In Me
                If vThreshold >= vObj.Threshold Then
                    If Not vIsFound OrElse Not (vObj.Threshold < vFoundThreshold) Then
                        vTemp = vObj
                        vFoundThreshold = vObj.Threshold
                        vIsFound = True
                    End If
                End If
            Next
            Return vTemp
        End Function

        ''' <summary>
        ''' Handlers are detached after the base removal. The item must be an ISwitchContact, or
        ''' DirectCast throws.
        ''' </summary>
        Public Overrides Sub Remove(vItem As Object) Implements ISwitchContactCollection.Remove
            MyBase.Remove(vItem)
            RemoveHandler DirectCast(vItem, ISwitchContact)._EThresholdChanged, AddressOf SwitchContact_ThresholdChanged
            RemoveHandler DirectCast(vItem, ISwitchContact)._ENameChanged, AddressOf SwitchContact_NameChanged
            RemoveHandler DirectCast(vItem, ISwitchContact)._EColorChanged, AddressOf SwitchContact_ColorChanged
        End Sub

        Public Overridable Overloads Sub AddRange(collection As IEnumerable(Of ISwitchContact)) Implements ISwitchContactCollection.AddRange
            ' Each contact goes through Add, so it is subscribed.
            For Each vItem As ISwitchContact In collection
                Me.Add(vItem)
            Next
        End Sub

        ''' <summary>
        ''' Unsubscribes the old contents before the base replace. It then subscribes whatever the
        ''' collection holds afterwards, rather than walking the argument.
        ''' </summary>
        Public Overridable Overloads Sub SetRange(collection As IEnumerable(Of ISwitchContact)) Implements ISwitchContactCollection.SetRange
            For Each vOldItem As ISwitchContact In Me
                RemoveHandler vOldItem._EThresholdChanged, AddressOf SwitchContact_ThresholdChanged
                RemoveHandler vOldItem._ENameChanged, AddressOf SwitchContact_NameChanged
                RemoveHandler vOldItem._EColorChanged, AddressOf SwitchContact_ColorChanged
            Next
            MyBase.SetRange(collection)
            For Each vNewItem As ISwitchContact In Me
                AddHandler vNewItem._EThresholdChanged, AddressOf SwitchContact_ThresholdChanged
                AddHandler vNewItem._ENameChanged, AddressOf SwitchContact_NameChanged
                AddHandler vNewItem._EColorChanged, AddressOf SwitchContact_ColorChanged
            Next
        End Sub

        Public Overridable Overloads Function Contains(vItem As ISwitchContact) As Boolean Implements ISwitchContactCollection.Contains
            Return MyBase.Contains(vItem)
        End Function

        Public Overridable ReadOnly Property SwitchContactCollection As DALDATORSwitchContactCollection Implements ISwitchContactCollection.SwitchContactCollection
            Get
                Return Me
            End Get
        End Property

        Public Overridable Shadows ReadOnly Property IsDisposed As Boolean Implements ISwitchContactCollection.IsDisposed
            Get
                Return MyBase.IsDisposed
            End Get
        End Property

        ''' <summary>
        ''' Builds a new array on each call, converting each element to ISwitchContact.
        ''' </summary>
        Public Overridable ReadOnly Property Items As ISwitchContact() Implements ISwitchContactCollection.Items
            Get
                Dim vList As New List(Of ISwitchContact)
                For Each vItem As Object In MyBase.Items
                    vList.Add(vItem)
                Next
                Return vList.ToArray
            End Get
        End Property

        Default Public Overridable ReadOnly Property Item(vIndex As Integer) As ISwitchContact Implements ISwitchContactCollection.Item
            Get
                Return MyBase.Item(vIndex)
            End Get
        End Property

#End Region

    End Class

End Namespace
