' Reset and copy operations for a protocol: dates are taken from a stopwatch or another protocol,
' copied or reset, and CopyProtocol takes over another protocol.
Imports System.ComponentModel
Namespace Obsolete.INTERFACEs
    <System.ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))> Public Interface IProtocolFunction
        Sub Reset()

        Overloads Sub SetDate(ByVal obj As DALDATOR.Core.INTERFACEs.IStopwatchEx)
        Overloads Sub SetDate(ByVal obj As DALDATOR.Core.Obsolete.INTERFACEs.IProtocol)
        Overloads Sub CopyDate(ByVal obj As DALDATOR.Core.Obsolete.INTERFACEs.IProtocol)
        Sub ResetDate()
        Sub CopyProtocol(ByVal obj As DALDATOR.Core.Obsolete.INTERFACEs.IProtocol)
    End Interface
End Namespace
