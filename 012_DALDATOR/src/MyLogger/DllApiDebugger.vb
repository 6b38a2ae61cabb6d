Namespace MyLogger
  ''' <summary>
  ''' Debug log of the API and the device layers, written to the trace listeners with the filter as
  ''' category. Filters not in Enabled are not written.
  ''' </summary>
  Public Module DllApiDebugger

    Public Enum Filter
      General
      Debug
      Info
      DiscoverModule
      OpenAndClosePort
      Timing
      Filter7
    End Enum

    Public Enabled As New List(Of Filter)([Enum].GetValues(GetType(Filter)))

    Public Sub WriteLine(text As String)
      WriteLine(Filter.General, "{0}", text)
    End Sub

    Public Sub WriteLine(category As Filter, format As String, ParamArray args() As Object)
      If Not Enabled.Contains(category) Then Return
      Trace.WriteLine(String.Format(format, args), category.ToString)
    End Sub

  End Module
End Namespace
