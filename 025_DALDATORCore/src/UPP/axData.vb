' Builds the "ax" or "axs<n>" command string and reads the device's reply back as a sensor number,
' which it keeps on the instance.
Namespace UPP

    Public Class axData : Inherits uppData_nCharsValue

        Public Sensornumber As Integer
        Public Sub New()
            Me.New(0)
        End Sub
        ''' <summary>
        ''' Same addressing as asData: 0 gives "ax" and 5 gives "axs5". The two-digit value holds a
        ''' sensor number.
        ''' </summary>
        Public Sub New(ByVal nOUT As Integer)
            MyBase.New(2, Enums.UppRangeCoding.DecRange)
            __nOUT = nOUT
        End Sub
        Public __nOUT As Integer = 0
        Protected Friend Overrides Function doParse(ByVal answer As String, ByVal sLength As Integer) As Object
            ' Val reads the leading numeric part of the reply, so "07" gives 7 and a non-numeric
            ' reply gives 0.
            Sensornumber = Val(answer)
            Return Sensornumber
        End Function
        Public Overrides ReadOnly Property CMD() As String
            Get
                ' Only a positive output number adds the "s" suffix, so zero or negative values
                ' send plain "ax".
                If __nOUT > 0 Then
                    Return "axs" & __nOUT
                Else
                    Return "ax"
                End If
            End Get
        End Property

    End Class


End Namespace
