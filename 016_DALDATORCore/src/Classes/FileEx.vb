' Shared file helpers that need no instance: forwarding zip calls to Zipper and Unzipper,
' shortening paths through the Windows shlwapi call, opening Explorer on a file, handling file
' names and extensions, checking access, formatting sizes, toggling the read-only attribute,
' comparing files byte by byte, turning an XML documentation file into a text listing, and copying
' a file to a temp folder. The class has no fields, so no state is kept between calls. The three
' protection methods share one private worker that is chosen by a command string. XmlToWord relies
' on getXmlItemContent to cut each tag's text out of the input.
#Region " Imports "

Imports System.IO

Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Helper
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.Zip

Imports System.Runtime.InteropServices
Imports System.Text

#End Region

Namespace Classes

    ''' <summary>
    ''' File class that can parse Files
    ''' </summary>
    ''' <remarks></remarks>
    Public Class FileEx

#Region " Properites "

#End Region

#Region " Methods "

#Region " (Public) Zip "

        ''' <summary>
        ''' Forwards to Unzipper unchanged; the returned array and any exception come from that
        ''' call.
        ''' </summary>
        Public Shared Function UnzipFile(zipFullFilename As String, outputFolder As String) As String()
            Return Unzipper.UnzipFile(zipFullFilename, outputFolder)
        End Function
        ''' <summary>
        ''' Forwards to Zipper, so the Boolean is whatever that call reports.
        ''' </summary>
        Public Shared Function ZipFolder(inputFolder As String, zipFullFilename As String) As Boolean
            Return Zipper.ZipFolder(inputFolder, zipFullFilename)
        End Function

#End Region

#Region " (Public) VB2008 migrated functions (IO) "

#Region " (Public Shared) Overwritten functions (IO) "
        ''' <summary>
        ''' Win32 path compaction from shlwapi: it writes into pszOut a form of pszPath of at most
        ''' cchMax characters, counting the terminating null, with path parts replaced by an
        ''' ellipsis, and returns False when it cannot.
        ''' </summary>
        <DllImport("shlwapi.dll", CharSet:=CharSet.Auto)>
        Private Shared Function PathCompactPathEx(ByVal pszOut As StringBuilder, ByVal pszPath As String, ByVal cchMax As Int32, ByVal reserved As Int32) As Boolean
        End Function

        ''' <summary>
        ''' Null or empty input is returned as is; otherwise the result comes from PathCompactPathEx
        ''' on the full name with vMaxCharacterLength as the limit, and falls back to the unchanged
        ''' full name when that call returns False.
        ''' </summary>
        Public Shared Function GetFilenameShortCut(ByVal vFullFileName As String, ByVal vMaxCharacterLength As Integer) As String
            ' check params
            If (String.IsNullOrEmpty(vFullFileName)) Then
                Return vFullFileName
            End If

            ' get fileinfo
            Dim fi As FileInfo = New FileInfo(vFullFileName)

            ' check if file is within current directory
            If (fi.DirectoryName = System.IO.Directory.GetCurrentDirectory()) Then
                GetFilenameShortCut = fi.Name
            Else
                GetFilenameShortCut = vFullFileName
            End If

            ' If converting to StringBuilder, initialize with at least max length
            Dim outString As StringBuilder = New StringBuilder(vMaxCharacterLength + vMaxCharacterLength + 2)
            If (PathCompactPathEx(outString, vFullFileName, vMaxCharacterLength, 0)) Then
                Return outString.ToString()
            Else
                ' could not shorten
                Return vFullFileName
            End If
        End Function

#End Region

#Region " (Public Shared) Overwritten functions (Process) "

        Public Shared Sub StartExplorerByFile(ByVal fullFilename As String)
            ' check if file exists
            If (Not File.Exists(fullFilename)) Then
                ' The message joins the framework's default file-not-found text with the path, so
                ' the caller sees which file was missing.
                Throw New IO.FileNotFoundException(New System.IO.FileNotFoundException().Message + " " + fullFilename)
            End If

            ' start explorer with selected file
            Dim startInfo As ProcessStartInfo = New ProcessStartInfo
            ' /e,/select, makes Explorer open the containing folder with this file highlighted;
            ' the path is appended as is, without surrounding quotes.
            startInfo.Arguments = String.Concat("/e,/select,", fullFilename)
            startInfo.FileName = "explorer.exe"
            Process.Start(startInfo)
        End Sub

#End Region

#End Region

#Region " (Public) Get Items "

        ''' <summary>
        ''' Extention to Vb.Command
        ''' </summary>
        ''' <remarks> Does the Same as Vb.Command but supports also filenames with spaces without quotes
        ''' Causes some trouble when file with quotes as parameter is used: "C:\Documents and settings\test.txt"
        ''' Solution: surrond with quotes
        ''' "C:\Documents and settings\test.bmp" -> Microsoft Bug -> vbCommand returns nothing
        '''  ""C:\Documents and settings\test.bmp"" -> Extend works fine</remarks>
        Public Shared Function GetVisualBasicCommand() As String
            ' Interaction.Command returns the whole argument text after the program name, not
            ' split into arguments.
            Dim cmdText As String = Interaction.Command()
            If Not String.IsNullOrEmpty(cmdText) Then
                ' At most one leading and one trailing quote are stripped, so "C:\a b\t.txt"
                ' becomes C:\a b\t.txt and a path with spaces arrives as one string; Mid from
                ' position 2 with length Length - 1 keeps everything after the first character.
                If cmdText.StartsWith("""") Then cmdText = Mid(cmdText, 2, cmdText.Length - 1)
                If cmdText.EndsWith("""") Then cmdText = Mid(cmdText, 1, cmdText.Length - 1)
            End If
            ' Null or empty command text is returned unchanged.
            Return cmdText
        End Function

        ''' <summary>
        ''' The name is built from Path.GetFileNameWithoutExtension, so any directory part is
        ''' dropped: a\b\c.txt with tif gives c.tif. newExtention is appended after a dot, so
        ''' passing .tif would give c..tif.
        ''' </summary>
        Public Shared Function ReplaceExtension(ByVal [file] As String, ByVal newExtention As String) As String
            ' check params
            If (String.IsNullOrEmpty([file])) Then
                Return [file]
            End If

            ' replace extension
            Dim withoutExtension = System.IO.Path.GetFileNameWithoutExtension([file])
            ' The dot is added only when the stem does not already end with one, so the stems c.
            ' and c both become c. before the extension.
            If (Not withoutExtension.EndsWith(".")) Then
                withoutExtension += "."
            End If

            ' return
            Return withoutExtension & newExtention
        End Function

        ''' <summary>
        ''' Maps a file name, path or file-dialog filter entry to a FileExtention value by comparing
        ''' the lowercased extension with each member's lowercased name; any other extension, or
        ''' none, yields Unknown.
        ''' </summary>
        Public Shared Function GetFileExtention(ByVal vFile As String) As DALDATOR.Core.Enums.FileExtention
            ' get file ext
            Dim file_ext As String = IO.Path.GetExtension(vFile)

            ' replace asteriks from searchfilter info
            If file_ext.StartsWith("*") Then file_ext = file_ext.Replace("*", String.Empty)
            ' Filter text such as Images (*.tir) gives .tir) from Path.GetExtension; removing the
            ' parentheses leaves .tir, which then matches TiR.
            If file_ext.Contains("(") OrElse file_ext.Contains(")") Then file_ext = file_ext.Replace("(", String.Empty).Replace(")", String.Empty)

            ' add dot if there is a extension
            If Not file_ext.StartsWith(".") Then file_ext = "." & file_ext


            ' check extension
            Select Case file_ext.ToLower
                ' Each case builds the dotted, lowercased member name, so matching ignores case:
                ' .AVI and .avi both give Avi.
                Case "." & Enums.FileExtention.Avi.ToString.ToLower : Return Enums.FileExtention.Avi
                Case "." & Enums.FileExtention.RoiProj.ToString.ToLower : Return Enums.FileExtention.RoiProj
                Case "." & Enums.FileExtention.TiD.ToString.ToLower : Return Enums.FileExtention.TiD
                Case "." & Enums.FileExtention.TiR.ToString.ToLower : Return Enums.FileExtention.TiR
                Case "." & Enums.FileExtention.Zip.ToString.ToLower : Return Enums.FileExtention.Zip
                Case "." & Enums.FileExtention.Exe.ToString.ToLower : Return Enums.FileExtention.Exe
                Case "." & Enums.FileExtention.i12.ToString.ToLower : Return Enums.FileExtention.i12
                Case "." & Enums.FileExtention.i14.ToString.ToLower : Return Enums.FileExtention.i14
                Case Else : Return Enums.FileExtention.Unknown
            End Select
        End Function

        ''' <summary>
        ''' Gets a free name for a new file
        ''' </summary>
        ''' <param name="vDir"></param>
        ''' <param name="extention"></param>
        ''' <param name="vFileNameStartValue"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function GetFileNameAsName(ByVal vDir As String,
                                                 ByVal extention As String,
                                                 Optional ByVal vFileNameStartValue As String = "File"
                                                 ) As String
            ' check params
            If (Not System.IO.Directory.Exists(vDir)) Then Throw New DirectoryNotFoundException()
            ' A trailing backslash and a leading dot are added when missing, so the probe path
            ' below is plain concatenation.
            If (Not vDir.EndsWith("\")) Then vDir = vDir & "\"
            ' Names are tried as vFileNameStartValue, then that value with 1, 2 and so on appended
            ' (File, File1, File2 for the default). The first one whose file with this extension
            ' does not exist is returned without directory or extension. More than a million taken
            ' names raise OverflowException.
            If (Not extention.StartsWith(".")) Then extention = "." & extention

            ' init filename
            Dim file As String = vFileNameStartValue

            ' init increment
            Dim inc As Integer = 0

            ' check loop until there is a free file name
            Do While (System.IO.File.Exists(vDir & file & extention) = True)
                ' increment file name
                inc += 1

                ' endless loop check
                If (inc > 1000000) Then Throw New OverflowException()

                ' try again with increment number
                file = vFileNameStartValue & inc
            Loop

            ' return
            Return file
        End Function

        ''' <summary>
        ''' returns the path with merged file
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function AppendFileToDirectory(ByVal vDir As String,
                                                     ByVal vFilename As String
                                                     ) As String
            ' CcDir adds a backslash only when vDir lacks one, so dir and dir\ both give dir\name;
            ' for an empty or null vDir CcDir returns it unchanged and the result is just
            ' vFilename.
            Return DirectoryEx.CcDir(vDir) & vFilename

        End Function

        ''' <summary>
        ''' Uses the local clock: four-digit year, two-digit month and day, an underscore, then
        ''' two-digit hour (0 to 23), minute and second. Names therefore sort in time order, and two
        ''' calls within the same second give the same text.
        ''' </summary>
        Public Shared Function GetFileNameAsDate() As String
            Dim current As DateTime = DateTime.Now
            Return String.Format("{0}{1}{2}_{3}{4}{5}", _
                                                        current.Year.ToString("0000"), _
                                                        current.Month.ToString("00"), _
                                                        current.Day.ToString("00"), _
                                                        current.Hour.ToString("00"), _
                                                        current.Minute.ToString("00"), _
                                                        current.Second.ToString("00")
                                                        )
        End Function

#End Region

#Region " (Public) Checks "

        ''' <summary>
        ''' Throws when the file cannot be used in the given mode and returns silently otherwise;
        ''' ReadWrite is refused outright rather than tested.
        ''' </summary>
        Public Shared Sub CheckFile(ByVal vFullFilename As String, ByVal vAccessMode As IO.FileAccess)
            ' check params
            If String.IsNullOrEmpty(vFullFilename) Then
                Throw New ExNullParamException("FullFilename")
            End If

            ' check params
            Select Case vAccessMode
                Case IO.FileAccess.ReadWrite
                    Throw New ExParamNotSupportedException(IO.FileAccess.ReadWrite.ToString)

                Case IO.FileAccess.Read
                    ' check if file exists
                    If Not IO.File.Exists(vFullFilename) Then
                        Throw New FileNotFoundException(New System.IO.FileNotFoundException().Message + " " + vFullFilename)
                    End If

                    ' check file size
                    If FileLen(vFullFilename) = 0 Then
                        ' FileLen counts bytes, so an existing file of zero length fails here
                        ' before any open is tried.
                        Throw New ExFileEmptyException()
                    End If

                    ' try open file with read access
                    Using sReader As IO.StreamReader = New StreamReader(vFullFilename)
                        ' Opening the reader is the real test: a lock or a missing permission
                        ' throws from the constructor, and the stream is closed at once without
                        ' reading.
                        sReader.Close()
                    End Using

                Case IO.FileAccess.Write
                    ' remember if file exists
                    Dim fileExists As Boolean = System.IO.File.Exists(vFullFilename)

                    ' try open file with write access
                    Using sWriter As IO.StreamWriter = New StreamWriter(vFullFilename, True)
                        ' The writer opened in append mode, which creates a missing file and keeps
                        ' an existing file's content. Closing comes before the delete because an
                        ' open handle would block it; a file that did not exist before is then
                        ' removed, so the check leaves nothing behind.
                        sWriter.Close()

                        ' remove if file was created
                        If Not fileExists Then IO.File.Delete(vFullFilename)
                    End Using

                ' Any other value, reachable only through a cast, passes without a check.
                Case Else
                    ' nothing to do
            End Select
        End Sub

#End Region

#Region " (Public) File Size "

        ''' <summary>
        ''' A missing file is reported as 0 Bytes instead of throwing; the text comes from the Long
        ''' overload.
        ''' </summary>
        Public Shared Function GetFileSize(ByVal vFullFilename As String) As String
            ' get fileinfo
            Dim fi As IO.FileInfo = New IO.FileInfo(vFullFilename)

            ' get size
            Dim size As Long
            If (Not fi.Exists) Then
                size = 0
            Else
                size = fi.Length
            End If

            ' return formatted size
            Return GetFileSize(size)
        End Function

        Public Shared Function GetFileSize(ByVal vSize As Long) As String
            ' Ranges are powers of 1024: 1023 gives 1023 Bytes, 1536 gives 1.50 KB and 3 * 1048576
            ' gives 3.00 MB, while negative sizes reach the Case Else text. Format follows the
            ' current culture, so the decimal separator may be a comma.
            Select Case vSize
                Case 0 To 1023
                    Return CStr(vSize) & " Bytes"
                Case 1024 To 1048575
                    Return Format(vSize / 1024, "###0.00") & " KB"
                Case 1048576 To 1073741823
                    Return Format(vSize / 1048576, "###0.00") & " MB"
                Case Is > 1073741823
                    Return Format(vSize / 1073741824, "###0.00") & " GB"
                Case Else
                    Return "-1 Bytes"
            End Select
        End Function

#End Region

#Region " (Public) File Protection "

        ''' <summary>
        ''' Sets the read-only attribute and returns True once the file is read-only; an empty name
        ''' or a missing file returns False.
        ''' </summary>
        Public Shared Function AddFileProtection(ByVal [file] As String) As Boolean
            Return EditFileProtection([file], "ADDcmd")
        End Function

        ''' <summary>
        ''' Clears the read-only attribute, with the same return rule as AddFileProtection.
        ''' </summary>
        Public Shared Function RemoveFileProtection(ByVal [file] As String) As Boolean
            Return EditFileProtection([file], "REMOVEcmd")
        End Function

        ''' <summary>
        ''' Reports the current read-only state; an empty name or a missing file counts as not
        ''' protected.
        ''' </summary>
        Public Shared Function IsFileProtected(ByVal [file] As String) As Boolean
            Return EditFileProtection([file], "IsFileProtected")
        End Function

        ''' <summary>
        ''' cmd selects the action; any text other than the two edit commands behaves like
        ''' IsFileProtected and returns the current state.
        ''' </summary>
        Private Shared Function EditFileProtection(ByVal [file] As String, ByVal cmd As String) As Boolean
            ' check params
            If (String.IsNullOrEmpty([file])) Then
                Return False
            ElseIf (Not IO.File.Exists([file])) Then
                Return False
            Else
                ' get fileinfo
                Dim fi As IO.FileInfo = New IO.FileInfo([file])

                ' get current protection
                Dim result As Boolean = (fi.Attributes And IO.FileAttributes.ReadOnly) <> 0

                ' execute command
                Select Case cmd
                    Case "ADDcmd"
                        ' The attribute is written only when it changes, and other attributes such
                        ' as Hidden keep their values.
                        If Not result Then fi.Attributes = fi.Attributes Or IO.FileAttributes.ReadOnly
                        result = True
                    Case "REMOVEcmd"
                        ' Xor runs only when the bit is set, so here it always clears it; without
                        ' the check it would set the bit on an unprotected file.
                        If result Then fi.Attributes = fi.Attributes Xor IO.FileAttributes.ReadOnly
                        result = True
                    Case "IsFileProtected"
                        ' protection state is the result
                End Select

                ' remove element
                fi = Nothing

                ' return
                Return result
            End If
        End Function

#End Region

#Region " (Public) Compare "

        ''' <summary>
        ''' Equal path strings return True without opening anything; otherwise both files must
        ''' exist, have the same length and match byte for byte.
        ''' </summary>
        Public Shared Function Compare(ByVal file1 As String, ByVal file2 As String) As Boolean
            ' return true if filenames are the same
            If (file1 = file2) Then Return True

            ' check if files exist
            If (Not System.IO.File.Exists(file1) OrElse Not System.IO.File.Exists(file2)) Then Return False

            ' init
            Dim file1byte As Integer, file2byte As Integer
            ' Both streams use FileMode.Open, so each file must already exist; the Using blocks
            ' release the handles on every exit, including the early Return.
            Using fs1 As FileStream = New FileStream(file1, FileMode.Open)
            Using fs2 As FileStream = New FileStream(file2, FileMode.Open)

            ' check filesize
            If (Not fs1.Length = fs2.Length) Then
                fs1.Close()
                fs2.Close()
                ' Different lengths end the comparison without reading a byte.
                Return False
            End If

            ' compare
            Do
                file1byte = fs1.ReadByte()
                file2byte = fs2.ReadByte()
                ' Reading continues while the bytes match and the stream is not at its end, where
                ' ReadByte gives -1. Equal lengths make both streams end together, so a full match
                ' leaves -1 in both values and their difference is 0, while a mismatch leaves two
                ' different values.
                If Not ((file1byte = file2byte) And Not (file1byte = -1)) Then Exit Do
            Loop

            ' cleanup
            fs1.Close()
            fs2.Close()
            End Using
            End Using

            ' return
            Return ((file1byte - file2byte) = 0)
        End Function

        ''' <summary>
        ''' Turns an XML documentation file (assembly name, member, summary and param tags) into a
        ''' text listing. It writes a ==&gt; header with the assembly name, then for each member its
        ''' name, its summary after a Beschreibung label and one numbered line per parameter,
        ''' followed by two blank lines. Returns True once written; read and write failures
        ''' propagate to the caller.
        ''' </summary>
        Public Shared Function XmlToWord(ByVal xmlFullfilename As String, ByVal wordFullfilename As String) As Boolean
            ' read xml
            Dim xml As String
            Using readXl As StreamReader = New StreamReader(xmlFullfilename)
                xml = readXl.ReadToEnd()
            End Using

            ' split at seperator
            Dim parts = xml.Split(New String() {"</assembly>"}, StringSplitOptions.None)
            If parts.Length = 0 Then
                Throw New Exception("xml is empty")
            End If
            ' Splitting on </assembly> leaves the assembly header in parts(0) and the members in
            ' parts(1); without that tag there is only one part and the method throws.
            If parts.Length = 1 Then
                Throw New Exception("xml contains no header or no members")
            End If

            ' init newline constant
            Dim sNL As String = Microsoft.VisualBasic.vbCrLf & vbLf

            ' add header
            Dim name = getXmlItemContent(parts(0), "<name>", "</name>")

            ' write xml to file
            Using sWriter As IO.StreamWriter = New StreamWriter(wordFullfilename)
                ' write header name
                sWriter.WriteLine("==>" + name)

                ' parse parts
                parts = parts(1).Split(New String() {"<member"}, StringSplitOptions.None)

                ' create result list
                Dim res As List(Of xmlItem) = New List(Of xmlItem)

                ' parts now holds the text between successive <member occurrences. Only pieces
                ' with a name=" attribute are members, which skips the leading text and the piece
                ' left over from the <members> wrapper.
                For i As Integer = 0 To parts.Length - 1
                    If parts(i) IsNot Nothing AndAlso parts(i).Contains("name=""") Then
                        ' add <member
                        parts(i) = "<member" + parts(i)

                        ' remove newlines
                        parts(i) = parts(i).Replace(Microsoft.VisualBasic.vbCrLf, Nothing).Replace(vbLf, Nothing).Replace(vbTab, Nothing)

                        ' create comment item
                        Dim item As xmlItem

                        ' name
                        item.Name = getXmlItemContent(parts(i), "<member name=""", """>")

                        ' comment
                        item.Comment = getXmlItemContent(parts(i), "<summary>", "</summary>")

                        ' remarks
                        item.Remarks = getXmlItemContent(parts(i), "<remarks>", "</remarks>")

                        ' create list
                        item.Parameters = New List(Of xmlParamInfo)

                        ' Parameters are cut out between this tag pair; the text between them has
                        ' the form name">comment and is split on "> below.
                        Dim tag_begin As String = "<param name="""
                        Dim tag_end As String = "</param>"

                        ' write to file
                        sWriter.WriteLine("==>" + item.Name)
                        ' The summary line is written before the parameters are parsed, so each
                        ' block reads name, summary, then the numbered parameters.
                        sWriter.WriteLine("    - Beschreibung: " + item.Comment)

                        ' create parameter item
                        Dim ipara As New xmlParamInfo

                        ' parse
                        Dim paras As String = parts(i)
                        ' paras is a working copy. Each parameter found is removed from it so the
                        ' next search finds the following one, and the loop ends once no <param
                        ' name=" and </param> pair is left.
                        Dim paraCount As Integer = 0
                        Do
                            ' get attribute-data
                            Dim att As String = Nothing
                            Try
                                ' getXmlItemContent uses the first start and the first end marker
                                ' in paras and returns Nothing when either is missing, which ends
                                ' the loop.
                                att = getXmlItemContent(paras, tag_begin, tag_end)
                            Catch ex As Exception
                                Stop
                            End Try

                            ' check result
                            If String.IsNullOrEmpty(att) Then Exit Do

                            ' increment param count
                            paraCount = paraCount + 1

                            ' init param item
                            ipara = New xmlParamInfo

                            ' split attribute-data: "var">comment 1"
                            Dim paraParts As String() = att.Split(New String() {""">"}, StringSplitOptions.None)

                            ' create attribute
                            If paraParts.Length > 0 Then ipara.Name = paraParts(0)
                            ' A parameter text without "> gets only a name, and the listing then
                            ' shows <no info available>.
                            If paraParts.Length > 1 Then ipara.Comment = paraParts(1)

                            ' write to file
                            sWriter.WriteLine("    - " + CStr(paraCount) + " input: " + ipara.Name + " # " & IIf(String.IsNullOrEmpty(ipara.Comment), "<no info available>", ipara.Comment))

                            ' add parameter
                            item.Parameters.Add(ipara)

                            ' remove param
                            Try
                                ' Removes the exact tag-plus-content text just read; this removal
                                ' is what moves the search on to the next parameter.
                                paras = paras.Replace(String.Format("{0}{1}{2}", tag_begin, att, tag_end), Nothing)
                            Catch ex As Exception
                                Stop
                            End Try

                        Loop

                        ' add item to resultlist
                        res.Add(item)

                        ' add newline
                        sWriter.WriteLine("")
                        sWriter.WriteLine("")
                    End If
                Next
            End Using

            ' return true on success
            Return True
        End Function
        ''' <summary>
        ''' Returns the trimmed text between the first occurrence of start and the first occurrence
        ''' of end, or Nothing when either is missing. CRLF and LF are removed from the data first,
        ''' so the result holds no line breaks.
        ''' </summary>
        Private Shared Function getXmlItemContent(data As String, start As String, [end] As String) As String
            ' remove newlines
            data = data.Replace(Microsoft.VisualBasic.vbCrLf, Nothing).Replace(vbLf, Nothing)

            ' get startindex
            Dim startIdx As Integer = data.IndexOf(start)

            ' get endindex
            Dim endIdx As Integer = data.IndexOf([end])

            ' get <name>
            If startIdx = -1 OrElse endIdx = -1 Then
                Return Nothing
            End If

            ' clip
            Dim res As String = Mid(data, startIdx + 1, endIdx - startIdx)
            ' Replace removes every copy of the markers in the clipped text, not only the leading
            ' one.
            res = res.Replace(start, String.Empty)
            res = res.Replace([end], String.Empty)
            res = Trim(res)

            ' return
            Return res
        End Function
        ''' <summary>
        ''' Writes the text, a separator line, then each character preceded by a label for carriage
        ''' return, tab, backspace or line feed, so hidden separators in the input show on the
        ''' console.
        ''' </summary>
        Private Shared Sub testSep(data As String)
            ' write input
            Console.WriteLine(data)
            Console.WriteLine("################")

            ' print all char codes
            For i As Integer = 0 To data.Length - 1
                Select Case data.Chars(i)
                    Case ControlChars.Cr : Console.Write("vbNewLine")
                    Case ControlChars.Tab : Stop : Console.Write("vbTab")
                    Case ControlChars.Back : Console.Write("vbBack")
                    Case ControlChars.Lf : Console.Write("vbLf")
                End Select
                Console.Write(data.Chars(i))
            Next
        End Sub

#End Region

#Region " (Public) Set Params "

        ''' <summary>
        ''' Copies the file into the folder named by Helper.Constants.TempFilesDirecotry, creating
        ''' it if needed, under its own file name, and returns the new path; a missing source throws
        ''' FileNotFoundException. An earlier copy with that name is deleted first, so sources with
        ''' the same file name from different folders replace each other. AllDialogs shows progress
        ''' and error dialogs to the user during the copy.
        ''' </summary>
        Public Shared Function CopyToTempFile(ByVal sourceFile As String) As String
            ' check param
            If (Not IO.File.Exists(sourceFile)) Then Throw New FileNotFoundException()

            ' get temp directory
            Dim tempDir As String = Helper.Constants.TempFilesDirecotry

            ' create temp directory
            If (Not IO.Directory.Exists(tempDir)) Then IO.Directory.CreateDirectory(tempDir)

            ' get temp file name
            Dim tempFile As String = DirectoryEx.CcDir(tempDir) + IO.Path.GetFileName(sourceFile)

            ' remove old temp file
            If (IO.File.Exists(tempFile)) Then IO.File.Delete(tempFile)

            ' copy file to temp
            My.Computer.FileSystem.CopyFile(sourceFile, tempFile, FileIO.UIOption.AllDialogs)

            ' return temp file
            Return tempFile

        End Function

#End Region

#End Region

    End Class

End Namespace
