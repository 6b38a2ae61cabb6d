' Builds the top-level File drop-down of a Windows Forms menu around one shared IFileManager. The
' constructor stores the manager, has overridable factory methods build one item per file command
' from that same manager, and adds them to DropDownItems in a fixed order. It then sets its own
' enabled state from the manager. Enabled is true only while the manager exists and is not
' disposed. Dispose clears the manager and disposes each child it created, and read-only
' properties expose each child to callers.
Imports DALDATOR.Core.EventArgs
Imports DALDATOR.Core.INTERFACEs
Imports System.Windows.Forms
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Classes

Namespace Classes
''' <summary>
''' Top-level File menu. Its commands come from overridable factory methods, so a subclass can swap
''' a command or leave it out by returning Nothing.
''' </summary>
Public Class ToolMenuItemFile
    Inherits ToolMenuItemBase
    Implements IToolEnabledProperty

    ''' <summary>
    ''' Shared with every child through the factory methods. Dispose sets it to Nothing, which makes
    ''' Enabled return False from then on.
    ''' </summary>
    Friend _FileManager As IFileManager

    ''' <summary>
    ''' One field per command, filled by CreateToolMenuItems. A field stays Nothing when its factory
    ''' returns Nothing, and InsertToolMenuItems and releaseControl both skip it then.
    ''' </summary>
    Friend _New As ToolMenuItemFileNew
    Friend _Open As ToolMenuItemFileOpen
    Friend _LastUsedFiles As ToolMenuItemLastUsedFiles
    Friend _Save As ToolMenuItemFileSave
    Friend _SaveAs As ToolMenuItemFileSaveAs
    Friend _Print As ToolMenuItemFilePrint
    Friend _FastPrint As ToolMenuItemFileFastPrint
    ''' <summary>
    ''' Preview is held and disposed here but never added to DropDownItems, so callers reach it only
    ''' through ToolMenuItemFilePreview.
    ''' </summary>
    Friend _Preview As ToolMenuItemFilePreview
    Friend _Close As ToolMenuItemFileClose

    ''' <summary>
    ''' The order matters. The manager must be stored before CreateToolMenuItems hands it to every
    ''' child. The children must exist before InsertToolMenuItems adds them and SetState reads
    ''' Enabled.
    ''' </summary>
    Public Sub New(ByVal vFileManager As IFileManager)
        Me._FileManager = vFileManager
        Me.releaseControl(Me._Preview)
        Me.ReleaseToolMenuItems()
        Me.CreateToolMenuItems()
        Me.InsertToolMenuItems()
        Me.SetState()
    End Sub

    Protected Overrides Sub CreateToolMenuItems()
        ' Each factory gets the same stored manager, so all commands act on one IFileManager.
        ' Creation order here does not decide menu order; InsertToolMenuItems does.
        Me._New = Me.CreateToolMenuItemFileNew(Me._FileManager)
        Me._Open = Me.CreateToolMenuItemFileOpen(Me._FileManager)
        Me._LastUsedFiles = Me.CreateToolMenuItemLastUsedFiles(Me._FileManager)
        Me._Save = Me.CreateToolMenuItemFileSave(Me._FileManager)
        Me._SaveAs = Me.CreateToolMenuItemFileSaveAs(Me._FileManager)
        Me._Print = Me.CreateToolMenuItemFilePrint(Me._FileManager)
        Me._FastPrint = Me.CreateToolMenuItemFileFastPrint(Me._FileManager)
        ' Unlike the other entries, the Preview factory must return an object, because the next
        ' statement sets Visible on it without a Nothing check.
        Me._Preview = Me.CreateToolMenuItemFilePreview(Me._FileManager)
        ' Preview is created with the manager but kept hidden.
        Me._Preview.Visible = False
        Me._Close = Me.CreateToolMenuItemFileClose(Me._FileManager)
    End Sub
    ''' <summary>
    ''' This fixes the menu order. An entry a factory left as Nothing is skipped, and Preview is not
    ''' added.
    ''' </summary>
    Protected Overrides Sub InsertToolMenuItems()
        If (Not Me._New Is Nothing) Then Me.DropDownItems.Add(Me._New)
        If (Not Me._Open Is Nothing) Then Me.DropDownItems.Add(Me._Open)
        If (Not Me._LastUsedFiles Is Nothing) Then Me.DropDownItems.Add(Me._LastUsedFiles)
        If (Not Me._Save Is Nothing) Then Me.DropDownItems.Add(Me._Save)
        If (Not Me._SaveAs Is Nothing) Then Me.DropDownItems.Add(Me._SaveAs)
        If (Not Me._Print Is Nothing) Then Me.DropDownItems.Add(Me._Print)
        If (Not Me._FastPrint Is Nothing) Then Me.DropDownItems.Add(Me._FastPrint)
        If (Not Me._Close Is Nothing) Then Me.DropDownItems.Add(Me._Close)
    End Sub

    ''' <summary>
    ''' Each default factory just constructs its command with the manager. Override one to supply a
    ''' subclass, or return Nothing to omit that entry (Preview excepted, as noted in
    ''' CreateToolMenuItems).
    ''' </summary>
    Protected Overridable Function CreateToolMenuItemFileNew(ByVal vFileManager As IFileManager) As ToolMenuItemFileNew
        Return New ToolMenuItemFileNew(vFileManager)
    End Function
    Protected Overridable Function CreateToolMenuItemFileClose(ByVal vFileManager As IFileManager) As ToolMenuItemFileClose
        Return New ToolMenuItemFileClose(vFileManager)
    End Function
    Protected Overridable Function CreateToolMenuItemFileOpen(ByVal vFileManager As IFileManager) As ToolMenuItemFileOpen
        Return New ToolMenuItemFileOpen(vFileManager)
    End Function
    Protected Overridable Function CreateToolMenuItemFileSave(ByVal vFileManager As IFileManager) As ToolMenuItemFileSave
        Return New ToolMenuItemFileSave(vFileManager)
    End Function
    Protected Overridable Function CreateToolMenuItemFilePrint(ByVal vFileManager As IFileManager) As ToolMenuItemFilePrint
        Return New ToolMenuItemFilePrint(vFileManager)
    End Function
    Protected Overridable Function CreateToolMenuItemFileFastPrint(ByVal vFileManager As IFileManager) As ToolMenuItemFileFastPrint
        Return New ToolMenuItemFileFastPrint(vFileManager)
    End Function
    Protected Overridable Function CreateToolMenuItemFilePreview(ByVal vFileManager As IFileManager) As ToolMenuItemFilePreview
        Return New ToolMenuItemFilePreview(vFileManager)
    End Function
    Protected Overridable Function CreateToolMenuItemFileSaveAs(ByVal vFileManager As IFileManager) As ToolMenuItemFileSaveAs
        Return New ToolMenuItemFileSaveAs(vFileManager)
    End Function
    Protected Overridable Function CreateToolMenuItemLastUsedFiles(ByVal vFileManager As IFileManager) As ToolMenuItemLastUsedFiles
        Return New ToolMenuItemLastUsedFiles(vFileManager)
    End Function

    ''' <summary>
    ''' Drops the manager reference, then disposes every child and the separator. This includes
    ''' Preview, which is not in DropDownItems. releaseControl skips children that are Nothing.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Guards against a second Dispose disposing the children again.
        If Me.IsDisposed Then Exit Sub

        Me._FileManager = Nothing

        Me.releaseControl(Me._Close)
        Me.releaseControl(Me._New)
        Me.releaseControl(Me._Open)
        Me.releaseControl(Me._Preview)
        Me.releaseControl(Me._Print)
        Me.releaseControl(Me._FastPrint)
        Me.releaseControl(Me._LastUsedFiles)
        Me.releaseControl(Me._Save)
        Me.releaseControl(Me._SaveAs)
        Me.releaseControl(Me._ToolStripSeparator)

        MyBase.Dispose(disposing)
    End Sub
    Private Sub releaseControl(ByVal obj As System.IDisposable)
        ' Taking IDisposable lets one helper serve every child type and the separator.
        If (obj Is Nothing) Then Exit Sub

        obj.Dispose()
    End Sub

    ''' <summary>
    ''' Left empty so clicking the File entry itself runs no command; it only opens the drop-down.
    ''' </summary>
    Protected Overrides Sub Clicked(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub
    Protected Overrides Sub SetState()
        ' Enabled is shadowed, so the cast is needed to reach the writable
        ' ToolStripMenuItem.Enabled, while Me.Enabled on the right calls the read-only check
        ' below. For example, a manager that is already disposed gives False, which disables the
        ' whole File menu and with it access to its entries.
        With CType(Me, System.Windows.Forms.ToolStripMenuItem)
            .Enabled = Me.Enabled
        End With
    End Sub

    ''' <summary>
    ''' Because it is Shadows, code holding this item as a ToolStripMenuItem sees the base property
    ''' instead. Only a reference typed as this class or as IToolEnabledProperty reaches this check.
    ''' </summary>
    Public Overridable Shadows ReadOnly Property Enabled() As Boolean Implements IToolEnabledProperty.Enabled
        Get
            ' Nothing covers both a constructor given Nothing and the state after Dispose.
            If (Me.FileManager Is Nothing) Then
                Return False
            ElseIf (Me.FileManager.IsDisposed = True) Then
                Return False
            Else
                Return True
            End If
        End Get
    End Property
    Public ReadOnly Property FileManager() As IFileManager
        Get
            Return Me._FileManager
        End Get
    End Property

    ''' <summary>
    ''' The accessors return the fields as they are, so each can be Nothing when its factory omitted
    ''' the entry.
    ''' </summary>
    Public ReadOnly Property ToolMenuItemFileNew() As ToolMenuItemFileNew
        Get
            Return Me._New
        End Get
    End Property
    Public ReadOnly Property ToolMenuItemFileOpen() As ToolMenuItemFileOpen
        Get
            Return Me._Open
        End Get
    End Property
    Public ReadOnly Property ToolMenuItemFileSave() As ToolMenuItemFileSave
        Get
            Return Me._Save
        End Get
    End Property
    Public ReadOnly Property ToolMenuItemFileSaveAs() As ToolMenuItemFileSaveAs
        Get
            Return Me._SaveAs
        End Get
    End Property
    Public ReadOnly Property ToolMenuItemLastUsedFiles() As ToolMenuItemLastUsedFiles
        Get
            Return Me._LastUsedFiles
        End Get
    End Property
    Public ReadOnly Property ToolMenuItemFilePrint() As ToolMenuItemFilePrint
        Get
            Return Me._Print
        End Get
    End Property
    Public ReadOnly Property ToolMenuItemFileFastPrint() As ToolMenuItemFileFastPrint
        Get
            Return Me._FastPrint
        End Get
    End Property
    Public ReadOnly Property ToolMenuItemFilePreview() As ToolMenuItemFilePreview
        Get
            Return Me._Preview
        End Get
    End Property
    Public ReadOnly Property ToolMenuItemFileClose() As ToolMenuItemFileClose
        Get
            Return Me._Close
        End Get
    End Property
End Class
End Namespace
