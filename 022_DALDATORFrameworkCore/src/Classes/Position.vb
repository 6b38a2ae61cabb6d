Namespace Classes

    ''' <summary>
    ''' Immutable offset and length pair. Dispose only sets a flag and releases nothing.
    ''' </summary>
    Public Class Position

        Implements IDisposable
        Public ReadOnly Offset As Integer
        Public ReadOnly Length As Integer

        Sub New(ByVal vPosition As Integer, ByVal vLength As Integer)
            Offset = vPosition
            Me.Length = vLength
        End Sub

        Public Overrides Function ToString() As String
            ' Offset is labelled Position here, matching the constructor parameter name.
            Return "{Position=" & Offset & ", Length=" & Length & "}"
        End Function

#Region "IDisposable Support"
        Private disposedValue As Boolean ' Per rilevare chiamate ridondanti

        ' IDisposable
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                End If
            End If
            Me.disposedValue = True
        End Sub

        ' Questo codice è aggiunto da Visual Basic per implementare in modo corretto il modello Disposable.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Non modificare questo codice. Inserire il codice di pulitura in Dispose(ByVal disposing As Boolean).
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class

End Namespace
