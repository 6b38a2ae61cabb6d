' Parses the answer for the "lz" command into tcl; CInt rounds the Val result and the field keeps
' it as text, so "7" stays "7".
Namespace UPP

    Public Class tclData : Inherits uppData_nCharsValue

        Public tcl As String
        Public Sub New()
            MyBase.New(1, Enums.UppRangeCoding.DecRange)
        End Sub
        Protected Friend Overrides Function doParse(ByVal answer As String, ByVal sLength As Integer) As Object
            tcl = CInt(Val(answer))
            Return tcl
        End Function
        Public Overrides ReadOnly Property CMD() As String
            Get
                Return "lz"
            End Get
        End Property

    End Class
End Namespace
