' Shared folder helpers: opening a folder in the shell, making a path end in a backslash, checking
' that a folder exists, and recursively summing file sizes or counting files.
Namespace Classes

    Public Class DirectoryEx

#Region " Properties "

#End Region

#Region " Methods "

#Region " (Public) Set Params "

        Public Shared Sub StartExplorerByDir(ByVal directory As String)
            If (Not System.IO.Directory.Exists(directory)) Then
                Throw New IO.DirectoryNotFoundException()
            Else
                ' A folder path passed to Process.Start is opened by the shell.
                Process.Start(directory)
            End If
        End Sub

        ''' <summary>
        ''' Null or empty input comes back unchanged; otherwise a trailing backslash is ensured, so
        ''' abc and abc\ both give abc\.
        ''' </summary>
        Public Shared Function CcDir(ByVal directory As String) As String
            ' check params
            If (String.IsNullOrEmpty(directory)) Then
                Return directory
            End If

            ' add trailing \
            If (Not directory.EndsWith("\")) Then
                Return directory & "\"
            Else
                Return directory
            End If

        End Function

#End Region


        Public Shared Sub CheckDir(directory As String)
            ' check params
            If Not System.IO.Directory.Exists(directory) Then
                Throw New System.IO.DirectoryNotFoundException(String.Format("{0} {1}", New System.IO.DirectoryNotFoundException().Message, directory))
            End If
        End Sub
        ''' <summary>
        ''' totalSize is ByRef and shared with the recursive calls, so every level adds into the
        ''' same total, and a non-zero start value is included in the result. A failure inside a
        ''' subfolder is swallowed and keeps what was summed before it, while a missing top folder
        ''' throws.
        ''' </summary>
        Public Shared Function GetDirSize(ByVal dir As String, Optional ByRef totalSize As Long = 0) As Long
            Dim di As IO.DirectoryInfo = Nothing
            di = New IO.DirectoryInfo(dir)

            For Each fi As IO.FileInfo In di.GetFiles()
                Try
                    totalSize += fi.Length
                Catch ex As Exception
                End Try
            Next fi

            For Each d As IO.DirectoryInfo In di.GetDirectories()
                Try
                    GetDirSize(d.FullName, totalSize)
                Catch e As Exception
                End Try
            Next d

            ' remove element
            di = Nothing

            Return totalSize
        End Function

        ''' <summary>
        ''' Same traversal and error handling as GetDirSize, adding one per file instead of its
        ''' length.
        ''' </summary>
        Public Shared Function GetFilesCount(ByVal dir As String, Optional ByRef totalCount As Long = 0) As Long
            Dim di As IO.DirectoryInfo = Nothing
            di = New IO.DirectoryInfo(dir)

            For Each fi As IO.FileInfo In di.GetFiles()
                Try
                    totalCount += 1
                Catch ex As Exception
                End Try
            Next fi

            For Each d As IO.DirectoryInfo In di.GetDirectories()
                Try
                    GetFilesCount(d.FullName, totalCount)
                Catch e As Exception
                End Try
            Next d

            ' remove element
            di = Nothing

            Return totalCount
        End Function

#End Region

    End Class

End Namespace
