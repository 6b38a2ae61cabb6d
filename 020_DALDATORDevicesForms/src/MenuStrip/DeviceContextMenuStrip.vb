' Provides the context-menu base class and a separator that hides itself when it has no visible
' device item on one side. Before the menu appears, OnOpening walks the whole item tree and asks
' every device menu item to refresh its visibility, enabled state, check mark and text. Each
' separator listens to the Opening or DropDownOpening event of the container it was created for
' and recomputes its own visibility. On a context menu, a separator can also cancel the opening.
Imports System.ComponentModel

Namespace DALDATOR.Devices.Forms.MenuStrip

    ''' <summary>
    ''' Base class for MenuItems
    ''' </summary>
    ''' <remarks></remarks>
    <ToolboxItem(False)>
    Public MustInherit Class DeviceContextMenuStrip
        Inherits ContextMenuStrip
        Friend Sub New()


        End Sub
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            MyBase.Dispose(disposing)

        End Sub


        ''' <summary>
        ''' Skips the separator when the menu is empty or already ends with one. A run of
        ''' conditional AddMenuItem calls that adds nothing therefore never leaves a leading or
        ''' doubled separator.
        ''' </summary>
        Public Overridable Sub AddSeparator()
            If _
                Me.Items.Count <> 0 AndAlso _
                Not TypeOf Me.Items(Me.Items.Count - 1) Is DeviceToolStripSeparator Then
                Me.Items.Add(New DeviceToolStripSeparator(Me))
            End If
        End Sub

        Public Overridable Function AddMenuItem(item As ToolStripMenuItem) As ToolStripMenuItem
            Me.Items.Add(item)
            Return item
        End Function

        Protected Overrides Sub OnOpening(e As CancelEventArgs)
            MyBase.OnOpening(e)

            ' Separators handle the Opening event raised inside MyBase.OnOpening, so they decide
            ' before this refresh. They read IsVisible directly, which is computed from the
            ' settings rather than from an item's Visible flag.
            Me.ForceUpdateMyState(Me.Items)
        End Sub


        ''' <summary>
        ''' Depth-first: each device item is refreshed before its children. Items that are not
        ''' IDeviceToolStripMenuItem, such as separators, are skipped together with anything under
        ''' them.
        ''' </summary>
        Friend Sub ForceUpdateMyState(collec As ToolStripItemCollection)
            For Each a As ToolStripItem In collec
                If TypeOf a Is IDeviceToolStripMenuItem Then
                    Dim mysitem = DirectCast(a, IDeviceToolStripMenuItem)
                    mysitem.UpdatePresentation()
                    Me.ForceUpdateMyState(mysitem.DropDownItems)
                End If
            Next

        End Sub
    End Class


    ''' <summary>
    ''' Base class for MenuItems
    ''' </summary>
    ''' <remarks></remarks>
    <ToolboxItem(False)>
    Friend Class DeviceToolStripSeparator
        Inherits ToolStripSeparator


        ''' <summary>
        ''' Only one of _men or _con is set, depending on which constructor was used. WithEvents
        ''' attaches the matching handler below.
        ''' </summary>
        Friend WithEvents _men As ToolStripMenuItem

        Friend WithEvents _con As ContextMenuStrip

        Public Sub New(ByVal men As ToolStripMenuItem)
            _men = men
        End Sub

        Public Sub New(ByVal con As ContextMenuStrip)
            _con = con
        End Sub

        Private Sub _men_DropDownOpening(sender As Object, e As EventArgs) Handles _men.DropDownOpening
            Me.UpdateMyVisible()
        End Sub

        Private Sub _con_Opening(sender As Object, e As CancelEventArgs) Handles _con.Opening
            e.Cancel = Me.UpdateMyVisible()
        End Sub


        ''' <summary>
        ''' Returns True only when no visible DeviceToolStripMenuItem lies on either side, and the
        ''' context-menu handler uses that result to cancel opening. Other item types, including
        ''' plain ToolStripMenuItem, are ignored in this decision.
        ''' </summary>
        Friend Function UpdateMyVisible() As Boolean

            Dim collec As ToolStripItemCollection
            If _men IsNot Nothing Then

                collec = _men.DropDownItems
            ElseIf _con IsNot Nothing Then
                collec = _con.Items
            Else
                ' Reached only when neither container was given.
                Throw New NotImplementedException
            End If


            ' Example: items [A visible, separator, B hidden] give ashowbefore True and ashowafter
            ' False, so the separator is hidden and the result is False. If the separator is at
            ' index 0 or is not in the collection (h is 0 or -1), both loops are skipped and the
            ' result is True.
            Dim h = collec.IndexOf(Me)
            Dim ashowbefore As Boolean = False
            Dim ashowafter As Boolean = False
            If h > 0 Then
                For i = 0 To h - 1
                    If TypeOf collec.Item(i) Is DeviceToolStripMenuItem Then
                        If DirectCast(collec.Item(i), DeviceToolStripMenuItem).IsVisible Then
                            ashowbefore = True
                            Exit For
                        End If
                    End If
                Next
                For i = h + 1 To collec.Count - 1
                    If TypeOf collec.Item(i) Is DeviceToolStripMenuItem Then
                        If DirectCast(collec.Item(i), DeviceToolStripMenuItem).IsVisible Then
                            ashowafter = True
                            Exit For
                        End If
                    End If
                Next
            End If

            ' Equivalent to ashowbefore AndAlso ashowafter, so the separator is visible only
            ' between two visible device items.
            Me.Visible = If(Not ashowbefore, False, ashowafter)
            Return Not ashowbefore AndAlso Not ashowafter
        End Function
    End Class
End Namespace
