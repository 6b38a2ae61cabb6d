Imports System.ComponentModel
Imports DALDATOR.Framework.Core.Converters

Namespace Classes
<DebuggerDisplay("{ToString}")> _
<TypeConverter(GetType(ExpandableObjectConverter))> _
<DebuggerNonUserCode()> _
Public Class i12ProgressData

    ''' <summary>
    ''' which channel filled the buffer?
    ''' </summary>
    Public ReadOnly DeviceNr As Integer
    ''' <summary>
    ''' which value filled the buffer for each DeviceNr
    ''' </summary>
    Public ReadOnly Sample As i12SampleData

    Public Sub New(ByVal deviceNr As Integer, _
                   ByVal sample As i12SampleData)
        Me.DeviceNr = deviceNr
        Me.Sample = sample
    End Sub


    Public Overrides Function ToString() As String
        ' Sample must not be Nothing here, or ToString throws.
        Return String.Format("{0} @{1}", DeviceNr, Sample.ToString)
    End Function
End Class
End Namespace
