Namespace API.Reg
  Public Module Reg

    Public Const RegistryKey As String = "HKEY_CURRENT_USER\Software\DALDATOR\API"

    ''' <summary>
    ''' Whether message boxes show the whole exception text (Exception.ToString) rather than its
    ''' message: the registry value DotnetMsgBoxExceptionToString, or def when it is not set.
    ''' </summary>
    Public Function ReadRegistryDotnetMsgBoxExceptionToString(def As Boolean) As String
      Return CStr(If(My.Computer.Registry.GetValue(RegistryKey, "DotnetMsgBoxExceptionToString", def), def))
    End Function

  End Module
End Namespace
