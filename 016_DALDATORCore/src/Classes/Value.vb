Namespace Classes
''' <summary>
''' Represents a value that can be encoded and decoded
''' </summary>
Public Class Value
    Implements IDisposable

#Region "Variables"

    ''' <summary>
    ''' Both fields are set only in the constructor and cannot change afterwards.
    ''' </summary>
    Public ReadOnly Encoding As String
    Public ReadOnly Decoding As String

#End Region


#Region "CtrlCreate"

    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <param name="vEncoding">String used for Encoding</param>
    ''' <param name="vDecoding">String used for Decoding</param>
    Public Sub New(ByVal vEncoding As String, _
                  ByVal vDecoding As String)
        MyBase.New()

        ' Either string may be Nothing. ToString then shows it as the text Nothing.
        Decoding = vDecoding
        Encoding = vEncoding
    End Sub


#End Region


#Region "Overrides"

    ''' <summary>
    ''' Makes a string representation of this element
    ''' </summary>
    ''' <returns>String representation of this element</returns>
    Public Overrides Function ToString() As String
        ' For Nothing and "ab" this gives {Encoding=Nothing, Decoding=ab}.
        Return "{Encoding=" & IIf(Encoding Is Nothing, "Nothing", Encoding) & ", " & _
               "Decoding=" & IIf(Decoding Is Nothing, "Nothing", Decoding) & "}"
    End Function

#End Region

#Region "IDisposable Support"

    ' To detect redundant calls
    Private disposedValue As Boolean


    ''' <summary>
    ''' The class holds no resources. Dispose only records that it was called and may be called
    ''' repeatedly.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then

            End If
        End If
        Me.disposedValue = True
    End Sub
    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        ' This class has no finalizer, so SuppressFinalize only matters for a derived class that
        ' adds one.
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
End Namespace
