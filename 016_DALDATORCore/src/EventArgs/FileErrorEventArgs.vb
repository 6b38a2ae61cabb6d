' Adds to FileEventArgs the exception raised for a file and a Handled flag.
Imports DALDATOR.Core.Classes

Namespace EventArgs
<System.Diagnostics.DebuggerNonUserCode()> _
Public Class FileErrorEventArgs
    Inherits FileEventArgs

    Private _exception As Exception
    Private _handled As Boolean

    Public Sub New(ByVal fullFilename As String, ByVal exception As Exception, ByVal handled As Boolean)
        MyBase.New(fullFilename)
        _exception = exception
        _handled = handled
    End Sub

    Public ReadOnly Property Exception() As Exception
        Get
            Return _exception
        End Get
    End Property
    ''' <summary>
    ''' Handled starts at whatever value the raiser passed in. A handler can change it to report
    ''' whether it dealt with the error.
    ''' </summary>
    Public Property Handled() As Boolean
        Get
            Return _handled
        End Get
        Set(ByVal value As Boolean)
            _handled = value
        End Set
    End Property
End Class
End Namespace
