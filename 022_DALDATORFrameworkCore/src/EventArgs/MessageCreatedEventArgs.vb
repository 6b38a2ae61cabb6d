Namespace EventArgs
    ''' <summary>
    ''' To create Message Events for ICamera-objects
    ''' </summary>
    Public Class MessageCreatedEventArgs
        Implements IDisposable


        ''' <summary>
        ''' This class does not inherit System.EventArgs. It only implements IDisposable.
        ''' </summary>
        Private _vSource As Object
        Private _vMsg As String

        Public Sub New()
            _vSource = Nothing
            _vMsg = Nothing
        End Sub

        ''' <summary>
        ''' ByRef does not tie the field to the caller's variable: the reference is copied, so
        ''' reassigning the variable later has no effect here.
        ''' </summary>
        Public Sub New(ByRef vSource As Object, ByVal vMsg As String)
            _vSource = vSource
            _vMsg = vMsg
        End Sub

        ''' <summary>
        ''' Returns the source object given to the constructor, typed Object.
        ''' </summary>
        Public ReadOnly Property MethodeBase As Object
            Get
                Return _vSource
            End Get
        End Property

        ''' <summary>
        ''' Gets the value of the Msg-String Component 
        ''' </summary>
        Public ReadOnly Property Message As String
            Get
                Return _vMsg
            End Get
        End Property

#Region " IDisposable Support "
        Private disposedValue As Boolean ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            ' Dispose only drops the references. Afterwards Message and MethodeBase return Nothing
            ' with no error, and repeat calls change nothing.
            If Not Me.disposedValue Then
                If disposing Then
                    _vMsg = Nothing
                    _vSource = Nothing
                End If
            End If
            Me.disposedValue = True
        End Sub

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class

End Namespace
