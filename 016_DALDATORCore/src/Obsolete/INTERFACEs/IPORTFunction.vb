' Port operations: open, close, clean up, read timeout, line writing, reading buffered text, and
' binding implementation and device.
Namespace Obsolete.INTERFACEs
    Public Interface IPORTFunction

        Sub SetPORTImpl(ByVal value As DALDATOR.Core.Obsolete.INTERFACEs.IPORT)
        Sub Open()
        Sub Close()
        Sub CleanUp()
        Sub SetReadTimeOut(ByVal value As Integer)
        Sub WriteLine(ByVal vText As String)
        Function ReadExisting() As String

        Sub SetClassDevice(ByVal value As Object)
    End Interface
End Namespace
