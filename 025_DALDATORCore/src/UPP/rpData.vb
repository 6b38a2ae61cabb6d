Namespace UPP
Public Class rpData : Inherits uppData_nCharsValue
    ''' <summary>
    ''' Holds the most recent value from doParse and is overwritten on every call.
    ''' </summary>
    Public TempRepeate As Int32
    Sub New()
        MyBase.New(2, Enums.UppRangeCoding.DecRange)
    End Sub
    ''' <summary>
    ''' An answer that does not parse yields 0.
    ''' </summary>
    Protected Friend Overrides Function doParse(ByVal answer As System.String, ByVal sLength As Int32) As Object
        TempRepeate = 0
        ' The success flag is ignored, so an answer of "12" yields 12 and "1a" yields 0.
        Int32.TryParse(answer, TempRepeate)
        ' The Int32 is returned boxed as Object.
        Return TempRepeate
    End Function
    Public Overrides ReadOnly Property CMD As String
        Get
            Return "rp"
        End Get
    End Property
End Class
End Namespace
