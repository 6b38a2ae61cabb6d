' Extends the shared file dialog settings with a multiselect flag for opening files. The
' parameterless constructor copies its settings from a new SaveFileDialogData, so it starts in the
' current directory with the all-files filter. The copy constructor takes the five base settings
' from another instance without keeping a reference to it.
Imports System.Diagnostics
Imports System.Windows.Forms

Namespace Classes
    <DebuggerNonUserCode()> _
    <DebuggerDisplay("{ToString}")> _
    Public Class OpenFileDialogData
        Inherits FileDialogData

        Private _multiselect As String

        Public Sub New()
            Me.New(New SaveFileDialogData)
        End Sub

        ''' <summary>
        ''' dialogData must not be Nothing, since its properties are read before the base
        ''' constructor runs.
        ''' </summary>
        Public Sub New(dialogData As FileDialogData, Optional multiSelect As Boolean = False)
            Me.New(dialogData.InitialDirectory, dialogData.Filter, dialogData.FilterIndex, dialogData.Title, dialogData.Owner, multiSelect)
        End Sub

        Public Sub New(initialDirectory As String, Optional filter As String = _constFilter, Optional filterIndex As UInt32 = 0, Optional title As String = Nothing, Optional owner As IWin32Window = Nothing, Optional multiSelect As Boolean = False)
            MyBase.New(initialDirectory, filter, filterIndex, title, owner)
            _multiselect = multiSelect
        End Sub

        Public Sub SetMultiselect(value As Boolean)
            _multiselect = value
        End Sub

        Public Property Multiselect As Boolean
            Get
                Return _multiselect
            End Get
            Set(value As Boolean)
                SetMultiselect(value)
            End Set
        End Property
    End Class
End Namespace
