' Declares a disposable line writer whose WriteLine flags header lines and returns an Integer.
Namespace INTERFACEs
Public Interface IRoiRecord
    Inherits IDisposableEx

    Sub Close()
    Function WriteLine(ByVal vLine As String, ByVal vIsHeader As Boolean) As Integer
    ReadOnly Property Count() As Integer

End Interface
End Namespace
