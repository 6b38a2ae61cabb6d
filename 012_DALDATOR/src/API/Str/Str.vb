Imports System.Runtime.InteropServices

Namespace API.Str
  Public Module Str

    ''' <summary>
    ''' The text at a pointer the native driver returned; 0 gives Nothing.
    ''' </summary>
    Public Function PtrToStr(ptr As Int64) As String
      If ptr = 0 Then Return Nothing
      Return Marshal.PtrToStringAnsi(New IntPtr(ptr))
    End Function

    ''' <summary>
    ''' Copies the text to unmanaged memory for a structure handed to the driver. The memory lives
    ''' as long as the process, as the driver may keep the pointer.
    ''' </summary>
    Public Function StrToPtr(value As String) As Int64
      If value Is Nothing Then Return 0
      Return Marshal.StringToHGlobalAnsi(value).ToInt64
    End Function

    ''' <summary>
    ''' First letter upper case, the rest as given: "emissivity" gives "Emissivity".
    ''' </summary>
    Public Function Capitalize(value As String) As String
      If String.IsNullOrEmpty(value) Then Return value
      Return Char.ToUpper(value(0)) & value.Substring(1)
    End Function

    ''' <summary>
    ''' One text naming a port, device and sensor setting, e.g. "COM1/00/19200/S1".
    ''' </summary>
    Public Function PySettingsToFormattedString(port As String, devadr As String, devbaud As Integer, senadr As String) As String
      Return String.Format("{0}/{1}/{2}/{3}", port, devadr, devbaud, senadr)
    End Function

  End Module
End Namespace
