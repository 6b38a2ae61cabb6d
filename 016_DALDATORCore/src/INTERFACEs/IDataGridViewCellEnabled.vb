Namespace INTERFACEs
    ''' <summary>
    ''' IDataGridViewCellEnabled is used to add a ReadOnly column to a DataGridView
    ''' </summary>
    ''' <remarks></remarks>
    Public Interface IDataGridViewCellEnabled
        ''' <summary>
        ''' Read-write, so grid code can switch a cell without a separate setter method.
        ''' </summary>
        Property Enabled() As Boolean
    End Interface
End Namespace
