Namespace Classes
    ''' <summary>
    ''' Null test usable on any reference, e.g. Param.Device.IsNotNull.
    ''' </summary>
    Public Module ObjectExtensions

        <System.Runtime.CompilerServices.Extension()>
        Public Function IsNotNull(ByVal value As Object) As Boolean
            Return value IsNot Nothing
        End Function

    End Module
End Namespace
