' Port settings that are try-parsed from a string array through a ByRef result, expose that array
' as Param, and carry a Tag.
Namespace INTERFACEs
    Public Interface IPortSettings
        'UserTag-Implementation

        Property Tag As Object

        Function TryParseSettingsFromParamArray(param As String(), ByRef portSettings As IPortSettings) As Boolean


        ReadOnly Property Param() As String()
    End Interface
End Namespace
