' Holds the settings a file dialog is built from: title, owner window, starting folder, filter
' string and selected filter index. The constructor replaces an empty filter with the all-files
' filter and resets the index to 0. It also replaces an empty folder with the current directory at
' construction time. The Set methods and properties store values unchanged, and each property
' setter goes through its Set method. Open and save dialog data derive from this class, and
' FileData moves the starting folder to each newly assigned file's folder.
Imports System.Diagnostics
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Namespace Classes
    <DebuggerNonUserCode()> _
    Public Class FileDialogData

        Private _title As String
        Private _owner As IWin32Window
        Private _initialDirectory As String
        Private _filter As String
        Private _filterIndex As UInt32

        ''' <summary>
        ''' Default filter in the description|pattern form used by Windows Forms file dialogs; the
        ''' subclasses also use it as their optional parameter default.
        ''' </summary>
        Friend Const _constFilter As String = "All Files |*.*"

        Public Sub New(Optional initialDirectory As String = "", Optional filter As String = _constFilter, Optional filterIndex As UInt32 = 0, Optional title As String = Nothing, Optional owner As IWin32Window = Nothing)
            ' The colon puts both statements under the If, so the index is reset only when the
            ' filter falls back to the default.
            If String.IsNullOrEmpty(filter) Then filter = _constFilter : filterIndex = 0

            If String.IsNullOrEmpty(initialDirectory) Then initialDirectory = CurDir()

            _initialDirectory = initialDirectory
            _filter = filter
            _filterIndex = filterIndex
            _title = title
            _owner = owner
        End Sub

        Public Overrides Function ToString() As String
            ' Only the last segment of the folder is shown, prefixed with .\, so C:\data\scans
            ' gives .\scans; an empty folder shows nothing.
            Return $"tile={Title}, filterIndex={FilterIndex}, dir={IIf(String.IsNullOrEmpty(InitialDirectory), "", ".\" + Path.GetFileName(InitialDirectory))}, filter={Filter}"
        End Function


        ''' <summary>
        ''' No fallback applies here: an empty or null value is stored as is, unlike in the
        ''' constructor.
        ''' </summary>
        Public Sub SetInitialDirectory(value As String)
            _initialDirectory = value
        End Sub
        Public Sub SetFilter(value As String)
            _filter = value
        End Sub
        Public Sub SetTitle(value As String)
            _title = value
        End Sub
        Public Sub SetOwner(value As IWin32Window)
            _owner = value
        End Sub
        Public Sub SetFilterIndex(value As UInt32)
            _filterIndex = value
        End Sub

        Public Property InitialDirectory As String
            Get
                Return _initialDirectory
            End Get
            Set(value As String)
                SetInitialDirectory(value)
            End Set
        End Property
        Public Property Filter As String
            Get
                Return _filter
            End Get
            Set(value As String)
                SetFilter(value)
            End Set
        End Property
        Public Property Title As String
            Get
                Return _title
            End Get
            Set(value As String)
                SetTitle(value)
            End Set
        End Property
        Public Property Owner As IWin32Window
            Get
                Return _owner
            End Get
            Set(value As IWin32Window)
                SetOwner(value)
            End Set
        End Property
        Public Property FilterIndex As UInt32
            Get
                Return _filterIndex
            End Get
            Set(value As UInt32)
                SetFilterIndex(value)
            End Set
        End Property

    End Class
End Namespace
