''' <summary>
''' Defines a serializable list of parameter headers that adds nothing to List.
''' </summary>
Public Module Classes

    <Serializable>
    <DebuggerDisplay("{ToString}")>
    Public Class SelectedParameterCollection : Inherits System.Collections.Generic.List(Of ParameterHeader)

    End Class
End Module
