' Keyboard tool that turns Ctrl shortcuts into file commands on the IFileManager passed in with
' the owner form. The overridden HandleKeyDownEvent does nothing unless Enabled is true, which
' means the manager is set and not yet disposed. Dispose drops the manager reference, which
' switches Enabled off.
Namespace Classes
Public Class ToolKeyboardFile
    Inherits ToolKeyboardBase
    Implements IToolEnabledProperty

    Friend _FileManager As INTERFACEs.IFileManager
    Public Sub New(ByVal vOwnerForm As Form, vFileManager As INTERFACEs.IFileManager)
        MyBase.New(vOwnerForm)

        Me._FileManager = vFileManager
    End Sub

    Protected Overrides Sub Dispose(disposing As Boolean)
        If Me.IsDisposed Then Exit Sub
        ' With the reference cleared, Enabled returns false, so any key event that arrives late is
        ' ignored.
        Me._FileManager = Nothing
        MyBase.Dispose(disposing)
    End Sub

    Protected Overrides Sub HandleKeyDownEvent(e As KeyEventArgs)
        If Me.Enabled = False Then Exit Sub
        If e.Control = False Then Exit Sub
        ' KeyData holds the whole key combination, so Ctrl+Shift+S never matches the plain Ctrl+S
        ' case, and Ctrl+Alt+O matches no case. Each manager call receives no owner window.
        Select Case e.KeyData
            Case Keys.Control Or Keys.S
                Me.FileManager.SaveFile(Nothing)

            Case Keys.Control Or Keys.Shift Or Keys.S
                Me.FileManager.SaveFileAs(CType(Nothing, IWin32Window))

            Case Keys.Control Or Keys.N
                Me.FileManager.NewFile(Nothing, True)

            Case Keys.Control Or Keys.O
                Me.FileManager.OpenFile(Nothing, True)
        End Select
    End Sub

    Public ReadOnly Property Enabled As Boolean Implements IToolEnabledProperty.Enabled
        Get
            If Me._FileManager Is Nothing Then Return False
            If Me._FileManager.IsDisposed Then Return False
            Return True
        End Get
    End Property

    Public ReadOnly Property FileManager As INTERFACEs.IFileManager
        Get
            Return Me._FileManager
        End Get
    End Property
End Class
End Namespace
