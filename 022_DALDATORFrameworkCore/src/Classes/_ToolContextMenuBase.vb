' Context menu whose content is rebuilt each time it opens, from an array of _ToolMenuItemBase.
' OnOpening clears the items and walks the array from last to first. For each tool it sets
' IsToolContextMyOwner, calls PerformToolMenuItemOpening and hands this menu to MoveSubMenuItemsTo
' at index 0, placing a blank label and a separator, both named "Inner", between groups. OnClosed
' undoes this: each tool gets IsToolContextMyOwner cleared and PerformToolMenuItemClosed called,
' then every item named "Inner" is disposed. IsOpening is True only while OnOpening runs.
Imports System.ComponentModel

Namespace Classes

    <TypeConverter(GetType(ExpandableObjectConverter))> _
    <System.Diagnostics.DebuggerDisplay("{ToString}")> _
    Public Class _ToolContextMenuBase : Inherits System.Windows.Forms.ContextMenuStrip

#Region "Fields"
        ''' <summary>
        ''' Arrays are reference types, so this holds the caller's array, and later changes to its
        ''' elements show up at the next opening.
        ''' </summary>
        Private _vToolMenuItems() As _ToolMenuItemBase
        Private _vIsOpening As Boolean
#End Region '"Fields"

#Region "Construction and initialization."

        Public Sub New(ByVal vToolMenuItems() As _ToolMenuItemBase)

            _vToolMenuItems = vToolMenuItems

            Me.Name = Me.GetType.Name

        End Sub

#End Region 'Construction and initialization.

#Region "System events and notifications"

        Protected Overrides Sub OnOpening(ByVal e As System.ComponentModel.CancelEventArgs)

            Try

                ' Reset in Finally, so the flag also clears after an exception or the early exit
                ' for a missing array.
                _vIsOpening = True

                MyBase.OnOpening(e)

                Me.Items.Clear()
                If _vToolMenuItems Is Nothing Then Exit Sub

                Dim vToolStripInnerSeparator As System.Windows.Forms.ToolStripSeparator = Nothing

                Dim vToolStripInnerLabel As System.Windows.Forms.ToolStripLabel = Nothing


                ' Walking backwards while inserting at index 0 keeps array order; with each group
                ' placed at index 0, tools A, B, C give A, label, separator, B, label, separator,
                ' C, with no divider after the last group.
                For vIndex As Integer = _vToolMenuItems.Length - 1 To 0 Step -1


                    If vIndex < _vToolMenuItems.Length - 1 Then

                        'Separator
                        vToolStripInnerSeparator = New System.Windows.Forms.ToolStripSeparator
                        vToolStripInnerSeparator.Name = "Inner"
                        Me.Items.Insert(0, vToolStripInnerSeparator)

                        'Label
                        vToolStripInnerLabel = New System.Windows.Forms.ToolStripLabel(" ")
                        vToolStripInnerLabel.Name = "Inner"
                        Me.Items.Insert(0, vToolStripInnerLabel)

                    End If

                    _vToolMenuItems(vIndex).IsToolContextMyOwner = True

                    _vToolMenuItems(vIndex).PerformToolMenuItemOpening()

                    MoveToolMenuItemToMe(_vToolMenuItems(vIndex), 0)

                Next vIndex

                vToolStripInnerLabel = Nothing

                vToolStripInnerSeparator = Nothing

                ' Reached only on success; after an exception the message is logged and e.Cancel
                ' keeps whatever the base handling set.
                e.Cancel = False

            Catch ex As Exception
                Debug.WriteError(Me, ex.Message)

            Finally
                _vIsOpening = False

            End Try

        End Sub

        ''' <summary>
        ''' Base handling runs first, then the tools are told the menu closed, and the dividers are
        ''' disposed last; errors are logged, not rethrown.
        ''' </summary>
        Protected Overrides Sub OnClosed(ByVal e As System.Windows.Forms.ToolStripDropDownClosedEventArgs)

            Try
                MyBase.OnClosed(e)

                RestoreToolMenuItems()

                DisposeToolStripInnerItems()

            Catch ex As Exception
                Debug.WriteError(Me, ex.Message)

            End Try

        End Sub

#End Region 'System events and notifications

#Region "Public and subclass methods."

        ''' <summary>
        ''' Overridable placement hook; the base version passes this menu and the target index to
        ''' the tool's MoveSubMenuItemsTo.
        ''' </summary>
        Protected Overridable Sub MoveToolMenuItemToMe(ByVal vMenuItem As _ToolMenuItemBase, ByVal vIndex As Integer)

            vMenuItem.MoveSubMenuItemsTo(Me, vIndex)

        End Sub

        Protected Overridable Sub RestoreToolMenuItems()

            If _vToolMenuItems Is Nothing Then Exit Sub

            For Each vToolMenuItem As _ToolMenuItemBase In _vToolMenuItems
                vToolMenuItem.IsToolContextMyOwner = False

                vToolMenuItem.PerformToolMenuItemClosed()

            Next vToolMenuItem

        End Sub

        ''' <summary>
        ''' Disposing an item can remove it from Items during the For Each, so the scan stops after
        ''' each disposal and restarts; the Do loop ends once a full pass finds no item named
        ''' "Inner", whichever code added it.
        ''' </summary>
        Protected Sub DisposeToolStripInnerItems()

            Dim vFound As Boolean

            Do

                vFound = False

                For Each vToolStripItem As System.Windows.Forms.ToolStripItem In Me.Items

                    If vToolStripItem.Name = "Inner" Then

                        vToolStripItem.Dispose()

                        vFound = True

                        Exit For

                    End If

                Next vToolStripItem

                If Not vFound Then Exit Do

            Loop

        End Sub

        Protected Overridable Sub RestoreToolMenuItem(ByVal vMenuItem As _ToolMenuItemBase)

            vMenuItem.RestoreSubItems()

        End Sub

#End Region ''Public and subclass methods.

#Region "Public and subclass properties."

        Public ReadOnly Property ToolMenuItems() As _ToolMenuItemBase()
            Get
                Return _vToolMenuItems
            End Get
        End Property

        Public ReadOnly Property IsOpening() As Boolean
            Get
                Return _vIsOpening
            End Get
        End Property

#End Region 'Public and subclass properties.

        Private Sub _ToolContextMenuBase_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
            'Dispose
            If Me.IsDisposed Then Exit Sub
            _vToolMenuItems = Nothing
        End Sub

        Public Overrides Function ToString() As String

            Return MyBase.ToString()

        End Function

    End Class '_ToolContextMenuBase

End Namespace 'Classes
