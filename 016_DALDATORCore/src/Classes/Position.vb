' Immutable record of a start offset and a length, with a readable text form; its disposal pattern
' releases nothing and only marks the instance as disposed.
Imports DALDATOR.Core.INTERFACEs

Namespace Classes

Public Class Position : Implements IDisposable
    Public ReadOnly Start As Integer
    Public ReadOnly Length As Integer

    Public Sub New(ByVal vPosition As Integer, ByVal vLength As Integer)
        Start = vPosition
        Length = vLength
    End Sub

    Public Overrides Function ToString() As String
        ' For Start 5 and Length 3 this gives {Position=5, Length=3}.
        ToString = "{Position=" & CStr(Start) & ", Length=" & CStr(Length) & "}"
    End Function

    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
            End If
        End If
        ' Set on every call, so repeated Dispose calls change nothing further.
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
End Namespace
