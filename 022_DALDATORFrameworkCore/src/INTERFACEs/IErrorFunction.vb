' Declares operations to set, clear and copy the last error, and to switch an error message box on
' or off.
Option Explicit On
Option Infer On

Imports System.Windows.Forms

Imports DALDATOR.Framework.Core.EventArgs

Namespace INTERFACEs
Public Interface IErrorFunction
    Inherits IDisposable

    Sub ThrowTestException()
    Sub SetErrorImpl(ByVal value As IError)
    ''' <summary>
    ''' vThrowException is Optional and is True when omitted.
    ''' </summary>
    Sub SetError(ByVal exception As Exception, Optional ByVal vThrowException As Boolean = True)
    Sub ClearLastError()
    Sub CopyError(ByVal e As ErrorEventArgs)
    Sub CopyError(ByVal vErrorImpl As IError)
    Sub SetErrorMessageBoxEnabled(ByVal value As Boolean)
    Sub EnableErrorMessageBox()
    Sub DisableErrorMessageBox()

End Interface
End Namespace
