' Declares members for recording, copying and clearing an error and for turning an error message
' box on or off; implementers must also implement Dispose, because the interface inherits
' IDisposable.
Imports System

Namespace INTERFACEs

    Public Interface IErrorFunction

        Inherits IDisposable

#Region "Haltet einen Fehler fest"

        Sub ThrowTestException()

        Sub SetErrorImpl(ByVal value As IError)

        ''' <summary>
        ''' vThrowException defaults to True, so a plain SetError(ex) call takes the throwing path.
        ''' </summary>
        Sub SetError(ByVal exception As Exception, Optional vThrowException As Boolean = True)

        Sub ClearLastError()

#End Region

#Region "Kopieren / Löschen"

        ''' <summary>
        ''' CopyError is overloaded: one form takes error event arguments, the other an IError.
        ''' </summary>
        Sub CopyError(ByVal e As EventArgs.ErrorEventArgs)

        Sub CopyError(ByVal vErrorImpl As IError)

#End Region

#Region "Einstellungen"

        Sub SetErrorMessageBoxEnabled(ByVal value As Boolean)

        Sub EnableErrorMessageBox()

        Sub DisableErrorMessageBox()

#End Region

    End Interface

End Namespace
