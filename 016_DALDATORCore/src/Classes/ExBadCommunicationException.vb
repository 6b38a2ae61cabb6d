' Defines the exception for a communication that cannot take place. It is marked with IException
' and as non-user code for the debugger. The constructors choose the message: the fixed
' NoCommunicationPossibleMsg constant, text that Helper.Strings builds from a protocol's
' ProtocolImpl, the Helper.Strings default when only a cause is given, or the caller's own text.
Imports DALDATOR.Core.Obsolete.INTERFACEs
Imports DALDATOR.Core.Helper.Constants
Imports DALDATOR.Core.INTERFACEs

Namespace Classes
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>
    Public Class ExBadCommunicationException
        Inherits Exception
        Implements IException

        Sub New()
            MyBase.New(NoCommunicationPossibleMsg)
        End Sub
        ''' <summary>
        ''' vProtocol must not be Nothing, because its ProtocolImpl is read to build the message.
        ''' </summary>
        Sub New(ByVal vProtocol As IProtocol)
            MyBase.New(Helper.Strings.NoCommunicationPossibleStringBuilder(vProtocol.ProtocolImpl))
        End Sub
        Sub New(ByVal vProtocol As IProtocol, ByVal vInnreException As Exception)
            MyBase.New(Helper.Strings.NoCommunicationPossibleStringBuilder(vProtocol.ProtocolImpl), vInnreException)
        End Sub
        Sub New(ByVal vMessage As String)
            MyBase.New(vMessage)
        End Sub
        Sub New(ByVal vInnreException As Exception)
            MyBase.New(Helper.Strings.NoCommunicationPossibleString, vInnreException)

        End Sub

        Sub New(ByVal vMessage As String, ByVal vInnreException As Exception)
            MyBase.New(vMessage, vInnreException)

        End Sub

    End Class
End Namespace
