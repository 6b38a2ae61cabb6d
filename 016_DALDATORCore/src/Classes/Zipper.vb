Imports System.Text
Imports System.Windows.Forms

Namespace Classes

    Public Class Zipper

        ''' <summary>
        ''' Writes a zip holding only an end-of-central-directory record: the signature padded with
        ''' zeros to 22 bytes. The shell opens a zip as a folder only when the file is a valid
        ''' archive.
        ''' </summary>
        Private Shared Sub CreateEmptyZipFile(ByVal zipFullFilename As String)
            Dim ByteC As Byte()
            Dim AsCiiEnc As ASCIIEncoding

            AsCiiEnc = New ASCIIEncoding

            Dim antetZip As String = "PK" & Chr(5) & Chr(6)
            antetZip = antetZip.PadRight(22, ControlChars.NullChar) 'pad up to 22 characters with null

            ' Add bytes to file. 
            ByteC = AsCiiEnc.GetBytes(antetZip)

            ' False overwrites any file that already exists at that path.
            My.Computer.FileSystem.WriteAllBytes(zipFullFilename, ByteC, False)
        End Sub

        ''' <summary>
        ''' Zip a folder.
        ''' </summary>
        ''' <param name="inputFolder">The input folder.</param>
        ''' <param name="zipFullFilename">The output zip file full name.</param>
        ''' <returns>Returns true if the folder was zipped. False otherwise.</returns>
        ''' <remarks></remarks>
        Public Shared Function ZipFolder(ByVal inputFolder As String, ByVal zipFullFilename As String) As Boolean
            Dim Shell As Shell32.Shell = New Shell32.ShellClass

            Try
                ' The empty archive has to exist before NameSpace can open it as a target folder.
                CreateEmptyZipFile(zipFullFilename)
                Dim target As Shell32.Folder = Shell.NameSpace(zipFullFilename)
                target.CopyHere(inputFolder)

                ' CopyHere returns before the shell has finished writing the archive, so wait for it.
                ' Only a file or a folder with entries gets into the archive; for a missing input or
                ' an empty folder the shell writes nothing, so there is nothing to wait for.
                If IO.File.Exists(inputFolder) OrElse (IO.Directory.Exists(inputFolder) AndAlso IO.Directory.GetFileSystemEntries(inputFolder).Length > 0) Then
                    Do While target.Items().Count = 0 OrElse IsFileInUse(zipFullFilename)
                        Application.DoEvents()
                        Threading.Thread.Sleep(100)
                    Loop
                End If

                ' True means the shell has finished writing the archive.
                Return True

            Finally
                Shell = Nothing
            End Try
        End Function

        Private Shared Function IsFileInUse(ByVal path As String) As Boolean
            Try
                Using fs As IO.FileStream = IO.File.Open(path, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.None)
                End Using
                Return False
            Catch ex As IO.IOException
                Return True
            End Try
        End Function

    End Class

End Namespace
