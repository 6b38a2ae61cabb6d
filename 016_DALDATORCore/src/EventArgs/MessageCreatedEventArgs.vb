Namespace EventArgs

    ''' <summary>
    ''' Carries a message and the object that produced it. Dispose only drops both references, so
    ''' the properties return Nothing afterwards.
    ''' </summary>
    Public Class MessageCreatedEventArgs
        Implements IDisposable

        Private _vSource As Object
        Private _vMsg As String
#Region "IDisposable Support"
        Private disposedValue As Boolean ' Pour détecter les appels redondants
#End Region

        Public Sub New()
            _vSource = Nothing
            _vMsg = Nothing
        End Sub

        Public Sub New(ByRef vSource As Object, vMsg As String)
            _vSource = vSource
            _vMsg = vMsg
        End Sub

        ''' <summary>
        ''' Returns the source object given to the constructor. It is Nothing from the parameterless
        ''' constructor and after Dispose.
        ''' </summary>
        Public ReadOnly Property MethodeBase As Object
            Get
                Return _vSource
            End Get
        End Property

        Public ReadOnly Property Message As String
            Get
                Return _vMsg
            End Get
        End Property

#Region "IDisposable Support"
        ' Ce code est ajouté par Visual Basic pour implémenter correctement le modèle Dispose.
        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    _vMsg = Nothing
                    _vSource = Nothing
                End If
            End If
            ' This is set on every call, so a second Dispose does no further work.
            Me.disposedValue = True
        End Sub


        ' Ce code est ajouté par Visual Basic pour implémenter correctement le modèle Dispose.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Ne modifiez pas ce code. Placez le code de nettoyage dans Dispose(disposing As Boolean).
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class
End Namespace
