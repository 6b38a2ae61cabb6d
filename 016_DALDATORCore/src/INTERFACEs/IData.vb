' Class data is set from any enumerable and read back as Object().
Namespace INTERFACEs
    Public Interface IData
        Sub SetClassData(ByVal vParamArray As IEnumerable(Of Object))
        ReadOnly Property ClassData() As Object()
    End Interface
End Namespace
