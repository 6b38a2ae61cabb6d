' Holds four untyped object references in public fields, set by the four-argument constructor or
' directly. Clear and Dispose only set the fields to Nothing; the held objects themselves are
' never disposed.
Namespace Classes

Public Class Collection4Obj
    Implements IDisposable

    Public Object1 As Object
    Public Object2 As Object
    Public Object3 As Object
    Public Object4 As Object


    Public Sub New()

    End Sub

    Public Sub New(vObject1 As Object, vObject2 As Object, vObject3 As Object, vObject4 As Object)
        Object1 = vObject1
        Object2 = vObject2
        Object3 = vObject3
        Object4 = vObject4
    End Sub

    Public Sub Clear()
        Object1 = Nothing
        Object2 = Nothing
        Object3 = Nothing
        Object4 = Nothing
    End Sub

#Region "IDisposable Support"
    Private disposedValue As Boolean

    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            ' Clear runs only on the first Dispose(True) call. disposedValue is set in every case,
            ' so any later call does nothing.
            If disposing Then
                Clear()
            End If

        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Dieser Code wird von Visual Basic hinzugefügt, um das Dispose-Muster richtig zu implementieren.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class

End Namespace
