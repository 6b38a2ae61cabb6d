' Reads a data logger text file line by line: a header made of counted blocks, followed by one
' sample line per channel per sample with ';' separated fields. The header can be read again at
' any time, because ReadHeader rewinds the stream and then restores the line position it found.
' ReadSample simply returns the next line, so callers must read the header first and then the
' samples in file order.
Imports System.IO

Public Class DataLoggerReader
    Implements IDisposable
    Private _streamReader As StreamReader
    Private _isDisposed As Boolean
    ''' <summary>
    ''' Counts lines read during the current ReadHeader call, including the line holding the block
    ''' count.
    ''' </summary>
    Private _headerLinecounter As Integer
    ''' <summary>
    ''' Lines consumed since the stream start, used to restore the position after a header read.
    ''' </summary>
    Private _lineCounter As Integer

    Public Sub New()
    End Sub

    Public Sub New(fullFilename As String)
        Me.Open(fullFilename)
    End Sub

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me._isDisposed Then
            If disposing Then
                Me.Close()
            End If
        End If
        Me._isDisposed = True
    End Sub

#Region "IDisposable Support"
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

    Public Sub Open(fullFilename As String)
        Me._streamReader = New StreamReader(fullFilename)
        Me._lineCounter = 0
    End Sub
    Public Sub Close()
        If Me._streamReader IsNot Nothing Then
            Me._streamReader.Close()
            Me._streamReader.Dispose()
            Me._streamReader = Nothing
        End If
    End Sub

    Public Function ReadHeader() As String()()
        If Not Me.IsOpen Then Throw New Exception("Reader closed")

        Dim currentLinePosition As Integer = Me._lineCounter

        ' Rewinding the base stream needs DiscardBufferedData, or lines already buffered by the
        ' StreamReader would still be returned.
        Me._streamReader.BaseStream.Seek(0, SeekOrigin.Begin)
        Me._streamReader.DiscardBufferedData()
        Me._lineCounter = 0
        Me._headerLinecounter = 0
        ' The first header line gives the number of blocks; each block is a line with its entry
        ' count followed by that many entry lines.
        Dim headerLineCount As Integer = CInt(readHeaderLine())

        Dim headerLineArrayList As New List(Of String())
        Dim headerLineList As New List(Of String)
        For stepIndex As Integer = 0 To headerLineCount - 1
            Dim sampleCount As Integer = CInt(readHeaderLine())
            headerLineList.Clear()
            For index As Integer = 0 To sampleCount - 1
                headerLineList.Add(readHeaderLine)
            Next
            headerLineArrayList.Add(headerLineList.ToArray)
            If Me._headerLinecounter = headerLineCount Then Exit For
        Next

        ' When lines had already been read, the stream is rewound and read forward to the same
        ' line count; after a fresh open it stays right after the header, where the first sample
        ' line begins.
        If currentLinePosition <> 0 Then
            Me._streamReader.BaseStream.Seek(0, SeekOrigin.Begin)
            Me._streamReader.DiscardBufferedData()
            Me._lineCounter = 0
            While Me._lineCounter < currentLinePosition AndAlso Me._streamReader.ReadLine() IsNot Nothing
                Me._lineCounter += 1
            End While
        End If

        Return headerLineArrayList.ToArray
    End Function

    Private Function readHeaderLine() As String
        Me._headerLinecounter += 1
        Return readLine()
    End Function

    Private Function readLine() As String
        Me._lineCounter += 1
        ' Header lines are trimmed; the sample lines returned by ReadSample are not.
        Return Trim(Me._streamReader.ReadLine())
    End Function

    ''' <summary>
    ''' Returns the next line split at ';'; sampleNr and channelNr are not used to find it.
    ''' </summary>
    Public Function ReadSample(sampleNr As Integer, channelNr As Integer) As String()
        If Not Me.IsOpen Then Throw New Exception("Reader closed")

        'readLine
        Dim lineString As String = Me._streamReader.ReadLine()
        Me._lineCounter += 1

        ' Reading past the last line throws.
        If lineString Is Nothing Then
            Throw New Exception("Error programming: SampleCount has been wrong written by DataLoggerWriter")
        End If

        Dim sampleStringArray As String() = lineString.Split(";"c)
        Return sampleStringArray
    End Function

    Public ReadOnly Property IsOpen As Boolean
        Get
            Return Me._streamReader IsNot Nothing
        End Get
    End Property
End Class
