' Declares read-only error state: two flags, the source IBaseClass, the IError implementation and
' the message-box setting.
Option Explicit On
Option Infer On

Imports System.ComponentModel

Namespace INTERFACEs
Public Interface IErrorProperty

    ReadOnly Property IsError As Boolean

    ReadOnly Property IsSourceError As Boolean

    ReadOnly Property SourceError As IBaseClass

    ''' <summary>
    ''' Browsable(False) hides ErrorImpl from a PropertyGrid.
    ''' </summary>
    <Browsable(False)>
    ReadOnly Property ErrorImpl As IError

    ReadOnly Property ErrorMessageBoxEnabled As Boolean

End Interface
End Namespace
