' Provides a menu item whose sub-items are built when its drop-down opens and released through
' overridable hooks. Opening runs ReleaseDropDownItems, then CreateDropDownItems, then repeats the
' same steps for every _ToolMenuItemBase in SubMenuItems. The DropDownOpening handler then inserts
' the schema items into this item's own drop-down. A shared flag and a shared sender, common to
' every instance, record which item started the open cycle, so only that item's close clears the
' flag and passes the close on to its sub-items. Derived classes supply the item arrays, the
' create and release hooks, and SetState.
Namespace Classes
''' <summary>
''' Base class representing a ToolMenuItem of the DALDATOR Framework.
''' </summary>
<System.ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter)), System.Diagnostics.DebuggerDisplay("{ToString}")> Public Class _ToolMenuItemBase
    Inherits System.Windows.Forms.ToolStripMenuItem

    Private _vIsToolContextMyOwner As Boolean

    ''' <summary>
    ''' Shared by all instances, not per menu. It is set only by an item whose schema is non-empty
    ''' while no cycle is running, and cleared in HandleToolMenuItemOnClosed.
    ''' </summary>
    Private Shared _vIsOpening As Boolean
#Region "SubItem"
    ''' <summary>
    ''' The item that set the flag. While the flag is set, closing any other item returns without
    ''' doing anything.
    ''' </summary>
    Private Shared _vIsOpening_sender As Object
#End Region
    ''' <summary>
    ''' Select which elements DisposeToolStripItems disposes; each is True only for the duration of
    ''' one call.
    ''' </summary>
    Private _vDisposeToolStripLabels As Boolean
    Private _vDisposeToolStripSeparators As Boolean

    ''' <summary>
    ''' Name and Text default to the runtime type name, so a derived class named X shows "X" until a
    ''' caller changes them.
    ''' </summary>
    Public Sub New()
        Me.Name = Me.GetType.Name
        Me.Text = Me.GetType.Name
    End Sub
#Region "SubItem"
    ''' <summary>
    ''' While another open cycle is running, only SetState runs. Otherwise the full opening runs,
    ''' and then the schema is reinserted at index 0, unless SubMenuItems is empty.
    ''' </summary>
    Private Sub ME_DropDownOpening(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.DropDownOpening
        If _vIsOpening Then
            SetState()
        Else
            HandleToolMenuItemOnOpening()
            If Not SubMenuItemsCreated Then Exit Sub
            RestoreSubItems()
        End If
    End Sub
    Private Sub ME_DropDownClosed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.DropDownClosed
        Me.HandleToolMenuItemOnClosed()
    End Sub
    ''' <summary>
    ''' Runs the opening steps without DropDownOpening, so RestoreSubItems is not called here.
    ''' </summary>
    Public Sub PerformToolMenuItemOpening()
        HandleToolMenuItemOnOpening()
    End Sub
    Protected Overridable Sub HandleToolMenuItemOnOpening()
        Try
            ' Only the first item to get here with a non-empty schema claims the cycle. An item
            ' with an empty schema leaves the flag clear, so one of its sub-items can claim it.
            If Not _vIsOpening Then
                If Me.SubMenuItemsSchema IsNot Nothing AndAlso Me.SubMenuItemsSchema.Length <> 0 Then
                    _vIsOpening = True
                    _vIsOpening_sender = Me
                Else

                End If
            End If

            ' Release runs before create, so items from an earlier opening are dropped before new
            ' ones are built. Both hooks are empty in this class.
            Me.ReleaseDropDownItems()
            Me.CreateDropDownItems()

            ' With the base SubMenuItems this is a fresh empty array, so the loop does nothing
            ' until a subclass overrides it.
            Dim vSubMenuItems = SubMenuItems
            If vSubMenuItems IsNot Nothing Then
                For Each vSubITem In vSubMenuItems
                    If TypeOf vSubITem Is _ToolMenuItemBase Then
                        CType(vSubITem, _ToolMenuItemBase).HandleToolMenuItemOnOpening()
                    End If
                Next
            End If
            vSubMenuItems = Nothing

        Catch ex As System.Exception
            ' The exception only goes to debug output and is not rethrown. A failing sub-item ends
            ' the loop at that point.
            Debug.WriteLine(Me, ex.Message)
        End Try
    End Sub
    Public Sub PerformToolMenuItemClosed()
        Me.HandleToolMenuItemOnClosed()
    End Sub
    Protected Overridable Sub HandleToolMenuItemOnClosed()
        Try
            ' Example: A claims the cycle and B is its sub-item. Closing B first returns early.
            ' Closing A clears the flag, and B's close then runs fully because the flag is clear.
            If _vIsOpening Then
                If Not ((Object.ReferenceEquals(Me, _vIsOpening_sender))) Then Exit Sub
            End If
            _vIsOpening = False
            If SubMenuItems Is Nothing Then Exit Sub
            For Each vSubITem In SubMenuItems
                vSubITem.HandleToolMenuItemOnClosed()
            Next

        Catch ex As System.Exception
            Debug.WriteLine(Me, ex.Message)
        End Try
    End Sub
    Protected Overridable Sub CreateDropDownItems()

    End Sub
    Protected Overridable Sub ReleaseDropDownItems()

    End Sub
    <System.Diagnostics.DebuggerNonUserCode()> Public Overridable Sub RestoreSubItems()
        ' Puts the schema items at the top of this item's own drop-down.
        Me.MoveSubMenuItemsTo(Me, 0)
    End Sub
    ''' <summary>
    ''' The MoveTo overloads insert this item itself into the target collection. The
    ''' MoveSubMenuItemsTo overloads insert the schema items instead.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> Public Overridable Sub MoveTo(ByVal vMenu As MenuStrip, vIndex As Integer)

        MoveSubMenuItemsMethod(vMenu, True, False, vMenu.Items, vIndex)
    End Sub
    <System.Diagnostics.DebuggerNonUserCode()> Public Overridable Sub MoveTo(ByVal vMenuItem As ToolStripMenuItem, vIndex As Integer)

        MoveSubMenuItemsMethod(vMenuItem, True, False, vMenuItem.DropDownItems, vIndex)
    End Sub
    <System.Diagnostics.DebuggerNonUserCode()> Public Overridable Sub MoveTo(ByVal vContext As ContextMenuStrip, vIndex As Integer)

        MoveSubMenuItemsMethod(vContext, True, False, vContext.Items, vIndex)
    End Sub
    <System.Diagnostics.DebuggerNonUserCode()> Public Overridable Sub MoveSubMenuItemsTo(ByVal vMenuItem As System.Windows.Forms.ToolStripMenuItem, vIndex As Integer)

        MoveSubMenuItemsMethod(vMenuItem, False, True, vMenuItem.DropDownItems, vIndex)
    End Sub
    <System.Diagnostics.DebuggerNonUserCode()> Public Overridable Sub MoveSubMenuItemsTo(ByVal vMenuStrip As System.Windows.Forms.MenuStrip, vIndex As Integer)

        MoveSubMenuItemsMethod(vMenuStrip, False, True, vMenuStrip.Items, vIndex)
    End Sub
    <System.Diagnostics.DebuggerNonUserCode()> Public Overridable Sub MoveSubMenuItemsTo(ByVal vContext As System.Windows.Forms.ContextMenuStrip, vIndex As Integer)

        MoveSubMenuItemsMethod(vContext, False, True, vContext.Items, vIndex)
    End Sub
    <System.Diagnostics.DebuggerNonUserCode()> Public Overridable Sub MoveSubMenuItemsTo(ByVal vCollection As System.Windows.Forms.ToolStripItemCollection, vIndex As Integer)

        MoveSubMenuItemsMethod(vCollection, False, True, vCollection, vIndex)
    End Sub
    Protected Overridable Sub MoveSubMenuItemsMethod(vOwnerItem As Object, vMoveMe As Boolean, vMoveSTpointArray As Boolean, vToCollection As System.Windows.Forms.ToolStripItemCollection, vIndex As Integer)
        ' A Nothing target, like a Nothing schema below, returns without calling SetState.
        If vToCollection Is Nothing Then Exit Sub
        If vMoveMe Then
            vToCollection.Insert(vIndex, Me)
        ElseIf vMoveSTpointArray Then

            Dim vCount As Integer = 0
            Dim vSchema = SubMenuItemsSchema

            If vSchema Is Nothing Then Exit Sub

            Dim vInsert As Boolean = True
            ' The insert is skipped only when the target holds exactly the schema objects in the
            ' same order. Example: target [a, b] with schema [a, b] inserts nothing; target [a]
            ' with schema [a, b] inserts both.
            If vToCollection.Count = vSchema.Length Then
                For vTestIndex As Integer = 0 To (vToCollection.Count - 1)
                    vInsert = Not ReferenceEquals(vToCollection(vTestIndex), vSchema(vTestIndex))
                    If vInsert Then Exit For
                Next
            End If

            If vInsert Then

                For Each vSTpoint In vSchema
                    ' Adding vCount keeps the schema order. With vIndex 2 and three items, they
                    ' land at 2, 3 and 4.
                    vToCollection.Insert(vIndex + vCount, vSTpoint)
                    vCount += 1
                Next
            End If
        End If

        ' Runs after every move that got past the Nothing checks, including when the insert was
        ' skipped.
        SetState()

    End Sub
#End Region
#Region "ADD to VBTOOLS"
    ''' <summary>
    ''' Empty hook. It is called after each move and when an item opens during a running cycle.
    ''' </summary>
    Public Overridable Sub SetState()

    End Sub
#End Region
#Region "DisposeMethods"
    ''' <summary>
    ''' While this flag is set, only ToolStripLabel elements, including subclasses such as
    ''' ToolStripStatusLabel, are disposed and dropped.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> Protected Sub DisposeToolStripLabels(ByRef vArray() As System.Windows.Forms.ToolStripItem)
        _vDisposeToolStripLabels = True
        DisposeToolStripItems(vArray)
        _vDisposeToolStripLabels = False
    End Sub
    <System.Diagnostics.DebuggerNonUserCode()> Protected Sub DisposeToolStripSeparators(ByRef vArray() As System.Windows.Forms.ToolStripItem)
        _vDisposeToolStripSeparators = True
        DisposeToolStripItems(vArray)
        _vDisposeToolStripSeparators = False
    End Sub
    ''' <summary>
    ''' With neither flag set, every IDisposable element is disposed, and that includes any
    ''' ToolStripItem. Nothing elements fail every TypeOf test and are kept.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> Protected Sub DisposeToolStripItems(ByRef vArray() As Object)
        If vArray Is Nothing Then Exit Sub
        If vArray.Length = 0 Then Exit Sub

        Dim vSTpoint As Object = Nothing
        Dim vList As New List(Of Object)
        For Each vITEM In vArray
            vSTpoint = vArray(0)
            Dim vIsLabel As Boolean = False
            ' If both flags were set, the separator test would win.
            If _vDisposeToolStripSeparators Then
                vIsLabel = TypeOf vITEM Is System.Windows.Forms.ToolStripSeparator
            ElseIf _vDisposeToolStripLabels Then
                vIsLabel = TypeOf vITEM Is System.Windows.Forms.ToolStripLabel
            Else
                vIsLabel = TypeOf vITEM Is System.IDisposable
            End If
            If vIsLabel Then
                vITEM.Dispose()
            Else

                vList.Add(vITEM)

            End If
        Next
        ' The new array's element type follows the first element: _ToolMenuItemBase gives a
        ' _ToolMenuItemBase array when every kept element is one, else and for any other
        ' ToolStripItem a ToolStripItem array. Otherwise
        ' vArray keeps every element, disposed ones included. Example: [label, item, label] with
        ' labels selected becomes a one-element ToolStripItem array.
        If TypeOf vSTpoint Is _ToolMenuItemBase AndAlso vList.TrueForAll(Function(o) TypeOf o Is _ToolMenuItemBase) Then
            Dim vReturn As New List(Of DALDATOR.Framework.Core.Classes._ToolMenuItemBase)
            For Each vItem In vList
                vReturn.Add(vItem)
            Next
            vArray = vReturn.ToArray()
        ElseIf TypeOf vSTpoint Is System.Windows.Forms.ToolStripItem Then
            Dim vReturn As New List(Of System.Windows.Forms.ToolStripItem)
            For Each vItem In vList
                vReturn.Add(vItem)
            Next
            vArray = vReturn.ToArray()
        End If

    End Sub


#End Region
#Region "Properties"
    ''' <summary>
    ''' The base returns a new empty array on each read, so SubMenuItemsCreated is False and opening
    ''' does not recurse until a subclass overrides this.
    ''' </summary>
    Public Overridable ReadOnly Property SubMenuItems As DALDATOR.Framework.Core.Classes._ToolMenuItemBase()
        Get
            Return New DALDATOR.Framework.Core.Classes._ToolMenuItemBase() {}
        End Get
    End Property
    ''' <summary>
    ''' Defaults to the same items, widened to ToolStripItem through array covariance.
    ''' </summary>
    Public Overridable ReadOnly Property SubMenuItemsSchema As System.Windows.Forms.ToolStripItem()
        Get
            Return SubMenuItems
        End Get
    End Property
    Public Property IsToolContextMyOwner() As Boolean
        Get
            Return _vIsToolContextMyOwner
        End Get
        Set(value As Boolean)
            _vIsToolContextMyOwner = value
        End Set
    End Property
    Public ReadOnly Property SubMenuItemsCreated As Boolean
        Get
            Dim vSTpointArray = SubMenuItems
            ' Nothing and an empty array both give False.
            Dim vReturn As Boolean = vSTpointArray IsNot Nothing AndAlso vSTpointArray.Length > 0
            vSTpointArray = Nothing
            Return vReturn
        End Get
    End Property
    Public ReadOnly Property SubMenuItemsSchemaCreated As Boolean
        Get
            Dim vSTpointArray = SubMenuItemsSchema
            Dim vReturn As Boolean = vSTpointArray IsNot Nothing AndAlso vSTpointArray.Length > 0
            vSTpointArray = Nothing
            Return vReturn
        End Get
    End Property

#End Region
#Region "Functions"
    Public Overridable Sub HandleException(sender As Object, ex As System.Exception)
        ' The sender argument is ignored; this item is passed instead.
        Basics.HandleException(Me, ex)
    End Sub
#End Region
#Region "Overrides"
    Protected Overrides Sub Dispose(disposing As Boolean)
        If Me.IsDisposed Then Exit Sub
        ' The release hook runs before the base dispose. A second Dispose returns at the
        ' IsDisposed check above.
        ReleaseDropDownItems()
        MyBase.Dispose(disposing)
    End Sub
    Public Overrides Function ToString() As String
        If SubMenuItems Is Nothing Then Return MyBase.ToString()
        ' Example: an item named "Tools" with two sub-items and the default schema gives
        ' "_ToolMenuItemBase (Name=Tools, STpointArray=2, Schema=2)".
        Return "_ToolMenuItemBase" & " (Name=" & Me.Name & ", STpointArray=" & SubMenuItems.Count & ", Schema=" & SubMenuItemsSchema.Count & ")"
    End Function
#End Region
End Class
End Namespace
