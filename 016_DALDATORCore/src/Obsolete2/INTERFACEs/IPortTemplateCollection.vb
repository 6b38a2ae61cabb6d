Namespace Obsolete2.INTERFACEs

    ''' <summary>
    ''' Contains a list of portsettings or proposed settings
    ''' </summary>
    ''' <remarks></remarks>
    Public Interface IPortTemplateCollection
        Inherits System.Collections.Generic.IEnumerable(Of IPORT)

#Region " New(), New(Collection), Like(...) As DALDATOR.Core.Interface.IPORT "

        ''' <summary>
        ''' Adds a template
        ''' </summary>
        ''' <param name="portTemplate">template to add</param>
        ''' <remarks></remarks>
        Overloads Sub Add(ByVal portTemplate As IPORT)

        ''' <summary>
        ''' Inserts a portTemplate at the defined index
        ''' </summary>
        ''' <param name="index">index at which the portTemplate is inserted</param>
        ''' <param name="portTemplate">portTemplate to add</param>
        ''' <remarks></remarks>
        Sub Insert(ByVal index As Integer, ByVal portTemplate As IPORT)

        ''' <summary>
        ''' Removes the specified template
        ''' </summary>
        ''' <param name="index">template must be contained</param>
        ''' <remarks></remarks>
        Sub RemoveAt(ByVal index As Integer)

        ''' <summary>
        ''' Returns the index of a port template
        ''' </summary>
        ''' <param name="portTemplate">Returns the index of a port template, -1 if nothing found</param>
        ''' <returns>returns the index if contained</returns>
        ''' <remarks></remarks>
        Function IndexOf(ByVal portTemplate As IPORT) As Object

        ''' <summary>
        ''' Clears all templates
        ''' </summary>
        ''' <remarks></remarks>
        Sub Clear()

        ''' <summary>
        ''' Determines whether a template is contained
        ''' </summary>
        ''' <param name="portTemplate">template to check</param>
        ''' <returns>true if contained</returns>
        ''' <remarks></remarks>
        Function Contains(ByVal portTemplate As IPORT) As Boolean

        ''' <summary>
        ''' Tries to find an existing template
        ''' </summary>
        ''' <param name="param">decoded settings, see Me.IPortSettings.Param</param>
        ''' <returns>returns template, nothing if not found</returns>
        ''' <remarks></remarks>
        Function Find(ByVal ParamArray param As String()) As IPORT

        ''' <summary>
        ''' Tries to find an existing template
        ''' </summary>
        ''' <param name="portSettings">decoded settings, </param>
        ''' <returns>returns template, nothing if not found</returns>
        ''' <remarks></remarks>
        Function Find(ByVal portSettings As IPortSettings) As IPORT

        ''' <summary>
        ''' creates a port by searching for similar one, returns null if where no suitable templates
        ''' </summary>
        ''' <param name="param">Settings see ICOMPort.Param</param>
        ''' <returns>new port, null if template not found</returns>
        ''' <remarks></remarks>
        Function CreatePORT(ByVal ParamArray param As String()) As IPORT

        ''' <summary>
        ''' creates a port by searching for similar template, returns null if no suitable templates exists
        ''' </summary>
        ''' <param name="portSettings">Settings see IPORTSettings.Param</param>
        ''' <returns>new port, null if template not found</returns>
        ''' <remarks></remarks>
        Function CreatePORT(ByVal portSettings As IPortSettings) As IPORT

        ''' <summary>
        ''' creates a port by searching for similar template, returns null if no suitable templates exists
        ''' </summary>
        ''' <param name="portTemplate">portTemplate see IPORTSettings.Param</param>
        ''' <returns>new port, null if template not found</returns>
        ''' <remarks></remarks>
        Function CreatePORT(ByVal portTemplate As IPORT) As IPORT

        ''' <remarks></remarks>
        Function Remove(ByVal portTemplate As IPORT) As Boolean

#End Region

#Region " Count "
        ''' <summary>  gets how many ports are in the collection </summary>
        ReadOnly Property Count() As Integer
#End Region

#Region " Items "
        ''' <summary>
        ''' sets or gets the port at the selected index
        ''' </summary>
        ''' <param name="index">collection index</param>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <System.Runtime.CompilerServices.IndexerName("Template")> Default Property Item(ByVal index As Integer) As DALDATOR.Core.Obsolete2.INTERFACEs.IPORT
#End Region

    End Interface

End Namespace
