Imports System.Threading
Namespace Classes
    ''' <summary>
    ''' Provides a wrapper for <see cref="System.Threading"/> class
    ''' </summary>
    Public MustInherit Class ThreadWrapperBase
        ''' <summary>
        ''' One thread is created per instance. A Thread can be started only once, so Start works a
        ''' single time per wrapper.
        ''' </summary>
        Public ReadOnly Thread As System.Threading.Thread
        Private _IsRunning As Boolean

        Public Sub New()
            Thread = New System.Threading.Thread(New ThreadStart(AddressOf StartTask))
        End Sub

        ''' <summary>
        ''' Brings the task to be executed to the <see cref="ThreadStart"/>
        ''' </summary>
        ''' <remarks>Must be overridden</remarks>
        Protected MustOverride Sub DoTask()

        Public Overridable Sub Start()
            Thread.Start()
        End Sub

        Public Overridable Sub [Stop]()
            Thread.Abort()
        End Sub

        Public ReadOnly Property IsRunning As Boolean
            Get
                Return _IsRunning
            End Get
        End Property

        ''' <summary>
        ''' IsRunning turns true before DoTask and false once DoTask ends on the worker thread.
        ''' </summary>
        Private Sub StartTask()
            _IsRunning = True
            Try
                DoTask()
            Finally
                _IsRunning = False
            End Try
        End Sub
    End Class
End Namespace
