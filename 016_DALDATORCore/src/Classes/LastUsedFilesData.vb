' Keeps a most-recently-used list of file paths, newest first, capped at Maximum entries (20 by
' default). AddFileToLastUsedFiles moves or inserts a path at the top and trims the tail. Paths
' loaded through the constructor or SetLastUsedFiles are not trimmed until the next add.
Imports System.Diagnostics
Imports DALDATOR.Core.Structures

Namespace Classes
    <DebuggerNonUserCode()> _
    <DebuggerDisplay("{ToString}")> _
    Public Class LastUsedFilesData
        Private _lastUsedFiles As New LastUsedFileCollection
        Private _maximum As UInt32

        Public Sub New()
            Me.New(Nothing)
        End Sub

        Public Sub New(lastUsedFiles As String(), Optional maximum As UInt32 = 20)
            If lastUsedFiles Is Nothing Then lastUsedFiles = New String() {}
            _lastUsedFiles.AddRange(lastUsedFiles)
            _maximum = maximum
        End Sub

        Public Overrides Function ToString() As String
            Return $"Count={LastUsedFiles.Count}, Max={Maximum}"
        End Function

        ''' <summary>
        ''' Replaces the collection reference itself, so the given collection is used directly
        ''' rather than copied.
        ''' </summary>
        Public Sub SetLastUsedFiles(value As LastUsedFileCollection)
            _lastUsedFiles = value
        End Sub
        Public Sub SetMaximum(value As Integer)
            _maximum = value
        End Sub

        ''' <summary>
        ''' Add a file to LastUsedFiles
        ''' </summary>
        ''' <param name="fullFilename"></param>
        ''' <remarks></remarks>
        Public Sub AddFileToLastUsedFiles(fullFilename As String)
            ' Removing first keeps a path from appearing twice; the path then becomes entry 0.
            _lastUsedFiles.Remove(fullFilename)
            _lastUsedFiles.Insert(0, fullFilename)

            If _maximum >= 0 Then
                ' Each pass removes one entry at position Maximum or later, by value, until the
                ' count fits; with Maximum 2 and [c, a, b], b is dropped. With Maximum 0 the list
                ' ends empty, including the file just added.
                While _maximum < _lastUsedFiles.Count
                    Dim vCount As Integer = _lastUsedFiles.Count
                    For i As UInt32 = _maximum To _lastUsedFiles.Count - 1
                        _lastUsedFiles.Remove(_lastUsedFiles.Item(i))
                        ' Exits after the first removal that shortens the list, so the outer loop
                        ' re-reads Count before removing more.
                        If vCount <> _lastUsedFiles.Count Then Exit For
                    Next i
                End While
            End If
        End Sub
        ''' <summary>
        ''' Removes a file from LastUsedFiles
        ''' </summary>
        ''' <param name="fullFilename"></param>
        ''' <remarks></remarks>
        Public Sub RemoveFileFromLastUsedFiles(fullFilename As String)
            _lastUsedFiles.Remove(fullFilename)
        End Sub

        Public Property LastUsedFiles As LastUsedFileCollection
            Get
                Return _lastUsedFiles
            End Get
            Set(value As LastUsedFileCollection)
                SetLastUsedFiles(value)
            End Set
        End Property
        Public Property Maximum As UInt32
            Get
                Return _maximum
            End Get
            Set(value As UInt32)
                SetMaximum(value)
            End Set
        End Property

    End Class
End Namespace
