Namespace Obsolete2.INTERFACEs

    ''' <summary>
    ''' Param and TryParseSettingsFromParamArray form an encode/decode pair. The parsed settings
    ''' come back through the ByRef argument, and the Boolean reports whether parsing worked.
    ''' </summary>
    Public Interface IPortSettings


        Property Tag As Object

        ''' <summary>
        ''' Trys to parse portsettings fromparamarray, returns false if failed
        ''' </summary>
        ''' <param name="param">parameters like in ParamArray Param() As String </param>
        ''' <param name="portSettings">portSettings to set</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Function TryParseSettingsFromParamArray(ByVal param() As String, ByRef portSettings As IPortSettings) As Boolean

        ''' <summary>
        ''' Encodes the Settings to params like some functions require ParamArray properties (ParamArray param As String)
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        ReadOnly Property [Param] As String()

    End Interface

End Namespace
