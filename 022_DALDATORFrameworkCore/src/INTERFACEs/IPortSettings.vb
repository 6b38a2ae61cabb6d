' Declares port settings parsed from a string array by a try-style method, which returns a Boolean
' and hands the settings back ByRef. The settings also expose their raw parameters and a free Tag.
Namespace INTERFACEs

    Public Interface IPortSettings

        Function TryParseSettingsFromParamArray(ByVal param() As String, ByRef portSettings As IPortSettings) As Boolean
        ReadOnly Property Param() As String()
        Property Tag() As Object
    End Interface

End Namespace
