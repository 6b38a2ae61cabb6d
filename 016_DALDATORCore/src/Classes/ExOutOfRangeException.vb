' A range error that passes the parameter name to ArgumentOutOfRangeException. It builds a message
' from the current value or range and the allowed range, using each structure's ToString.
Namespace Classes

  <DebuggerNonUserCode> Public Class ExOutOfRangeException : Inherits System.ArgumentOutOfRangeException : Implements INTERFACEs.IException

#Region " -=< Construction >= "

    'Returns a OutOfRangeException instance.
    Public Sub New(ByVal vParamName As String, ByVal vCurValue As String, ByVal vWantedRange As Structures.RangeF)
      ' For example, name "Gain" and value "12", with an allowed range whose ToString gives R,
      ' produce "Gain '12' is out of ligal range 'R'".
      MyBase.New(vParamName, vParamName & " '" & vCurValue & "' is out of ligal range '" & vWantedRange.ToString & "'")
    End Sub

    'Returns a OutOfRangeException instance.
    Public Sub New(ByVal vParamName As String, ByVal vCurRange As Structures.Range, ByVal vWantedRange As Structures.RangeF)
      ' The four formatted overloads differ only in the types they take. The current side is a
      ' string or a Range, and the allowed side is a Range or a RangeF.
      MyBase.New(vParamName, vParamName & " '" & vCurRange.ToString & "' is out of ligal range '" & vWantedRange.ToString & "'")
    End Sub

    'Returns a OutOfRangeException instance.
    Public Sub New(ByVal vParamName As String, ByVal vCurValue As String, ByVal vWantedRange As Structures.Range)
      MyBase.New(vParamName, vParamName & " '" & vCurValue & "' is out of ligal range '" & vWantedRange.ToString & "'")
    End Sub

    'Returns a OutOfRangeException instance.
    Public Sub New(ByVal vParamName As String, ByVal vCurRange As Structures.Range, ByVal vWantedRange As Structures.Range)
      MyBase.New(vParamName, vParamName & " '" & vCurRange.ToString & "' is out of ligal range '" & vWantedRange.ToString & "'")
    End Sub

    'Returns a OutOfRangeException instance.
    Public Sub New(ByVal vParamName As String, ByVal vMessage As String)
      ' The message is used verbatim. As with every overload, the base class still adds the
      ' parameter name to the Message it reports.
      MyBase.New(vParamName, vMessage)
    End Sub

#End Region


  End Class

End Namespace
