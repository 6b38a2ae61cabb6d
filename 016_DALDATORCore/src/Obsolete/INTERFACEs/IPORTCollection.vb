' Manages a collection of obsolete ports with one selected port. Ports are added, removed and
' searched, SelectPORTByType picks one by PORTtype, and Open, Close and CleanUp act on the
' collection.
Namespace Obsolete.INTERFACEs
    <System.ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))> Public Interface IPORTCollection
        Inherits DALDATOR.Core.INTERFACEs.IBaseCollectionClass
        Inherits DALDATOR.Core.Obsolete.INTERFACEs.IPORTCollectionEvent


        ''' <summary>
        ''' Takes an array of IEnumerable(Of IPORT), that is several sequences at once, not a single
        ''' sequence.
        ''' </summary>
        Sub AddRange(ByVal collection() As IEnumerable(Of IPORT))
        Sub Add(ByVal obj As DALDATOR.Core.Obsolete.INTERFACEs.IPORT)
        Sub Remove(ByVal obj As DALDATOR.Core.Obsolete.INTERFACEs.IPORT)
        Sub Clear()
        Function Contains(ByVal obj As DALDATOR.Core.Obsolete.INTERFACEs.IPORT) As Boolean
        Sub SelectPORTByType(ByVal vType As Enums.PORTtype)

        Sub Close()

        Overloads Sub Open()
        Overloads Sub Open(ByVal vPortNumber As Integer, ByVal vIP As String)
        Overloads Sub Open(ByVal vPortName As String, ByVal vBaudRate As Integer)

        Sub CleanUp()

        ''' <summary>
        ''' Item returns the concrete IMPACPORTClass, whereas SelectedPORT, PORTCOM and PORTEthernet
        ''' return interfaces.
        ''' </summary>
        Default ReadOnly Property Item(ByVal index As Integer) As DALDATOR.Core.Obsolete.Classes.IMPACPORTClass
        ReadOnly Property SelectedPORT() As DALDATOR.Core.Obsolete.INTERFACEs.IPORT
        ReadOnly Property PORTCOM() As DALDATOR.Core.Obsolete.INTERFACEs.IPORTCOM
        ReadOnly Property PORTEthernet() As DALDATOR.Core.Obsolete.INTERFACEs.IPORTEthernet
    End Interface
End Namespace
