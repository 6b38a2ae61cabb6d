' Reads and writes device parameters and lists parameter names, with plug-ins able to answer
' before the native driver. The settings-based calls raise an AP3DLL_ event with result set to
' Nothing and fall back to the PYAPI64 driver only if it is still Nothing, as tested by
' Is3partHandled, which Port uses too. The index-based name calls split the other way: indexes
' below the driver's own parameter count go to the driver, higher ones to the plug-in events.
' ParameterProperty maps the names the different callers use onto the property numbers the driver
' takes.
Imports DALDATOR.API.Cons.Cons
Imports DALDATOR.API.Discover.DiscoverModule

Namespace API.Parameter
  ''' <summary>
  ''' Parameters of the devices by their settings (port, device address, baud rate, sensor
  ''' address). Each call raises its AP3DLL_ event first: a plug-in answers for its own ports by
  ''' setting result, otherwise the native driver answers. The list of parameter names holds the
  ''' driver's parameters first, then one block per plug-in.
  ''' </summary>
  Public Module Parameter

    ''' <summary>
    ''' The properties of a parameter, valued as the PARAM_PROPERTY_ flags of API.Cons. The device
    ''' layers (Item…), the forms (Value, Actual, …) and the plug-ins (param_…) name the same
    ''' property in their own words.
    ''' </summary>
    Public Enum ParameterProperty
      ''' <summary>
      ''' Many members share a value, so comparisons treat Value, Actual and Setting, for example,
      ''' as equal, and Enum.ToString of such a value names one of them without a fixed choice.
      ''' </summary>
      None = 0
      ItemMask = PARAM_PROPERTY_MSK
      param_masked = PARAM_PROPERTY_MSK
      ItemName = PARAM_PROPERTY_NAM
      param_shortname = PARAM_PROPERTY_NAM
      NAMExt = PARAM_PROPERTY_NAM
      attributes = PARAM_PROPERTY_NAM
      ItemValu = PARAM_PROPERTY_VAL
      param_value = PARAM_PROPERTY_VAL
      Value = PARAM_PROPERTY_VAL
      MASKED = PARAM_PROPERTY_VAL
      ActValue = PARAM_PROPERTY_VAL
      Actual = PARAM_PROPERTY_VAL
      Setting = PARAM_PROPERTY_VAL
      READ_VALUE_PARAMETER = PARAM_PROPERTY_VAL
      CurrentDisplayed = PARAM_PROPERTY_VAL
      ByMinMaxOfActualValue = PARAM_PROPERTY_VAL
      MinVal = PARAM_PROPERTY_MIN
      param_minimum = PARAM_PROPERTY_MIN
      MaxVal = PARAM_PROPERTY_MAX
      param_maximum = PARAM_PROPERTY_MAX
      Units = PARAM_PROPERTY_UNI
      param_unit = PARAM_PROPERTY_UNI
      Type = PARAM_PROPERTY_TYP
      param_type = PARAM_PROPERTY_TYP
      Factor = PARAM_PROPERTY_FAC
      param_factor = PARAM_PROPERTY_FAC
      Digits = PARAM_PROPERTY_DIG
      param_digits = PARAM_PROPERTY_DIG
      param_signed = PARAM_PROPERTY_SIG
      ItemOpto = PARAM_PROPERTY_SUP
      param_supported = PARAM_PROPERTY_SUP
      param_visible = PARAM_PROPERTY_VIS
      ItemEdit = PARAM_PROPERTY_ENA
      param_enabled = PARAM_PROPERTY_ENA
      param_readonly = PARAM_PROPERTY_RDO
      param_longname = PARAM_PROPERTY_FNM
      ItemHelp = PARAM_PROPERTY_DES
      param_description = PARAM_PROPERTY_DES
      ''' <summary>
      ''' From here on the members are multiples of PARAM_PROPERTY_REQ; ReadParamGroupNameByIndex
      ''' and ReadParamMeasurableByIndex send two of them to the driver as the property number.
      ''' </summary>
      DrvNumb = PARAM_PROPERTY_REQ * 2
      HwParamName = PARAM_PROPERTY_REQ * 4
      param_hexaddress = PARAM_PROPERTY_REQ * 4
      ItemDp = PARAM_PROPERTY_REQ * 8
      [FUNCTION] = PARAM_PROPERTY_REQ * 16
      param_function = PARAM_PROPERTY_REQ * 16
      param_groupname = PARAM_PROPERTY_REQ * 32
      param_measurable = PARAM_PROPERTY_REQ * 64
      param_senadr = PARAM_PROPERTY_REQ * 128
    End Enum

    Public Enum ParameterType
      read_write_line
      read_write_val_and_limits
      read_val_and_limits
    End Enum

#Region "Events"
    ''' <summary>
    ''' result is ByRef and arrives as Nothing; all handlers work on the same variable in the order
    ''' they were added, so an answer left by one is seen by the handlers after it.
    ''' </summary>
    Public Event AP3DLL_ReadParamPropertyBySettings(ByRef result As String, param_property As ParameterProperty, bmaksed As Boolean, parameter_name As String, port As String, devadr As String, devbaud As Integer, senadr As String, brefreshSensorCount As Boolean, b7BITS As Boolean, ponfound As OnDiscoverFoundDelegate)
    Public Event AP3DLL_WriteParamValBySettings(ByRef result As String, parameter_name As String, newvalue As String, port As String, devadr As String, devbaud As Integer, senadr As String, brefreshSensorCount As Integer, b7BITS As Integer, ponfound As OnDiscoverFoundDelegate, pReloadRequired As Cfg.Cfg.OnReloadRequiredDelegate, masked As Integer)
    Public Event AP3DLL_ReadParamMaskBySettings(ByRef result As String, parameter_name As String, val2msk As String, port As String, devadr As String, devbaud As Integer, senadr As String, brefreshSensorCount As Integer, b7BITS As Integer, ponfound As OnDiscoverFoundDelegate)
    ''' <summary>
    ''' Here result arrives holding the driver's count as text, and each handler replaces it with a
    ''' sum that includes its own parameters.
    ''' </summary>
    Public Event AP3DLL_ReadParamCount(ByRef result As String)
    Public Event AP3DLL_ReadParamPropertyNameByIndex(ByRef result As String, param_property_index As Integer)
    Public Event AP3DLL_ReadParamShortNameByIndex(ByRef result As String, param_index As Integer)
    Public Event AP3DLL_ReadParamFullNameByIndex(ByRef result As String, param_index As Integer)
    Public Event AP3DLL_ReadParamDescriptionByIndex(ByRef result As String, param_index As Integer)
    Public Event AP3DLL_ReadParamGroupNameByIndex(ByRef result As String, param_index As Integer)
    Public Event AP3DLL_ReadParamFunctionByIndex(ByRef result As String, param_index As Integer)
    Public Event AP3DLL_ReadParamMeasurableByIndex(ByRef result As String, param_index As Integer)
    ''' <summary>
    ''' li arrives empty and each handler appends its names; duplicates are kept.
    ''' </summary>
    Public Event AP3DLL_ReadForbiddenParameters(ByRef li As List(Of String))
#End Region

#Region "Native driver"
    ''' <summary>
    ''' Strings go to the driver as ANSI, the Declare default, and the Int64 results are turned into
    ''' text by Str.Str.PtrToStr.
    ''' </summary>
    Private Declare Function pReadParamCount Lib "C:\Windows\System32\PYAPI64.dll" Alias "PYAPI_ReadParamCount" () As Int32
    Private Declare Function pReadParamByIndex Lib "C:\Windows\System32\PYAPI64.dll" Alias "PYAPI_ReadParamByIndex" (ByVal index As Int32, ByVal prop As Int32) As Int64
    Private Declare Function pReadParamPropertyBySettings Lib "C:\Windows\System32\PYAPI64.dll" Alias "PYAPI_ReadParamPropertyBySettings" (ByVal prop As Int32, ByVal masked As Int32, ByVal name As String, ByVal port As String, ByVal devadr As String, ByVal baud As Int32, ByVal senadr As String) As Int64
    Private Declare Function pWriteParamValBySettings Lib "C:\Windows\System32\PYAPI64.dll" Alias "PYAPI_WriteParamValBySettings" (ByVal name As String, ByVal value As String, ByVal port As String, ByVal devadr As String, ByVal baud As Int32, ByVal senadr As String, ByVal masked As Int32) As Int64
    Private Declare Function pReadParamMaskBySettings Lib "C:\Windows\System32\PYAPI64.dll" Alias "PYAPI_ReadParamMaskBySettings" (ByVal name As String, ByVal val2msk As String, ByVal port As String, ByVal devadr As String, ByVal baud As Int32, ByVal senadr As String) As Int64
    Private Declare Function pIsPortBlocked Lib "C:\Windows\System32\PYAPI64.dll" Alias "PYAPI_IsPortBlocked" (ByVal port As String) As Int32
#End Region

    ''' <summary>
    ''' A plug-in answered when it left a result; Nothing means the call is not its own.
    ''' </summary>
    Public Function Is3partHandled(result As String) As Boolean
      ' Only Nothing means unhandled: a plug-in that sets "" has answered with empty text, and the
      ' driver is not asked.
      Return result IsNot Nothing
    End Function

    ''' <summary>
    ''' brefreshSensorCount, b7BITS and ponfound reach only the plug-ins; the driver gets the
    ''' property number, the masked flag through Usr.Usr.b2n, the name and the four settings.
    ''' </summary>
    Public Function ReadParamPropertyBySettings(param_property As ParameterProperty, bmasked As Boolean, parameter_name As String, port As String, devadr As String, devbaud As Integer, senadr As String, brefreshSensorCount As Boolean, b7BITS As Boolean, ponfound As OnDiscoverFoundDelegate) As String
      Dim result As String = Nothing
      RaiseEvent AP3DLL_ReadParamPropertyBySettings(result, param_property, bmasked, parameter_name, port, devadr, devbaud, senadr, brefreshSensorCount, b7BITS, ponfound)
      If Is3partHandled(result) Then Return result
      Return Str.Str.PtrToStr(pReadParamPropertyBySettings(param_property, Usr.Usr.b2n(bmasked), parameter_name, port, devadr, devbaud, senadr))
    End Function

    ''' <summary>
    ''' Writes newvalue and returns the value the device holds afterwards. A changed device
    ''' address or baud rate asks pReloadRequired for a new discovery.
    ''' </summary>
    Public Function WriteParamValBySettings(parameter_name As String, newvalue As String, port As String, devadr As String, devbaud As Integer, senadr As String, brefreshSensorCount As Integer, b7BITS As Integer, ponfound As OnDiscoverFoundDelegate, pReloadRequired As Cfg.Cfg.OnReloadRequiredDelegate, masked As Integer) As String
      Dim result As String = Nothing
      RaiseEvent AP3DLL_WriteParamValBySettings(result, parameter_name, newvalue, port, devadr, devbaud, senadr, brefreshSensorCount, b7BITS, ponfound, pReloadRequired, masked)
      ' When a plug-in answers, it receives pReloadRequired itself, and this function does not
      ' call it.
      If Is3partHandled(result) Then Return result
      result = Str.Str.PtrToStr(pWriteParamValBySettings(parameter_name, newvalue, port, devadr, devbaud, senadr, masked))
      ' A reload is requested only for the exact names "devadr" and "baud", and only when the
      ' driver's last error number, compared as text, is NO_ERROR; otherwise only the value is
      ' returned.
      If pReloadRequired IsNot Nothing AndAlso (parameter_name = "devadr" OrElse parameter_name = "baud") AndAlso Err.Err.ReadLastErrorNumber() = CStr(Err.Err.NO_ERROR) Then
        ' These carry the settings used for the write, that is, the old address or baud rate, with
        ' number 0, sensor count 0 and a default header whose Valid is False; the device's new
        ' value travels as result.
        Dim dev As New devset(port, devadr, devbaud, b7BITS <> 0, 0, 0, Nothing)
        Dim sen As New senset(senadr, 0, Nothing)
        pReloadRequired(New Cfg.Cfg.ReloadRequiredEventArgs(0, 0, True, False, parameter_name, result, parameter_name, dev, sen))
      End If
      Return result
    End Function

    ''' <summary>
    ''' The shown text of the unmasked value val2msk, e.g. "°F" for unit 1.
    ''' </summary>
    Public Function ReadParamMaskBySettings(parameter_name As String, val2msk As String, port As String, devadr As String, devbaud As Integer, senadr As String, brefreshSensorCount As Integer, b7BITS As Integer, ponfound As OnDiscoverFoundDelegate) As String
      Dim result As String = Nothing
      RaiseEvent AP3DLL_ReadParamMaskBySettings(result, parameter_name, val2msk, port, devadr, devbaud, senadr, brefreshSensorCount, b7BITS, ponfound)
      If Is3partHandled(result) Then Return result
      Return Str.Str.PtrToStr(pReadParamMaskBySettings(parameter_name, val2msk, port, devadr, devbaud, senadr))
    End Function

    ''' <summary>
    ''' The driver's count, which each plug-in raises by its own parameters.
    ''' </summary>
    Public Function ReadParamCount() As String
      ' Starts with the driver's count as text so that handlers can add to it: with 40 driver
      ' parameters and one plug-in holding 5, "40" becomes "45".
      Dim result As String = CStr(pReadParamCount())
      RaiseEvent AP3DLL_ReadParamCount(result)
      Return result
    End Function

    Public Function ReadParamNameByIndex(param_index As Integer) As String
      ' The driver count is read anew on every call; an index from the count on goes unchanged to
      ' the plug-ins, so with 40 driver parameters, index 42 is answered only by the plug-in whose
      ' block covers it. A negative index goes to the driver.
      If param_index < pReadParamCount() Then Return Str.Str.PtrToStr(pReadParamByIndex(param_index, PARAM_PROPERTY_NAM))
      Dim result As String = Nothing
      ' The short name is the PARAM_PROPERTY_NAM property; result stays Nothing when no plug-in
      ' answers.
      RaiseEvent AP3DLL_ReadParamShortNameByIndex(result, param_index)
      Return result
    End Function

    Public Function ReadParamFullNameByIndex(param_index As Integer) As String
      ' Same split as ReadParamNameByIndex, with the full-name property.
      If param_index < pReadParamCount() Then Return Str.Str.PtrToStr(pReadParamByIndex(param_index, PARAM_PROPERTY_FNM))
      Dim result As String = Nothing
      RaiseEvent AP3DLL_ReadParamFullNameByIndex(result, param_index)
      Return result
    End Function

    Public Function ReadParamDescriptionByIndex(param_index As Integer) As String
      If param_index < pReadParamCount() Then Return Str.Str.PtrToStr(pReadParamByIndex(param_index, PARAM_PROPERTY_DES))
      Dim result As String = Nothing
      RaiseEvent AP3DLL_ReadParamDescriptionByIndex(result, param_index)
      Return result
    End Function

    Public Function ReadParamGroupNameByIndex(param_index As Integer) As String
      ' Here a ParameterProperty member is passed as the driver's property number, where the name
      ' lookups pass PARAM_PROPERTY_ constants directly.
      If param_index < pReadParamCount() Then Return Str.Str.PtrToStr(pReadParamByIndex(param_index, ParameterProperty.param_groupname))
      Dim result As String = Nothing
      RaiseEvent AP3DLL_ReadParamGroupNameByIndex(result, param_index)
      Return result
    End Function

    Public Function ReadParamMeasurableByIndex(param_index As Integer) As String
      If param_index < pReadParamCount() Then Return Str.Str.PtrToStr(pReadParamByIndex(param_index, ParameterProperty.param_measurable))
      Dim result As String = Nothing
      RaiseEvent AP3DLL_ReadParamMeasurableByIndex(result, param_index)
      Return result
    End Function

    ''' <summary>
    ''' Names that may not be set in a configuration, as the plug-ins list them.
    ''' </summary>
    Public Function ReadForbiddenParameters() As String()
      ' Only plug-ins contribute; with no handler the array is empty.
      Dim li As New List(Of String)
      RaiseEvent AP3DLL_ReadForbiddenParameters(li)
      Return li.ToArray
    End Function

    Public Function IsPortBlocked(port As String) As Boolean
      ' Asks only the driver, with no plug-in event, and treats any nonzero reply as blocked.
      Return pIsPortBlocked(port) <> 0
    End Function

  End Module
End Namespace
