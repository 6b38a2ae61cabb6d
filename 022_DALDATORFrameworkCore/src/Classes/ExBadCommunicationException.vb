Imports DALDATOR.Framework.Core.INTERFACEs

Namespace Classes
    ''' <summary>
    ''' Exception: for failed communication
    ''' </summary>
    ''' <remarks></remarks>
    <System.Diagnostics.DebuggerNonUserCode()>
    Public Class ExBadCommunicationException
        Inherits Exception
        Implements INTERFACEs.IException

        ''' <summary>
        ''' Uses the shared no-communication text, so an exception built without arguments still
        ''' carries a message.
        ''' </summary>
        Sub New()
            ' First call MyBase.New(), but send our default message.
            MyBase.New(Core.Helper.Constants.NoCommunicationPossibleMsg)
        End Sub

        ''' <summary>
        ''' Modify the message, but then call base (original) constructor.
        ''' </summary>
        ''' <param name="vProtocol">The protocol.</param>
        Sub New(ByVal vProtocol As Obsolete.INTERFACEs.IProtocol)
            ' The message is built from the protocol's ProtocolImpl. A Nothing protocol throws
            ' NullReferenceException before this exception exists.
            MyBase.New(Helper.Strings.NoCommunicationPossibleStringBuilder(vProtocol.ProtocolImpl))
        End Sub

        ''' <summary>
        ''' Modify the message, but then call base (original) constructor.
        ''' </summary>
        ''' <param name="vProtocol">The protocol.</param>
        ''' <param name="vInnreException">The innreException.</param>
        Sub New(ByVal vProtocol As Obsolete.INTERFACEs.IProtocol, ByVal vInnreException As Exception)
            ' Same message as the protocol-only overload, but keeps the underlying failure as
            ' InnerException.
            MyBase.New(Helper.Strings.NoCommunicationPossibleStringBuilder(vProtocol.ProtocolImpl), vInnreException)
        End Sub

        ''' <summary>
        ''' Pass the message through to the base (original) constructor.
        ''' </summary>
        ''' <param name="vMessage">The message.</param>
        Sub New(ByVal vMessage As String)
            MyBase.New(vMessage)
        End Sub

        ''' <summary>
        ''' Pass the message through to the base (original) constructor.
        ''' </summary>
        ''' <param name="vInnreException">The innreException.</param>
        Sub New(ByVal vInnreException As Exception)
            ' With only an inner exception, the standard no-communication text becomes the
            ' message.
            MyBase.New(Helper.Strings.NoCommunicationPossibleString, vInnreException)
        End Sub

        ''' <summary>
        ''' Pass the message through to the base (original) constructor.
        ''' </summary>
        ''' <param name="vMessage">The message.</param>
        ''' <param name="vInnreException">The innreException.</param>
        Sub New(ByVal vMessage As String, ByVal vInnreException As Exception)
            ' Both values are passed to Exception unchanged.
            MyBase.New(vMessage, vInnreException)
        End Sub

    End Class

End Namespace
