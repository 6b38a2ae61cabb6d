' Pairs a channel number with one sample, both read-only after construction; ToString joins the
' channel number with the sample's own text, which gives temperature and measuring time.
Option Explicit On
Option Strict On

Imports System.Diagnostics
Imports System.ComponentModel
Imports DALDATOR.Core.Helper

Namespace Classes
    <DebuggerNonUserCode()> _
    <DebuggerDisplay("{ToString}")> _
    <TypeConverter(GetType(ExpandableObjectConverter))> _
    Public Class i12ProgressData

        Public Sub New(ByVal deviceNr As Integer, ByVal sample As i12SampleData)
            Me.DeviceNr = deviceNr
            Me.Sample = sample
        End Sub

        Public Overrides Function ToString() As String
            ' A Nothing sample makes this call throw NullReferenceException.
            Return String.Format("{0} @{1}", DeviceNr, Sample.ToString)
        End Function

        Public ReadOnly DeviceNr As Integer
        Public ReadOnly Sample As i12SampleData
    End Class

End Namespace
