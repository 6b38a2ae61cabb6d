' Represents one obsolete protocol record. It combines send data, received data, duration, and
' copy and reset functions. It also holds another IProtocol set through SetProtocolImpl, which
' property grids hide.
Imports System.ComponentModel
Namespace Obsolete.INTERFACEs
    <System.ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))> Public Interface IProtocol
        Inherits DALDATOR.Core.INTERFACEs.IBaseClassEx
        Inherits DALDATOR.Core.Obsolete.INTERFACEs.IProtocolFunction
        Inherits DALDATOR.Core.Obsolete.INTERFACEs.IProtocolProperty
        Inherits DALDATOR.Core.Obsolete.INTERFACEs.ISendData
        Inherits DALDATOR.Core.Obsolete.INTERFACEs.IRecievedData

        Sub SetProtocolImpl(ByVal vProtocolImpl As DALDATOR.Core.Obsolete.INTERFACEs.IProtocol)

        <System.ComponentModel.Browsable(False)> ReadOnly Property ProtocolImpl() As DALDATOR.Core.Obsolete.INTERFACEs.IProtocol
    End Interface
End Namespace
