' Takes any sequence of objects through SetClassData and exposes an Object array through
' ClassData.
Imports System.ComponentModel

Namespace INTERFACEs
    Public Interface IData

        Sub SetClassData(ByVal vParamArray As System.Collections.Generic.IEnumerable(Of System.Object))
        ReadOnly Property ClassData() As Object()

    End Interface
End Namespace
