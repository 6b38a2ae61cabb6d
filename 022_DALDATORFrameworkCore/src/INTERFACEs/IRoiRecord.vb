' Disposable record writer: WriteLine takes a header flag and returns an Integer.
Namespace INTERFACEs

  Public Interface IRoiRecord
    Inherits IDisposableEx

    Sub Close()
    Function WriteLine(vLine As String, vIsHeader As Boolean) As Integer
    ReadOnly Property Count As Integer

  End Interface

End Namespace
