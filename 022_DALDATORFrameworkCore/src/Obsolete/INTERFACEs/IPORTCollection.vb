' Obsolete port collection that adds, removes and queries IPORT items and selects one by PORTtype.
' Its Open overloads take either a port number and IP or a port name and baud rate, and it exposes
' the selected, COM and Ethernet ports.
Imports System.ComponentModel
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.Obsolete.Enums

Namespace Obsolete.INTERFACEs

    <TypeConverter(GetType(ExpandableObjectConverter))> _
    Public Interface IPORTCollection : Inherits IBaseCollectionClass, IPORTCollectionEvent

        ''' <summary>
        ''' AddRange takes an array of IEnumerable(Of IPORT), not a single sequence.
        ''' </summary>
        Sub AddRange(ByVal collection() As IEnumerable(Of IPORT))
        Sub Add(ByVal obj As IPORT)
        Sub Remove(ByVal obj As IPORT)
        Sub Clear()
        Function Contains(ByVal obj As IPORT) As Boolean
        Sub SelectPORTByType(ByVal vType As PORTtype)
        Sub Close()

        Sub Open()
        Sub Open(ByVal vPortNumber As Integer, ByVal vIP As String)
        Sub Open(ByVal vPortName As String, ByVal vBaudRate As Integer)
        Sub CleanUp()

        ''' <summary>
        ''' The indexer returns Classes.IMPACPORTClass rather than IPORT.
        ''' </summary>
        Default ReadOnly Property Item(ByVal index As Integer) As Classes.IMPACPORTClass

        ReadOnly Property SelectedPORT() As IPORT
        ReadOnly Property PORTCOM() As IPORTCOM
        ReadOnly Property PORTEthernet() As IPORTEthernet
    End Interface

End Namespace
