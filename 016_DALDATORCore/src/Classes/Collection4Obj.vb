Namespace Classes
    ''' <summary>
    ''' Holder for four values in public fields. Dispose only sets them to Nothing and never
    ''' disposes the objects they refer to.
    ''' </summary>
    Public Class Collection4Obj : Implements IDisposable

#Region " Public Member "

        Public Object1 As Object

        Public Object2 As Object

        Public Object3 As Object

        Public Object4 As Object

#End Region

#Region " Ctor/Dtor "

        ''' <summary>
        ''' Leaves all four fields Nothing for callers that assign them afterwards.
        ''' </summary>
        Public Sub New()
        End Sub

        Public Sub New(ByVal vObject1 As Object, _
                       ByVal vObject2 As Object, _
                       ByVal vObject3 As Object, _
                       ByVal vObject4 As Object)
            Object1 = vObject1
            Object2 = vObject2
            Object3 = vObject3
            Object4 = vObject4
        End Sub

#End Region

#Region " Function/Sub "

        Public Sub Clear()
            Object1 = Nothing
            Object2 = Nothing
            Object3 = Nothing
            Object4 = Nothing
        End Sub

#End Region

#Region " Method Overriden "

        Private disposedValue As Boolean = False        ' Pour détecter les appels redondants

        ' OPTIONAL : ce code est ajouté pour implémenter de manière correcte le modèle Disposable.
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)

            If Not Me.disposedValue Then
                If disposing Then
                    Clear()
                End If

            End If
            ' Set regardless of disposing, so a second Dispose call is a no-op.
            Me.disposedValue = True
        End Sub

#Region " IDisposable Support "

        ' Ce code est ajouté par Visual Basic pour implémenter de manière correcte le modèle Disposable.
        Public Sub Dispose() Implements IDisposable.Dispose
            Me.Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region

#End Region

    End Class
End Namespace
