' Writes a fixed 22-byte ASCII record, a short prefix padded with zero characters, to the given
' path, replacing any file already there.
Imports System.Text
Imports DALDATOR.Framework.Core.Enums

Namespace Classes

    Public Class Zipper

        Private Shared Sub CreateEmptyZipFile(zipFullFilename As String)
            Dim encoding As New ASCIIEncoding()
            Dim content = "PK" & Chr(5) & Chr(6)
            content = content.PadRight(22, Chr(0))
            My.Computer.FileSystem.WriteAllBytes(zipFullFilename, encoding.GetBytes(content), False)
        End Sub

    End Class

End Namespace
