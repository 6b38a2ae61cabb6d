Imports System.Windows.Forms

Namespace Classes

    Public Class Unzipper

        ''' <summary>
        ''' Unzip a file to a specified folder.
        ''' </summary>
        ''' <param name="zipFullFilename">The zip file full name to unzip.</param>
        ''' <param name="outputFolder">The output folder.</param>
        ''' <returns>Returns some string array representing the unzipped files.</returns>
        ''' <remarks></remarks>
        Public Shared Function UnzipFile(ByVal zipFullFilename As String, ByVal outputFolder As String) As String()
            ' Late-bound to the Windows Shell, which opens a zip file as a folder.
            Dim shellObject = CreateObject("Shell.Application")

            If shellObject Is Nothing Then Throw New Exception("shellObject cannot be created from CreateObject(""""Shell.Application"""")")

            Try
                If Not IO.Directory.Exists(outputFolder) Then IO.Directory.CreateDirectory(outputFolder)

                ' The output folder is checked again so that a folder that could not be created
                ' returns an empty array.
                If Not IO.Directory.Exists(outputFolder) Then Return {}

                Dim folder As Shell32.Folder = shellObject.NameSpace(outputFolder)
                ' NameSpace returns Nothing for a path the shell cannot open, and then nothing is
                ' copied.
                If folder IsNot Nothing Then folder.CopyHere(shellObject.NameSpace(zipFullFilename).Items)

                ' Only top-level files are listed; subfolders that were unzipped are not included.
                Dim returnValue = IO.Directory.GetFiles(outputFolder)

                If returnValue Is Nothing Then Array.Resize(returnValue, 0)
                Return returnValue

            Finally
                shellObject = Nothing
            End Try

        End Function

    End Class

End Namespace
