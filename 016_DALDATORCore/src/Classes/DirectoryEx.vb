Imports System.IO

Namespace Classes
    Public Class DirectoryEx

        ''' <summary>
        ''' Throws DirectoryNotFoundException with the default message when the folder is
        ''' missing. Process.Start with a folder path hands it to the shell to open.
        ''' </summary>
        Public Shared Sub StartExplorerByDir(directory As String)
            If Not System.IO.Directory.Exists(directory) Then Throw New DirectoryNotFoundException()

            System.Diagnostics.Process.Start(directory)
        End Sub


        ''' <summary>
        ''' Adds a trailing backslash so a file name can be appended directly. "C:\Data" becomes
        ''' "C:\Data\", a path that already ends in "\" is unchanged, and Nothing or empty is
        ''' returned as is.
        ''' </summary>
        Public Shared Function CcDir(directory As String) As String
            Dim vReturn As String
            If String.IsNullOrEmpty(directory) Then
                vReturn = directory
            ElseIf directory.EndsWith("\"c) Then
                vReturn = directory
            Else
                vReturn = directory + "\"c
            End If
            Return vReturn
        End Function


        ''' <summary>
        ''' Checks the dir, if not found throws an Exception <see cref="DirectoryNotFoundException"/>
        ''' </summary>
        ''' <param name="directory">The directory.</param>
        ''' <exception cref="DirectoryNotFoundException">If directory was not found.</exception>
        Public Shared Sub CheckDir(directory As String)
            If System.IO.Directory.Exists(directory) Then Exit Sub


            ' The message is the framework's default DirectoryNotFoundException text followed
            ' by the path.
            Throw New DirectoryNotFoundException(String.Format("{0} {1}", New DirectoryNotFoundException().Message, directory))
        End Sub


        ''' <summary>
        ''' Get the Number of total Filessize of a directory
        ''' </summary>
        ''' <param name="dir">Root directory to start</param>
        ''' <returns>count of total filesize.</returns>
        Public Shared Function GetDirSize(dir As String, Optional ByRef totalSize As Long = 0) As Long
            ' totalSize is ByRef, so the recursive calls add into one running total. A caller
            ' passing its own variable gets the size added onto that variable's existing
            ' value.
            Dim dirInfo As DirectoryInfo = Nothing
            dirInfo = New DirectoryInfo(dir)

            ' Errors from listing the root propagate to the caller. A subfolder that throws is
            ' skipped by the Try around its recursive call.
            For Each f In dirInfo.GetFiles()
                Try
                    totalSize += f.Length
                Catch ex As Exception

                End Try
            Next
            For Each d In dirInfo.GetDirectories()

                Try
                    ' Recursive call for each subdirectory.
                    GetDirSize(d.FullName, totalSize)
                Catch ex As Exception

                End Try
            Next
            dirInfo = Nothing

            Return totalSize
        End Function
        ''' <summary>
        ''' Get the Number of total FileCount of a directory
        ''' </summary>
        ''' <param name="dir">Root directory to start</param>
        ''' <returns>count of total files.</returns>
        Public Shared Function GetFilesCount(dir As String, Optional ByRef totalCount As Long = 0) As Long

            ' Same pattern as GetDirSize, counting files instead of bytes, with totalCount
            ' accumulated ByRef.
            Dim dirInfo As DirectoryInfo = Nothing
            dirInfo = New DirectoryInfo(dir)

            For Each f In dirInfo.GetFiles()
                Try
                    totalCount += 1
                Catch ex As Exception

                End Try
            Next
            For Each d In dirInfo.GetDirectories()

                Try
                    ' Recursive call for each subdirectory.
                    GetFilesCount(d.FullName, totalCount)
                Catch ex As Exception

                End Try
            Next
            dirInfo = Nothing

            Return totalCount
        End Function


    End Class


End Namespace
