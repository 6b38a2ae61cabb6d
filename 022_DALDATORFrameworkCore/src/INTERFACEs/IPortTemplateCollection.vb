' Declares an indexable, enumerable list of IPORT templates with add, insert, remove, clear and
' search members.
Namespace INTERFACEs

    Public Interface IPortTemplateCollection
        Inherits IEnumerable(Of IPORT)

        Default Property [Template](ByVal index As Integer) As IPORT
        ReadOnly Property Count() As Integer
        Sub Add(ByVal portTemplate As IPORT)
        Sub Insert(ByVal index As Integer, ByVal portTemplate As IPORT)
        Sub RemoveAt(ByVal index As Integer)
        Function IndexOf(ByVal portTemplate As IPORT) As Object
        Sub Clear()
        Function Contains(ByVal portTemplate As IPORT) As Boolean
        ''' <summary>
        ''' Find and CreatePORT accept a string ParamArray or an IPortSettings, the same input
        ''' shapes that IPortSettings.TryParseSettingsFromParamArray links. CreatePORT can also take
        ''' an existing template.
        ''' </summary>
        Function Find(ByVal ParamArray param() As String) As IPORT
        Function Find(ByVal portSettings As IPortSettings) As IPORT
        Function CreatePORT(ByVal ParamArray param() As String) As IPORT
        Function CreatePORT(ByVal portSettings As IPortSettings) As IPORT
        Function CreatePORT(ByVal portTemplate As IPORT) As IPORT

        Function Remove(ByVal portTemplate As IPORT) As Boolean
    End Interface

End Namespace
