' Most-recently-used file list with an upper size limit. New entries go to position 0 and entries
' beyond Maximum are cut from the end; the limit is applied only when a file is added, not when
' the list or Maximum is replaced.
Imports DALDATOR.Framework.Core.Structures

Namespace Classes
	<System.Diagnostics.DebuggerNonUserCode()> _
	<System.Diagnostics.DebuggerDisplay("{ToString}")> _
		Public Class LastUsedFilesData

		Private _lastUsedFiles As New LastUsedFileCollection
		Private _maximum As UInt32

		Public Sub New()
			Me.New(Nothing, 20)
		End Sub

		Public Sub New(ByVal lastUsedFiles As String(), Optional ByVal maximum As UInt32 = 20)
			' A missing array becomes an empty one, so AddRange never receives Nothing.
			If lastUsedFiles Is Nothing Then ReDim Preserve lastUsedFiles(-1)
			_lastUsedFiles.AddRange(lastUsedFiles)
			_maximum = maximum
		End Sub

		Public Overrides Function ToString() As String
			Return String.Format("Count={0}, Max={1}", LastUsedFiles.Count, Maximum)
		End Function

		Public Sub SetLastUsedFiles(ByVal value As LastUsedFileCollection)
			_lastUsedFiles = value
		End Sub

		Public Sub SetMaximum(ByVal value As Int32)
			_maximum = CUInt(value)
		End Sub


		''' <summary>
		''' Removes an existing copy first so the path appears once, at the front. Example: Maximum
		''' 3 with [b, c, d] and adding a gives [a, b, c, d]; the loop removes the entry at index 3
		''' and restarts, leaving [a, b, c]. Maximum 0 leaves the list empty.
		''' </summary>
		Public Sub AddFileToLastUsedFiles(ByVal fullFilename As String)
			_lastUsedFiles.Remove(fullFilename)
			_lastUsedFiles.Insert(0, fullFilename)
			If _maximum < 0 Then Exit Sub
			Do While _maximum < _lastUsedFiles.Count
				Dim count As Int32 = _lastUsedFiles.Count
				For i As UInt32 = _maximum To CUInt(_lastUsedFiles.Count - 1)
					_lastUsedFiles.Remove(_lastUsedFiles(CType(i, Int32)))
					If count <> _lastUsedFiles.Count Then Continue Do
				Next
				Exit Do
			Loop
		End Sub

		Public Sub RemoveFileFromLastUsedFiles(ByVal fullFilename As String)
			_lastUsedFiles.Remove(fullFilename)
		End Sub


		Public Property LastUsedFiles() As LastUsedFileCollection
			Get
				Return _lastUsedFiles
			End Get
			Set(ByVal value As LastUsedFileCollection)
				SetLastUsedFiles(value)
			End Set
		End Property

		Public Property Maximum() As UInt32
			Get
				Return _maximum
			End Get
			Set(ByVal value As UInt32)
				' Values above Int32.MaxValue make CInt throw OverflowException before SetMaximum
				' runs.
				SetMaximum(CInt(value))
			End Set
		End Property
	End Class
End Namespace
