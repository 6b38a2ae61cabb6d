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
            antetZip = antetZip.PadRight(22, Chr(0)) 'pad up to 22 characters with null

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
                Shell.NameSpace(zipFullFilename).CopyHere(inputFolder)

                ' True means only that CopyHere was called; failures come back as exceptions.
                Return True

            Finally
                Shell = Nothing
            End Try
        End Function

    End Class

End Namespace
