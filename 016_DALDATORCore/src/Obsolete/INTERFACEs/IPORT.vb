' Defines the port abstraction of the obsolete model. IPORT joins the function, property and event
' contracts and converts to its serial form IPORTCOM or network form IPORTEthernet through ToCOM
' and ToEthernet. Each form adds its own Open overloads and setters for its connection data, and
' keeps its readable values in a separate property interface. The ExpandableObjectConverter
' attribute lets a property grid show a port's members as an expandable node.
Namespace Obsolete.INTERFACEs
    <System.ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))> Public Interface IPORT
        Inherits DALDATOR.Core.Obsolete.INTERFACEs.IPORTFunction
        Inherits DALDATOR.Core.Obsolete.INTERFACEs.IPORTProperty
        Inherits DALDATOR.Core.Obsolete.INTERFACEs.IPORTEvents
        Inherits DALDATOR.Core.INTERFACEs.IBaseClassEx

        Function ToCOM() As DALDATOR.Core.Obsolete.INTERFACEs.IPORTCOM
        Function ToEthernet() As DALDATOR.Core.Obsolete.INTERFACEs.IPORTEthernet
    End Interface

    <System.ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))> Public Interface IPORTCOM
        Inherits DALDATOR.Core.Obsolete.INTERFACEs.IPORT
        Inherits DALDATOR.Core.Obsolete.INTERFACEs.IPORTCOMProperty

        Overloads Sub Open()
        Overloads Sub Open(ByVal vPortName As String)
        Overloads Sub Open(ByVal vPortName As String, ByVal vBaudRate As Integer)
        Overloads Sub SetSettings(ByVal vPortName As String, ByVal BaudRate As Integer)
        Sub SetPortName(ByVal value As String)
        Sub SetBaudrate(ByVal value As Integer)
    End Interface
    Public Interface IPORTCOMProperty
        ReadOnly Property PortName() As String
        ReadOnly Property BaudRate() As Integer
    End Interface

    <System.ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))> Public Interface IPORTEthernet
        Inherits DALDATOR.Core.Obsolete.INTERFACEs.IPORT
        Inherits DALDATOR.Core.Obsolete.INTERFACEs.IPORTEthernetProperty

        Overloads Sub Open()
        Overloads Sub Open(ByVal vPortNumber As Integer, ByVal vIP As String)
        ''' <summary>
        ''' Port number comes first and IP second in both Open and SetSettings.
        ''' </summary>
        Overloads Sub SetSettings(ByVal vPortNumber As Integer, ByVal vIP As String)
        Sub SetIP(ByVal value As String)
        Sub SetPortNumber(ByVal value As Integer)
    End Interface
    Public Interface IPORTEthernetProperty
        ReadOnly Property IP() As String
        ReadOnly Property PortNumber() As Integer
    End Interface
End Namespace
