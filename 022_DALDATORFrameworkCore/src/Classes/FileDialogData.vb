' Base settings shared by the open and save dialog data: title, owner window, start folder, filter
' string and filter index. The constructor normalises empty input, and each value can be changed
' either through a Set method or through the matching property, which calls that method.
Imports System.Windows.Forms

Namespace Classes
	<System.Diagnostics.DebuggerNonUserCode()> _
		Public Class FileDialogData


		''' <summary>
		''' Fallback filter used when none or an empty one is given.
		''' </summary>
		Friend Const _constFilter As String = "All Files |*.*"

		Private _title As String
		Private _owner As IWin32Window
		Private _initialDirectory As String
		Private _filter As String
		Private _filterIndex As UInt32

		Public Sub New(Optional ByVal initialDirectory As String = "", Optional ByVal filter As String = _constFilter, Optional ByVal filterIndex As UInt32 = Nothing, Optional ByVal title As String = Nothing, Optional ByVal owner As IWin32Window = Nothing)
			' An empty or missing filter is replaced by the all-files filter and the index is
			' reset to 0, which is what Nothing means for UInt32.
			If String.IsNullOrEmpty(filter) Then
				filter = _constFilter
				filterIndex = Nothing
			End If

			' An empty start folder becomes the process's current directory at construction time;
			' later changes of the current directory do not update it.
			If String.IsNullOrEmpty(initialDirectory) Then initialDirectory = CurDir()

			_initialDirectory = initialDirectory
			_filter = filter
			_filterIndex = filterIndex
			_title = title
			_owner = owner
		End Sub

		Public Overrides Function ToString() As String
			' Shows only the last segment of the start folder, e.g. C:\a\docs is shown as .\docs.
			Return String.Format("tile={0}, filterIndex={1}, dir={2}, filter={3}", Title, FilterIndex, IIf(String.IsNullOrEmpty(InitialDirectory), "", ".\" & IO.Path.GetFileName(InitialDirectory)), Filter)
		End Function


		Public Sub SetInitialDirectory(ByVal value As String)
			_initialDirectory = value
		End Sub

		Public Sub SetFilter(ByVal value As String)
			_filter = value
		End Sub

		Public Sub SetTitle(ByVal value As String)
			_title = value
		End Sub

		Public Sub SetOwner(ByVal value As IWin32Window)
			_owner = value
		End Sub

		Public Sub SetFilterIndex(ByVal value As UInt32)
			_filterIndex = value
		End Sub

		Public Property InitialDirectory() As String
			Get
				Return _initialDirectory
			End Get
			Set(ByVal value As String)
				SetInitialDirectory(value)
			End Set
		End Property

		Public Property Filter() As String
			Get
				Return _filter
			End Get
			Set(ByVal value As String)
				SetFilter(value)
			End Set
		End Property

		Public Property Title() As String
			Get
				Return _title
			End Get
			Set(ByVal value As String)
				SetTitle(value)
			End Set
		End Property

		Public Property Owner() As IWin32Window
			Get
				Return _owner
			End Get
			Set(ByVal value As IWin32Window)
				SetOwner(value)
			End Set
		End Property

		Public Property FilterIndex() As UInt32
			Get
				Return _filterIndex
			End Get
			Set(ByVal value As UInt32)
				SetFilterIndex(value)
			End Set
		End Property

	End Class
End Namespace
