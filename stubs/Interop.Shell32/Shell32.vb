' Stand-in for the Windows Shell COM interop (Interop.Shell32): the shell's view of a folder or a zip
' file as a Folder, as 016's Zipper and Unzipper use it (NameSpace, Items, Count, CopyHere), done with
' System.IO.Compression.
Namespace Shell32

    Public Interface Shell
        Function [NameSpace](ByVal vDir As Object) As Folder
    End Interface

    <Runtime.InteropServices.ProgId("Shell.Application")>
    Public Class ShellClass
        Implements Shell

        ''' <summary>
        ''' A folder or a zip file as a Folder; Nothing when the path is neither.
        ''' </summary>
        Public Function [NameSpace](ByVal vDir As Object) As Folder Implements Shell.NameSpace
            Dim path As String = CStr(vDir)
            If Directory.Exists(path) OrElse File.Exists(path) Then Return New Folder(path)
            Return Nothing
        End Function
    End Class

    Public Class Folder
        Private ReadOnly _path As String

        Friend Sub New(ByVal path As String)
            _path = path
        End Sub

        Private ReadOnly Property IsZip As Boolean
            Get
                Return File.Exists(_path)
            End Get
        End Property

        Public Function Items() As FolderItems
            Return New FolderItems(Me._path)
        End Function

        ''' <summary>
        ''' Copies a file, a folder, or the items of another Folder into this one; into a zip file
        ''' they are added as entries, out of a zip file they are extracted.
        ''' </summary>
        Public Sub CopyHere(ByVal vItem As Object, Optional ByVal vOptions As Object = Nothing)
            If TypeOf vItem Is FolderItems Then
                Dim source As String = DirectCast(vItem, FolderItems).Path
                If File.Exists(source) Then
                    Using zip = ZipFile.OpenRead(source)
                        For Each entry In zip.Entries
                            Dim target = IO.Path.Combine(_path, entry.FullName)
                            If String.IsNullOrEmpty(entry.Name) Then
                                Directory.CreateDirectory(target)
                            Else
                                Directory.CreateDirectory(IO.Path.GetDirectoryName(target))
                                entry.ExtractToFile(target, True)
                            End If
                        Next
                    End Using
                Else
                    For Each item In Directory.GetFileSystemEntries(source)
                        CopyHere(item)
                    Next
                End If
                Return
            End If
            Dim itemPath As String = CStr(vItem)
            If IsZip Then
                Using zip = ZipFile.Open(_path, ZipArchiveMode.Update)
                    If Directory.Exists(itemPath) Then
                        Dim root = IO.Path.GetFileName(itemPath.TrimEnd(IO.Path.DirectorySeparatorChar))
                        Dim entryName = Function(p As String) root & "/" & p.Substring(itemPath.TrimEnd(IO.Path.DirectorySeparatorChar).Length + 1).Replace(IO.Path.DirectorySeparatorChar, "/"c)
                        For Each f In Directory.GetFiles(itemPath, "*", SearchOption.AllDirectories)
                            zip.CreateEntryFromFile(f, entryName(f))
                        Next
                        ' Empty folders are kept as folder entries, as the shell keeps them.
                        For Each d In Directory.GetDirectories(itemPath, "*", SearchOption.AllDirectories)
                            If Directory.GetFileSystemEntries(d).Length = 0 Then
                                zip.CreateEntry(entryName(d) & "/")
                            End If
                        Next
                    Else
                        zip.CreateEntryFromFile(itemPath, IO.Path.GetFileName(itemPath))
                    End If
                End Using
            ElseIf Directory.Exists(itemPath) Then
                Dim target = IO.Path.Combine(_path, IO.Path.GetFileName(itemPath.TrimEnd(IO.Path.DirectorySeparatorChar)))
                Directory.CreateDirectory(target)
                For Each item In Directory.GetFileSystemEntries(itemPath)
                    Call New Folder(target).CopyHere(item)
                Next
            Else
                File.Copy(itemPath, IO.Path.Combine(_path, IO.Path.GetFileName(itemPath)), True)
            End If
        End Sub
    End Class

    Public Class FolderItems
        Friend ReadOnly Path As String

        Friend Sub New(ByVal path As String)
            Me.Path = path
        End Sub

        ''' <summary>
        ''' The items at the top of the folder or zip file.
        ''' </summary>
        Public ReadOnly Property Count As Integer
            Get
                If Directory.Exists(Path) Then Return Directory.GetFileSystemEntries(Path).Length
                Using zip = ZipFile.OpenRead(Path)
                    Return zip.Entries.Select(Function(e) e.FullName.Split("/"c)(0)).Distinct().Count()
                End Using
            End Get
        End Property
    End Class

End Namespace
