' An ordered, indexable collection of port templates. Besides the list operations, it finds a
' template by a string parameter array or by IPortSettings, and CreatePORT builds a port from
' parameters, from settings or from an existing template. Remove returns a Boolean, and Count and
' the default indexer give access by position.
Imports System.Collections.Generic

Namespace INTERFACEs
    Public Interface IPortTemplateCollection
        Inherits IEnumerable(Of IPORT)

        Sub Add(portTemplate As IPORT)
        Sub Insert(index As Integer, portTemplate As IPORT)
        Sub RemoveAt(index As Integer)

        Function IndexOf(portTemplate As IPORT)
        Sub Clear()
        Function Contains(portTemplate As IPORT) As Boolean
        Function Find(ParamArray param() As String) As IPORT

        Function Find(portSettings As IPortSettings) As IPORT
        Function CreatePORT(ParamArray param() As String) As IPORT
        Function CreatePORT(portSettings As IPortSettings) As IPORT
        Function CreatePORT(portTemplate As IPORT) As IPORT

        Function Remove(portTemplate As IPORT) As Boolean

        ReadOnly Property Count() As Integer


        Default Property Template(index As Integer) As IPORT

    End Interface
End Namespace
