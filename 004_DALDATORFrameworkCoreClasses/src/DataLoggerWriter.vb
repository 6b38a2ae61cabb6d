' Writes a semicolon-separated text log that begins with a fixed-width header. WriteHeader writes
' a row-count line, then, for each group, a count line followed by that group's strings. Every
' header line is padded with trailing spaces to one common width. After writing, it goes back to
' the start and overwrites the first line with the real row count; this works because that line
' has the same width. WriteSample then adds one line of values per call. Open must run first,
' either directly or through the constructor. DataLoggerWriter_ keeps the same layout but opens
' the file through an explicit FileStream.
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Runtime.Serialization
Imports System.Collections.Generic
Imports DALDATOR.Framework.Core
Imports DALDATOR.Framework.Core.Structures
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.EventArgs

Public Class DataLoggerWriter
  Implements IDisposable

  ''' <summary>
  ''' Nothing means closed. IsOpen reads this field, and Close resets it, so Close can be called any
  ''' number of times.
  ''' </summary>
  Private _streamWriter As StreamWriter
  Private _line As String
  Private _isDisposed As Boolean

  Public Sub New()
  End Sub
  Public Sub New(ByVal fullFilename As String)
    Open(fullFilename)
  End Sub
  ''' <summary>
  ''' _isDisposed is set even when disposing is False. A later Dispose(True) then skips Close.
  ''' </summary>
  Protected Overridable Sub Dispose(ByVal disposing As Boolean)
    If Not _isDisposed Then
      If disposing Then
        Close()
      End If
    End If
    _isDisposed = True
  End Sub
  Public Sub Dispose() Implements IDisposable.Dispose
    Dispose(True)
    GC.SuppressFinalize(Me)
  End Sub

#Region "Open/Close"
  ''' <summary>
  ''' Opening again replaces _streamWriter without closing the earlier writer.
  ''' </summary>
  Public Sub Open(ByVal fullFilename As String)
    _streamWriter = New StreamWriter(fullFilename)
  End Sub
  Public Sub Close()
    If _streamWriter IsNot Nothing Then
      _streamWriter.Close()
      _streamWriter.Dispose()
      _streamWriter = Nothing
    End If
  End Sub
#End Region

#Region "Write"
  ''' <summary>
  ''' Each string becomes its own single-element group. For example, WriteHeader("x", "y") writes
  ''' five lines: count, "1", "x", "1", "y".
  ''' </summary>
  Public Sub WriteHeader(ByVal ParamArray param() As String)
    If Not IsOpen Then
      Throw New Exception("Writer closed")
    Else
      Dim data As List(Of String()) = New List(Of String())
      For n1 As Integer = 0 To param.Length - 1
        data.Add(New String() {CInt(0)})
        data(n1)(0) = param(n1)
      Next n1
      WriteHeader(data.ToArray)
    End If
  End Sub
  ''' <summary>
  ''' Throws before any output if the writer is closed. Groups with no strings are skipped
  ''' completely, so they add no count line.
  ''' </summary>
  Public Sub WriteHeader(ByVal ParamArray param()() As String)

    If Not IsOpen Then
      Throw New Exception("Writer closed")
    Else
      ' The width is 50, unless some string is longer than the current width; then it becomes that
      ' length plus 50. For example, a 60-character string gives a width of 110, and every header
      ' line is padded to 110 characters.
      Dim preSpaceCount As Integer = 50
      Dim charCountPerCol As Integer = preSpaceCount
      For Each strArray As String() In param
        For Each str As String In strArray
          If str IsNot Nothing AndAlso str.Length > charCountPerCol Then
            charCountPerCol = str.Length + preSpaceCount
          End If
        Next str
      Next strArray

      _streamWriter.Flush()
      ' A start position of 0 means nothing was written yet. In that case samples must follow the
      ' header. Otherwise the writer returns to where it was, and the header overwrites the start
      ' of the file.
      Dim startRow As Long = _streamWriter.BaseStream.Position
      _streamWriter.Flush()

      _streamWriter.BaseStream.Seek(0, SeekOrigin.Begin)
      _streamWriter.Flush()

      Dim totalRowsCount As Integer = 0
      ' Writes a placeholder count of 0, padded to full width, so the final count can later
      ' overwrite it in place.
      totalRowsCount += writeHeaderLine(addPreSpace(totalRowsCount, charCountPerCol))

      For n1 As Integer = 0 To param.Length - 1
        If param(n1).Length > 0 Then
          ' Each non-empty group is preceded by its string count. For groups {"A","B"}, {}, {"C"}
          ' the lines are: total, "2", "A", "B", "1", "C". The total is therefore 6, and it
          ' includes the count line itself.
          totalRowsCount += writeHeaderLine(addPreSpace((param(n1).Length), charCountPerCol))
          For n2 As Integer = 0 To param(n1).Length - 1
            totalRowsCount += writeHeaderLine(addPreSpace(param(n1)(n2), charCountPerCol))
          Next n2
        End If
      Next n1

      _streamWriter.Flush()
      If startRow = 0 Then startRow = _streamWriter.BaseStream.Position
      ' Rewrites the first line with the real total. Its padded width matches the placeholder, so
      ' the following lines are not shifted.
      _streamWriter.BaseStream.Seek(0, SeekOrigin.Begin)
      _streamWriter.WriteLine(addPreSpace(totalRowsCount, charCountPerCol))
      _streamWriter.Flush()
      ' Leaves the stream either after the header (fresh file) or at the earlier write position.
      ' This is where WriteSample continues.
      _streamWriter.BaseStream.Seek(startRow, SeekOrigin.Begin)
      _streamWriter.Flush()
    End If
  End Sub
  Private Function writeHeaderLine(ByVal s As String) As Integer
    _streamWriter.WriteLine(s)
    Return 1
  End Function
  ''' <summary>
  ''' Pads s on the right with spaces until it has exactly preSpaceCount characters. Nothing becomes
  ''' all spaces. Text longer than the width throws ArgumentOutOfRangeException. Integer arguments
  ''' are converted to their decimal text.
  ''' </summary>
  Private Function addPreSpace(ByVal s As String, ByVal preSpaceCount As Integer) As String
    If s Is Nothing Then s = ""
    If s.Length > preSpaceCount Then
      Throw New ArgumentOutOfRangeException
    Else
      While s.Length < preSpaceCount
        s += Space(1)
      End While
      addPreSpace = s
    End If
  End Function

  ''' <summary>
  ''' Joins the values with ";" and no trailing separator. For example, WriteSample(1, "a", 3)
  ''' writes "1;a;3". With no arguments, _line stays Nothing and an empty line is written.
  ''' </summary>
  Public Sub WriteSample(ByVal ParamArray param() As Object)
    _line = Nothing
    For n As Integer = 0 To param.Length - 1
      _line &= IIf(_line Is Nothing, "", ";") & param(n)
    Next n
    _streamWriter.WriteLine(_line)
  End Sub
#End Region

#Region "Properties"
  Public ReadOnly Property IsOpen() As Boolean
    Get
      Return _streamWriter IsNot Nothing
    End Get
  End Property
#End Region
End Class

''' <summary>
''' Same header and sample format as DataLoggerWriter; only Open differs.
''' </summary>
Public Class DataLoggerWriter_
  Implements IDisposable

  Private _streamWriter As StreamWriter
  Private _line As String
  Private _isDisposed As Boolean

  Public Sub New()
  End Sub
  Public Sub New(ByVal fullFilename As String)
    Open(fullFilename)
  End Sub
#Region "Private type"

#End Region
  Protected Overridable Sub Dispose(ByVal disposing As Boolean)
    If Not _isDisposed Then
      If disposing Then
        Close()
      End If
    End If
    _isDisposed = True
  End Sub
  Public Sub Dispose() Implements IDisposable.Dispose
    Dispose(True)
    GC.SuppressFinalize(Me)
  End Sub


#Region "Open/Close"
  Public Sub Open(ByVal fullFilename As String)

    ' FileMode.Create creates the file or truncates an existing one, so each Open starts from an
    ' empty file.
    Dim stream As Stream = New FileStream(fullFilename, FileMode.Create, FileAccess.Write)

    _streamWriter = New StreamWriter(stream)
    Dim formatter As IFormatter = New BinaryFormatter
    Dim e As FileSerializationEventArgs = New FileSerializationEventArgs(formatter, stream, fullFilename)
  End Sub
  Public Sub Close()
    If _streamWriter IsNot Nothing Then
      _streamWriter.Close()
      _streamWriter.Dispose()
      _streamWriter = Nothing
    End If
  End Sub
#End Region

#Region "Write"
  Public Sub WriteHeader(ByVal ParamArray param() As String)
    If Not IsOpen Then
      Throw New Exception("Writer closed")
    Else
      Dim data As List(Of String()) = New List(Of String())
      For n1 As Integer = 0 To param.Length - 1
        data.Add(New String() {CInt(0)})
        data(n1)(0) = param(n1)
      Next n1
      WriteHeader(data.ToArray)
    End If
  End Sub
  Public Sub WriteHeader(ByVal ParamArray param()() As String)

    If Not IsOpen Then
      Throw New Exception("Writer closed")
    Else
      Dim preSpaceCount As Integer = 50
      Dim charCountPerCol As Integer = preSpaceCount
      For Each strArray As String() In param
        For Each str As String In strArray
          If str IsNot Nothing AndAlso str.Length > charCountPerCol Then
            charCountPerCol = str.Length + preSpaceCount
          End If
        Next str
      Next strArray

      _streamWriter.Flush()
      Dim startRow As Long = _streamWriter.BaseStream.Position
      _streamWriter.Flush()

      _streamWriter.BaseStream.Seek(0, SeekOrigin.Begin)
      _streamWriter.Flush()

      Dim totalRowsCount As Integer = 0
      totalRowsCount += writeHeaderLine(addPreSpace(totalRowsCount, charCountPerCol))

      For n1 As Integer = 0 To param.Length - 1
        If param(n1).Length > 0 Then
          totalRowsCount += writeHeaderLine(addPreSpace((param(n1).Length), charCountPerCol))
          For n2 As Integer = 0 To param(n1).Length - 1
            totalRowsCount += writeHeaderLine(addPreSpace(param(n1)(n2), charCountPerCol))
          Next n2
        End If
      Next n1

      _streamWriter.Flush()
      If startRow = 0 Then startRow = _streamWriter.BaseStream.Position
      _streamWriter.BaseStream.Seek(0, SeekOrigin.Begin)
      _streamWriter.WriteLine(addPreSpace(totalRowsCount, charCountPerCol))
      _streamWriter.Flush()
      _streamWriter.BaseStream.Seek(startRow, SeekOrigin.Begin)
      _streamWriter.Flush()
    End If
  End Sub
  Private Function writeHeaderLine(ByVal s As String) As Integer
    _streamWriter.WriteLine(s)
    Return 1
  End Function
  Private Function addPreSpace(ByVal s As String, ByVal preSpaceCount As Integer) As String
    If s Is Nothing Then s = ""
    If s.Length > preSpaceCount Then
      Throw New ArgumentOutOfRangeException
    Else
      While s.Length < preSpaceCount
        s += Space(1)
      End While
      addPreSpace = s
    End If
  End Function

  Public Sub WriteSample(ByVal ParamArray param() As Object)
    _line = Nothing
    For n As Integer = 0 To param.Length - 1
      _line &= IIf(_line Is Nothing, "", ";") & param(n)
    Next n
    _streamWriter.WriteLine(_line)
  End Sub
#End Region

#Region "Properties"
  Public ReadOnly Property IsOpen() As Boolean
    Get
      Return _streamWriter IsNot Nothing
    End Get
  End Property
#End Region
End Class

Public Class SchmiedeReader_schmiede_txt_Extended
  Inherits SchmiedeReader

  Public Overrides ReadOnly Property FileExtention As String
    Get
      ' Puts ".schmiede" in front of whatever extension the base reader reports.
      Return ".schmiede" & MyBase.FileExtention
    End Get
  End Property

End Class
