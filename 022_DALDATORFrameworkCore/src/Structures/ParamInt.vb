' ParamInt pairs an Int32 value with its allowed Range and prints both. RangeConverter lets
' property grids and other TypeDescriptor users turn text into a Range: it accepts strings in the
' Min=..., Max=... form and returns a Range unchanged when a Range is requested. Everything else
' falls back to ExpandableObjectConverter.
Namespace Structures
<System.Diagnostics.DebuggerNonUserCode> _
<System.ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))> _
<System.Diagnostics.DebuggerDisplay("{ToString}")> _
Public Structure ParamInt

#Region " Properties "

    Public value As Int32
    Public Range As Range

#End Region

#Region " Def "

    Public Sub New(ByVal value As Integer, ByVal vRange As Range)
        Me.value = value
        Me.Range = vRange
    End Sub

    Public Overloads Overrides Function ToString() As String
        ' Example: value 3 prints as value=3, Range= followed by the range's own ToString.
        Return String.Format("value={0}, Range={1}", value, Range.ToString)
    End Function

#End Region

End Structure

Public Class RangeConverter
    Inherits System.ComponentModel.ExpandableObjectConverter

    Public Overrides Function CanConvertFrom(context As System.ComponentModel.ITypeDescriptorContext, sourceType As System.Type) As Boolean
        ' Strings are accepted here because ConvertFrom parses them.
        If sourceType Is GetType(String) Then
            Return True
        End If

        Return MyBase.CanConvertFrom(context, sourceType)
    End Function

    Public Overrides Function CanConvertTo(context As System.ComponentModel.ITypeDescriptorContext, destinationType As System.Type) As Boolean
        ' Advertised so a Range can be requested as a Range; ConvertTo then returns it unchanged.
        If destinationType Is GetType(Range) Then
            Return True
        End If

        Return MyBase.CanConvertTo(context, destinationType)
    End Function

    ''' <summary>
    ''' A Range value asked for as a Range is returned as is; otherwise the result comes from the base converter.
    ''' </summary>
    Public Overrides Function ConvertTo([context] As System.ComponentModel.ITypeDescriptorContext, [culture] As System.Globalization.CultureInfo, [value] As Object, destinationType As System.Type) As Object

        If destinationType Is GetType(Integer) AndAlso TypeOf value Is Range Then
            Dim sizeStr As String = DirectCast(value, Range).ToString
        End If

        If destinationType Is GetType(Range) AndAlso TypeOf value Is Range Then
            Return value
        End If

        Return MyBase.ConvertTo([context], [culture], [value], destinationType)
    End Function

    ''' <summary>
    ''' Integer values pass through unchanged; a string is read as Range.ToString writes it, e.g.
    ''' "Min=1, Max=5, diff=4" (diff is ignored); everything else goes to the base converter.
    ''' </summary>
    Public Overrides Function ConvertFrom([context] As System.ComponentModel.ITypeDescriptorContext, [culture] As System.Globalization.CultureInfo, [value] As Object) As Object
        If TypeOf value Is Integer Then
            Return value
        End If
        If TypeOf value Is String Then
            ' Starts from a new Range, so a missing key keeps its default value and keys other
            ' than Min and Max are skipped.
            Dim r As New Range
            For Each part As String In DirectCast(value, String).Split(","c)
                Dim kv() As String = part.Split("="c)
                ' Each comma-separated part must contain exactly one =, otherwise the whole input
                ' is rejected: "Min=1, Max" fails on its second part.
                If kv.Length <> 2 Then Throw New FormatException(CStr(value))
                ' Integer.Parse reads the number using the given culture's format, and non-integer
                ' text such as 1.5 throws a FormatException.
                If String.Equals(kv(0).Trim, "Min", StringComparison.OrdinalIgnoreCase) Then r.Min = Integer.Parse(kv(1).Trim, culture)
                If String.Equals(kv(0).Trim, "Max", StringComparison.OrdinalIgnoreCase) Then r.Max = Integer.Parse(kv(1).Trim, culture)
            Next
            Return r
        End If
        Return MyBase.ConvertFrom([context], [culture], [value])
    End Function
End Class
End Namespace
