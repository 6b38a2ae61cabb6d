' Declares an error notification as an event, a matching sender-less delegate and an OnError
' method, all taking ErrorEventArgs.
Option Explicit On
Option Infer On

Imports System.Windows.Forms

Imports DALDATOR.Framework.Core.EventArgs
Namespace INTERFACEs
Public Interface IErrorEvents

    Event _EError(sender As Object,e As ErrorEventArgs)         'GUI
    Delegate Sub OnErrorDelegate(e As ErrorEventArgs)
    Sub OnError(e As ErrorEventArgs)                            'GUI


End Interface

End Namespace
