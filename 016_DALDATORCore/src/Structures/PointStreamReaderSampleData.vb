' Carries one read-only sample from a point stream: the channel count, the channel number, the
' sample number, the sample date and its value, all set once by the constructor. The TypeConverter
' attribute lets a property grid expand the structure into these five read-only values.
Namespace Structures

<System.Diagnostics.DebuggerDisplay("{ToString}")> _
<System.ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))> _
<System.Diagnostics.DebuggerNonUserCode()> _
Public Structure PointStreamReaderSampleData

    ''' <summary>
    ''' No range checks are made, so a channel number beyond the channel count is stored as given.
    ''' </summary>
    Public Sub New(ByVal channelCount As Integer, ByVal channelNr As Integer, ByVal sampleNr As Integer, ByVal sampleDate As Date, ByVal sampleValue As Single)
        _channelCount = channelCount
        _channelNr = channelNr
        _sampleNr = sampleNr
        _sampleDate = sampleDate
        _sampleValue = sampleValue
    End Sub

    Private _channelCount As Integer
    Private _channelNr As Integer
    Private _sampleNr As Integer
    Private _sampleDate As Date
    Private _sampleValue As Single

    Public ReadOnly Property ChannelCount() As Integer
        Get
            Return _channelCount
        End Get
    End Property
    Public ReadOnly Property ChannelNr() As Integer
        Get
            Return _channelNr
        End Get
    End Property
    Public ReadOnly Property SampleNr() As Integer
        Get
            Return _sampleNr
        End Get
    End Property
    Public ReadOnly Property SampleDate() As Date
        Get
            Return _sampleDate
        End Get
    End Property
    Public ReadOnly Property SampleValue() As Single
        Get
            Return _sampleValue
        End Get
    End Property

End Structure

End Namespace
