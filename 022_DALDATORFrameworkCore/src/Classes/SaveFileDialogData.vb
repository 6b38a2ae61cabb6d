' Save-dialog settings: the shared FileDialogData values plus a default short file name, which
' FileData shows as status text while no path is set. All constructors end in the full-argument
' one.
Imports System.Windows.Forms

Namespace Classes
	<System.Diagnostics.DebuggerNonUserCode()> _
	<System.Diagnostics.DebuggerDisplay("{ToString}")> _
	Public Class SaveFileDialogData
		Inherits FileDialogData


		Private _defaultSaveShortFilename As String

		Private Const _constDefaultSaveShortFilename As String = "New File"

		Public Sub New()
			MyClass.New(New FileDialogData, _constDefaultSaveShortFilename)
		End Sub

		''' <summary>
		''' Copies the shared values from another dialog data object, such as the defaults of a
		''' fresh FileDialogData in the parameterless constructor.
		''' </summary>
		Public Sub New(ByVal dialogData As FileDialogData, Optional ByVal defaultSaveShortFilename As String = _constDefaultSaveShortFilename)
			MyClass.New(dialogData.InitialDirectory, dialogData.Filter, dialogData.FilterIndex, dialogData.Title, dialogData.Owner, defaultSaveShortFilename)
		End Sub

		Public Sub New(ByVal initialDirectory As String, Optional ByVal filter As String = _constFilter, Optional ByVal filterIndex As UInt32 = Nothing, Optional ByVal title As String = Nothing, Optional ByVal owner As IWin32Window = Nothing, Optional ByVal defaultSaveShortFilename As String = _constDefaultSaveShortFilename)
			MyBase.New(initialDirectory, filter, filterIndex, title, owner)
			' An empty or missing name falls back to New File here only; SetDefaultSaveFilename
			' and the property store any value, including an empty one.
			If String.IsNullOrEmpty(defaultSaveShortFilename) Then defaultSaveShortFilename = _constDefaultSaveShortFilename
			_defaultSaveShortFilename = defaultSaveShortFilename
		End Sub

		Public Sub SetDefaultSaveFilename(ByVal value As String)
			_defaultSaveShortFilename = value
		End Sub

		Public Property DefaultSaveShortFilename() As String
			Get
				Return _defaultSaveShortFilename
			End Get
			Set(ByVal value As String)
				_defaultSaveShortFilename = value
			End Set
		End Property

	End Class
End Namespace
