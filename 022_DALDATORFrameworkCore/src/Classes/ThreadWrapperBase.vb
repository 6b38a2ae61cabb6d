Imports System.Threading

Namespace Classes
    ''' <summary>
    ''' Represents an base class that can easily be used to execute
    ''' tasks on a different thread.
    ''' </summary>
    Public MustInherit Class ThreadWrapperBase

#Region " Fields "
        Public ReadOnly Thread As Thread
        Private _IsRunning As Boolean
#End Region

#Region " Ctor "
        ''' <summary>
        ''' Prepares a task which can be executed later by calling 
        ''' the base Start method.
        ''' </summary>
        Public Sub New()
            ' The thread is created once per instance, so Start works only once. A second Start
            ' throws ThreadStateException.
            Thread = New Thread(AddressOf StartTask)
        End Sub
#End Region

#Region " Methodds "
        ''' <summary>
        ''' Derived classes should implement this method with the
        ''' actual code that needs to be executed in a separate thread.
        ''' </summary>
        Protected MustOverride Sub DoTask()

        ''' <summary>
        ''' Starts running DoTask() in a separate thread.
        ''' </summary>
        Public Overridable Sub Start()
            Thread.Start()
        End Sub
        ''' <summary>
        ''' Stops running DoTask() by killing the background thread.
        ''' </summary>
        Public Overridable Sub [Stop]()
            ' Abort raises ThreadAbortException inside DoTask. StartTask resets IsRunning in its
            ' Finally block.
            Thread.Abort()
        End Sub

#End Region

#Region " Properties "
        ''' <summary>
        ''' Indicates whether the DoTask() method is running.
        ''' </summary>
        Public ReadOnly Property IsRunning() As Boolean
            Get
                Return _IsRunning
            End Get
        End Property
#End Region

#Region " Private methods "
        Private Sub StartTask()
            ' IsRunning is False before Start and after DoTask ends, also when DoTask throws.
            _IsRunning = True

            Try
                DoTask()
            Finally
                _IsRunning = False
            End Try
        End Sub
#End Region

    End Class


End Namespace
