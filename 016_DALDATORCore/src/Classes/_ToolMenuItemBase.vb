Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Diagnostics.DebuggerDisplayAttribute
Imports System.ComponentModel.TypeConverterAttribute
Imports System.ComponentModel.ExpandableObjectConverter
Imports System.ComponentModel.Component
Imports DALDATOR.Core.INTERFACEs
#If netFramework < 4 Then
Imports DALDATOR.Core.ExtensionsFW3
#End If
Namespace Classes
''' <summary>
''' Menu entry whose subclasses build their sub-entries in CreateDropDownItems and drop them in
''' ReleaseDropDownItems. SubMenuItems and SubMenuItemsSchema list the entries.
''' </summary>
<DebuggerDisplay("{ToString}")> _
<TypeConverter(GetType(ExpandableObjectConverter))> _
Public Class _ToolMenuItemBase
    Inherits ToolStripMenuItem

    Private _vIsToolContextMyOwner As Boolean
    ''' <summary>
    ''' Shared by all instances, so only one opening pass runs at a time. The sender field records
    ''' which item started the pass.
    ''' </summary>
    Private Shared _vIsOpening As Boolean
    Private Shared _vIsOpening_sender As Object
    Private _vDisposeToolStripLabels As Boolean
    Private _vDisposeToolStripSeparators As Boolean

#Region "Constructors (Hauptkonstruktor)"
    Public Sub New()
        Me.Name = Me.GetType.Name
        Me.Text = Me.GetType.Name
    End Sub
#End Region ' Constructors (Hauptkonstruktor)

    Private Sub ME_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.DropDownOpening
        ' While a pass started by another item is running, this item only refreshes its state and
        ' skips the rebuild.
        If (_vIsOpening) Then
            SetState()
            Exit Sub
        End If

        HandleToolMenuItemOnOpening()
        ' After the rebuild, the schema entries are put back at the top of this item's own
        ' drop-down, but only if there are any.
        If (Not SubMenuItemsCreated) Then Exit Sub
        RestoreSubItems()
    End Sub

    Private Sub ME_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.DropDownClosed
        HandleToolMenuItemOnClosed()
    End Sub

    ''' <summary>
    ''' Eine iToolMenuItem muss immer aufgerufen werden, über "PerformToolMenuItemOpening" ausgelöst werden können. Dies geschieht,
    ''' wenn das Menü nicht aufgehoben ist und die Anwendung aktiv ist. Es könnte sein, dass die iToolMenuItem in einem Menü integriert
    ''' ist, welches in bestimmten Momenten aufgerufen werden muss.
    ''' </summary>
    Public Sub PerformToolMenuItemOpening()
        HandleToolMenuItemOnOpening()
    End Sub

    Protected Overridable Sub HandleToolMenuItemOnOpening()
        Try
            ' Only an item with a non-empty schema takes the shared flag. Items without one still
            ' rebuild, but claim no pass.
            If (Not _vIsOpening AndAlso SubMenuItemsSchema IsNot Nothing AndAlso SubMenuItemsSchema.Length <> 0) Then
                _vIsOpening = True
                _vIsOpening_sender = Me
            End If

            ' Old sub-entries are released before new ones are created.
            ReleaseDropDownItems()
            CreateDropDownItems()

            Dim STA() As _ToolMenuItemBase = SubMenuItems
            If (STA Is Nothing) Then Exit Sub
            ' Recurses so the whole tree is rebuilt while the flag is held.
            For Each i As ToolStripItem In STA
                If (TypeOf (i) Is _ToolMenuItemBase) Then
                    Dim iTMI As _ToolMenuItemBase = i
                    iTMI.HandleToolMenuItemOnOpening()
                    iTMI = Nothing
                End If
            Next
            STA = Nothing

        Catch ex As Exception
            ' Errors are only written to debug output. Items already processed stay rebuilt.
            Debug.WriteLine(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Eine iToolMenuItem muss immer aufgerufen werden, über "PerformToolMenuItemClosed" ausgelöst werden können. Dies geschieht,
    ''' wenn das Menü nicht geschlossen ist und die Anwendung aktiv ist. Es könnte sein, dass die iToolMenuItem in einem Menü integriert
    ''' ist, welches in bestimmten Momenten aufgerufen werden muss.
    ''' </summary>
    Public Sub PerformToolMenuItemClosed()
        HandleToolMenuItemOnClosed()
    End Sub

    Protected Overridable Sub HandleToolMenuItemOnClosed()
        Try
            ' While a pass runs, only the item that started it may end it. Closes from nested
            ' items leave the flag set.
            If (_vIsOpening AndAlso Me IsNot _vIsOpening_sender) Then Exit Sub
            _vIsOpening = False
            If (SubMenuItems Is Nothing) Then Exit Sub
            For Each i As _ToolMenuItemBase In SubMenuItems
                i.HandleToolMenuItemOnClosed()
            Next
        Catch ex As Exception
            Debug.WriteLine(Me, ex.Message)
        End Try
    End Sub

    Protected Overridable Sub CreateDropDownItems()
    End Sub

    Protected Overridable Sub ReleaseDropDownItems()
    End Sub

    ''' <summary>
    ''' Stellt die SubMenuItems in diesem Menüeintrag wieder ein.
    ''' </summary>
    <DebuggerNonUserCode()> _
    Overridable Sub RestoreSubItems()
        ' Index 0 puts the schema entries first in this item's own drop-down.
        MoveSubMenuItemsTo(Me, 0)
    End Sub

    ''' <summary>
    ''' Verschiebt sich selbst und seine SubMenuItems an die Position bzw. Index des übergebenen Menüstrip.
    ''' </summary>
    <DebuggerNonUserCode()> _
    Public Overridable Sub MoveTo(ByVal vMenu As MenuStrip, ByVal vIndex As Integer)
        MoveSubMenuItemsMethod(vMenu, True, False, vMenu.Items, vIndex)
    End Sub
    ''' <summary>
    ''' Verschiebt sich selbst und seine SubMenuItems an die Position bzw. Index des übergebenen ToolStripMenuItem.
    ''' </summary>
    <DebuggerNonUserCode()> _
    Public Overridable Sub MoveTo(ByVal VMenuItem As ToolStripMenuItem, ByVal VIndex As Integer)
        MoveSubMenuItemsMethod(VMenuItem, True, False, VMenuItem.DropDownItems, VIndex)
    End Sub
    ''' <summary>
    ''' Verschiebt sich selbst und seine SubMenuItems an die Position bzw. Index des übergebenen Context Menüs.
    ''' </summary>
    <DebuggerNonUserCode()> _
    Public Overridable Sub MoveTo(ByVal vContext As ContextMenuStrip, ByVal VIndex As Integer)
        MoveSubMenuItemsMethod(vContext, True, False, vContext.Items, VIndex)
    End Sub

    ''' <summary>
    ''' Verschiebt seine SubMenuItems an die Position bzw. Index des übergebenen ToolStripMenuItem, und lässt sich selbst an der Stelle bzw. Index.
    ''' </summary>
    <DebuggerNonUserCode()> _
    Public Overridable Sub MoveSubMenuItemsTo(ByVal VMenuItem As ToolStripMenuItem, ByVal VIndex As Integer)
        MoveSubMenuItemsMethod(VMenuItem, False, True, VMenuItem.DropDownItems, VIndex)
    End Sub
    ''' <summary>
    ''' Verschiebt seine SubMenuItems an die Position bzw. Index des übergebenen MenuStrip, und lässt sich selbst an der Stelle bzw. Index.
    ''' </summary>
    <DebuggerNonUserCode()> _
    Public Overridable Sub MoveSubMenuItemsTo(ByVal vMenuStrip As MenuStrip, ByVal VIndex As Integer)
        MoveSubMenuItemsMethod(vMenuStrip, False, True, vMenuStrip.Items, VIndex)
    End Sub
    ''' <summary>
    ''' Verschiebt seine SubMenuItems an die Position bzw. Index des übergeben Context Menüs, und lässt sich selbst an der Stelle bzw. Index.
    ''' </summary>
    <DebuggerNonUserCode()> _
    Public Overridable Sub MoveSubMenuItemsTo(ByVal vContext As ContextMenuStrip, ByVal VIndex As Integer)
        MoveSubMenuItemsMethod(vContext, False, True, vContext.Items, VIndex)
    End Sub

    <DebuggerNonUserCode()> _
    Public Overridable Sub MoveSubMenuItemsTo(ByVal vCollection As ToolStripItemCollection, ByVal VIndex As Integer)
        MoveSubMenuItemsMethod(vCollection, False, True, vCollection, VIndex)
    End Sub

    Protected Overridable Sub MoveSubMenuItemsMethod(ByVal vOwnerItem As Object, ByVal vMoveMe As Boolean, ByVal vMoveSTpointArray As Boolean, ByVal vToCollection As ToolStripItemCollection, ByVal vIndex As Integer)
        ' A Nothing target collection does nothing, and SetState does not run.
        If (vToCollection Is Nothing) Then Exit Sub
        If (vMoveMe) Then
            ' A ToolStripItem has one owner, so inserting it here takes it out of its current
            ' collection.
            vToCollection.Insert(vIndex, Me)
        ElseIf (vMoveSTpointArray) Then
            Dim iCount As Integer = 0
            Dim bOk As Boolean
            Dim STA() As ToolStripItem = SubMenuItemsSchema
            If (STA Is Nothing) Then Exit Sub
            bOk = True
            ' Es macht doch keinen sinn, das alles zwanghaft Index für Index zu übertragen, wenns schon paßt
            If (vToCollection.Count = STA.Length) Then
                For i As Integer = 0 To vToCollection.Count - 1
                    bOk = (vToCollection.Item(i) IsNot STA(i))
                    If (bOk) Then
                        Exit For
                    End If
                Next
            End If
            If (bOk) Then
                For Each iTs As ToolStripItem In STA
                    ' Entries go in one after another from vIndex in schema order. With vIndex 2
                    ' and three entries, they land at 2, 3 and 4.
                    vToCollection.Insert(vIndex + iCount, iTs)
                    iCount += 1
                Next
            End If
        End If
        ' Runs after every move, even when nothing was inserted.
        SetState()
    End Sub

    Public Overridable Sub SetState()
    End Sub

    <DebuggerNonUserCode()> _
    Protected Sub DisposeToolStripLabels(ByRef vArray() As ToolStripItem)
        ' The flag narrows DisposeToolStripItems to labels. It is cleared afterwards so later
        ' calls use the default mode again.
        _vDisposeToolStripLabels = True
        DisposeToolStripItems(vArray)
        _vDisposeToolStripLabels = False
    End Sub

    <DebuggerNonUserCode()> _
    Protected Sub DisposeToolStripSeparators(ByRef vArray() As ToolStripItem)
        _vDisposeToolStripSeparators = True
        DisposeToolStripItems(vArray)
        _vDisposeToolStripSeparators = False
    End Sub

    <DebuggerNonUserCode()> _
    Protected Sub DisposeToolStripItems(ByRef vArray() As Object)
        If (vArray Is Nothing) Then Exit Sub
        If (vArray.Length = 0) Then Exit Sub

        Dim vTypeOfArray As Object = Nothing
        Dim bOk As Boolean
        ' Allgemein disposen
        Dim iToList As New List(Of Object)
        For Each iStrip As Object In vArray
            ' The type of the result array comes from the first original entry, even if that entry
            ' was disposed. If it is neither item type, vArray is left unchanged.
            vTypeOfArray = vArray(0)
            bOk = False
            If (_vDisposeToolStripSeparators) Then
                bOk = TypeOf (iStrip) Is ToolStripSeparator
            ElseIf (_vDisposeToolStripLabels) Then
                bOk = TypeOf (iStrip) Is ToolStripLabel
            Else
                ' Every ToolStripItem is a Component and so IDisposable. In this default mode
                ' every ToolStripItem entry is disposed.
                bOk = TypeOf (iStrip) Is IDisposable
            End If
            If (bOk) Then
                iStrip.Dispose()
            Else
                iToList.Add(iStrip)
            End If
        Next
        If (TypeOf vTypeOfArray Is _ToolMenuItemBase AndAlso iToList.TrueForAll(Function(o) TypeOf o Is _ToolMenuItemBase)) Then
            Dim iToList2 As New List(Of _ToolMenuItemBase)
            For Each iTM As _ToolMenuItemBase In iToList
                iToList2.Add(iTM)
            Next
            vArray = iToList2.ToArray
        ElseIf (TypeOf vTypeOfArray Is ToolStripItem) Then
            Dim iToList2 As New List(Of ToolStripItem)
            For Each iTM As ToolStripItem In iToList
                iToList2.Add(iTM)
            Next
            vArray = iToList2.ToArray
        End If
    End Sub

#Region "Properties"
    ''' <summary>
    ''' The default is an empty array, so SubMenuItemsCreated is False and opening restores nothing
    ''' until a subclass overrides this.
    ''' </summary>
    Public Overridable ReadOnly Property SubMenuItems() As _ToolMenuItemBase()
        Get
            Return New _ToolMenuItemBase() {}
        End Get
    End Property

    Public Overridable ReadOnly Property SubMenuItemsSchema() As ToolStripItem()
        Get
            ' By default the schema is the same as the sub-items.
            Return SubMenuItems
        End Get
    End Property

    Public Property IsToolContextMyOwner() As Boolean
        Get
            Return _vIsToolContextMyOwner
        End Get
        Set(ByVal Value As Boolean)
            _vIsToolContextMyOwner = Value
        End Set
    End Property

    Public ReadOnly Property SubMenuItemsCreated() As Boolean
        Get
            Dim iSTA() As ToolStripItem = SubMenuItems
            ' True only for a non-Nothing, non-empty array.
            Dim iBoo As Boolean = (Not iSTA Is Nothing AndAlso iSTA.Length > 0)
            iSTA = Nothing
            Return iBoo
        End Get
    End Property

    Public ReadOnly Property SubMenuItemsSchemaCreated() As Boolean
        Get
            Dim iSTA() As ToolStripItem = SubMenuItemsSchema
            Dim iBoo As Boolean = (Not iSTA Is Nothing AndAlso iSTA.Length > 0)
            iSTA = Nothing
            Return iBoo
        End Get
    End Property
#End Region ' Properties

    Public Overridable Sub HandleException(ByVal sender As Object, ByVal ex As System.Exception)
        [Basics].HandleException(Me, ex)
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If (Me.IsDisposed) Then Exit Sub

        ' Child entries are released before the base item is disposed.
        ReleaseDropDownItems()  ' Release Childs

        MyBase.Dispose(disposing)
    End Sub

    Public Overrides Function [ToString]() As String
        If (SubMenuItems Is Nothing) Then Return MyBase.ToString
        ' For example: "_ToolMenuItemBase (Name=x, STpointArray=3, Schema=3)".
        Return "_ToolMenuItemBase (Name=" & Me.Name & ", STpointArray=" & SubMenuItems.Count & ", Schema=" & SubMenuItemsSchema.Count & ")"
    End Function
End Class
End Namespace
