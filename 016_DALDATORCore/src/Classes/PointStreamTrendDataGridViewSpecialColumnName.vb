' Supplies the fixed column names for a point-stream trend grid. Each read-only property returns
' the name of the same-named member of the Enums.PointStreamTrendDataGridViewSpecialColumnName
' enum, captured once per instance when its backing field is initialized. Because the text comes
' from the enum member's ToString, a column looked up by this name and one looked up by the enum
' member always agree, and renaming an enum member renames the column.
Imports DALDATOR.Core.Enums

Namespace Classes
''' <summary>
''' This class has the same name as the enum it reads from. Inside the class that bare name would
''' resolve to the class itself, so every field initializer reaches the enum through the
''' Global-qualified path.
''' </summary>
Public Class PointStreamTrendDataGridViewSpecialColumnName

    ''' <summary>
    ''' ToString on a defined enum member yields the member's identifier, so this field holds the
    ''' text ChannelVisible. Every field below follows the same pattern with its own member.
    ''' </summary>
    Private _ChannelVisible As String = Global.DALDATOR.Core.Enums.PointStreamTrendDataGridViewSpecialColumnName.ChannelVisible.ToString
    Public ReadOnly Property ChannelVisible As String
        <DebuggerNonUserCode()> Get
            Return _ChannelVisible
        End Get
    End Property
    Private _ChannelNumber As String = Global.DALDATOR.Core.Enums.PointStreamTrendDataGridViewSpecialColumnName.ChannelNumber.ToString
    Public ReadOnly Property ChannelNumber As String
        <DebuggerNonUserCode()> Get
            Return _ChannelNumber
        End Get
    End Property
    Private _ChannelName As String = Global.DALDATOR.Core.Enums.PointStreamTrendDataGridViewSpecialColumnName.ChannelName.ToString
    Public ReadOnly Property ChannelName As String
        <DebuggerNonUserCode()> Get
            Return _ChannelName
        End Get
    End Property
    Private _ChannelColor As String = Global.DALDATOR.Core.Enums.PointStreamTrendDataGridViewSpecialColumnName.ChannelColor.ToString
    Public ReadOnly Property ChannelColor As String
        <DebuggerNonUserCode()> Get
            Return _ChannelColor
        End Get
    End Property
    Private _ScalingFrom As String = Global.DALDATOR.Core.Enums.PointStreamTrendDataGridViewSpecialColumnName.ScalingFrom.ToString
    Public ReadOnly Property ScalingFrom As String
        <DebuggerNonUserCode()> Get
            Return _ScalingFrom
        End Get
    End Property
    Private _ScalingTo As String = Global.DALDATOR.Core.Enums.PointStreamTrendDataGridViewSpecialColumnName.ScalingTo.ToString
    Public ReadOnly Property ScalingTo As String
        <DebuggerNonUserCode()> Get
            Return _ScalingTo
        End Get
    End Property

    Private _SampleNr As String = Global.DALDATOR.Core.Enums.PointStreamTrendDataGridViewSpecialColumnName.SampleNr.ToString
    Public ReadOnly Property SampleNr() As String
        <DebuggerNonUserCode()> Get
            Return _SampleNr
        End Get
    End Property
    Private _tDelta As String = Global.DALDATOR.Core.Enums.PointStreamTrendDataGridViewSpecialColumnName.tDelta.ToString
    Public ReadOnly Property tDelta() As String
        <DebuggerNonUserCode()> Get
            Return _tDelta
        End Get
    End Property
    Private _SampleDate As String = Global.DALDATOR.Core.Enums.PointStreamTrendDataGridViewSpecialColumnName.SampleDate.ToString
    Public ReadOnly Property SampleDate() As String
        <DebuggerNonUserCode()> Get
            Return _SampleDate
        End Get
    End Property
    Private _SampleValue As String = Global.DALDATOR.Core.Enums.PointStreamTrendDataGridViewSpecialColumnName.SampleValue.ToString
    Public ReadOnly Property SampleValue() As String
        <DebuggerNonUserCode()> Get
            Return _SampleValue
        End Get
    End Property

    Private _Comment As String = Global.DALDATOR.Core.Enums.PointStreamTrendDataGridViewSpecialColumnName.Comment.ToString
    Public ReadOnly Property Comment() As String
        <DebuggerNonUserCode()> Get
            Return _Comment
        End Get
    End Property

End Class
End Namespace
