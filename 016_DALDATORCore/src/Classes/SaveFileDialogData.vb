' Extends the shared file dialog settings with the short file name shown for a file that has not
' been saved yet, which FileData.StatusText displays when no path is set. Both convenience
' constructors chain to the full one, which falls back to New File when the name is null or empty.
Imports System.Diagnostics
Imports System.Windows.Forms

Namespace Classes
    <DebuggerDisplay("{ToString}")> _
    <DebuggerNonUserCode()> _
    Public Class SaveFileDialogData
        Inherits FileDialogData

        Private _defaultSaveShortFilename As String
        Private Const _constDefaultSaveShortFilename As String = "New File"

        Public Sub New()
            ' Starts from a new FileDialogData, so the folder is the current directory and the
            ' filter is the all-files filter.
            Me.New(New FileDialogData)
        End Sub

        Public Sub New(dialogData As FileDialogData, Optional defaultSaveShortFilename As String = _constDefaultSaveShortFilename)
            Me.New(dialogData.InitialDirectory, dialogData.Filter, dialogData.FilterIndex, dialogData.Title, dialogData.Owner, defaultSaveShortFilename)
        End Sub

        Public Sub New(initialDirectory As String, Optional filter As String = _constFilter, Optional filterIndex As UInt32 = 0, Optional title As String = Nothing, Optional owner As IWin32Window = Nothing, Optional defaultSaveShortFilename As String = _constDefaultSaveShortFilename)
            MyBase.New(initialDirectory, filter, filterIndex, title, owner)
            ' Only construction applies this fallback; SetDefaultSaveFilename and the property
            ' setter store an empty or null value as given.
            If String.IsNullOrEmpty(defaultSaveShortFilename) Then defaultSaveShortFilename = _constDefaultSaveShortFilename
            _defaultSaveShortFilename = defaultSaveShortFilename
        End Sub

        Public Sub SetDefaultSaveFilename(value As String)
            _defaultSaveShortFilename = value
        End Sub

        Public Property DefaultSaveShortFilename() As String
            Get
                Return _defaultSaveShortFilename
            End Get
            Set(value As String)
                _defaultSaveShortFilename = value
            End Set
        End Property

    End Class
End Namespace
