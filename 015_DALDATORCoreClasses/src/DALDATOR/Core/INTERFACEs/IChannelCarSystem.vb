' Declares members only, so all behaviour and state come from the class that implements it.
' Callers reach one channel's range data, flags, sampling and drawing through this contract.
Imports DALDATOR.Core.Classes
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Structures

Namespace Global.DALDATOR.Core.INTERFACEs

    ''' <summary>
    ''' The car-system side of a trend channel: its samples, points, flags, X range modes and drawing.
    ''' </summary>
    Public Interface IChannelCarSystem
        ReadOnly Property RangeXforeColor() As Color
        ReadOnly Property RangeYforeColor() As Color
        ReadOnly Property RangeXstartDate() As Date
        ReadOnly Property RangeXdata() As ScalingData
        ReadOnly Property RangeYdata() As ScalingData
        ''' <summary>
        ''' The stepped and counted X modes are the only writable range settings here; the colours,
        ''' start date and scaling data are read-only.
        ''' </summary>
        Property RangeXstepped() As Boolean
        Property RangeXcounted() As Boolean
        ReadOnly Property Unique() As UniqueState

        Function ShowTotalClip() As Boolean
        ''' <summary>
        ''' userImage is ByRef, so an implementation may replace the caller's bitmap as well as
        ''' return one.
        ''' </summary>
        Function CopyClip(ByVal imageWidth As UShort, ByVal imageHeight As UShort, ByVal backGroundColor As Color, ByRef userImage As Bitmap) As Bitmap
        Sub DrawChannel()

        Property FlagVisible() As OsiFlagParam
        Property Flags() As OsiFlagCollection
        Property PointMarked() As Boolean

        Function GetMouseNeighborPointF() As OsiPointF
        Function GetMouseNeighborPointSample() As OsiSampleData
        Function GetRangeXminNeighborPointIndex() As Double
        Function GetRangeXmaxNeighborPointIndex() As Double
        ''' <summary>
        ''' Takes an X value in car-system units and returns the index as a Double, like the
        ''' range-limit variants.
        ''' </summary>
        Function GetNeighborPointIndex(ByVal xCarsys As Double) As Double
        Sub DrawMouseNeighborPoint()
        Sub DrawMouseNeighborPoint(ByVal format As String)
        Sub DrawMouseNeighborPoint(ByVal format As String, ByVal copyingClip As Boolean)
        ''' <summary>
        ''' The fullest overload: omitted arguments default to format "0" and copyingClip False.
        ''' </summary>
        Sub DrawMouseNeighborPoint(ByVal foreColor As Color, ByVal backGroundColor As Color, Optional ByVal format As String = "0", Optional ByVal copyingClip As Boolean = False)

        ''' <summary>
        ''' A sample is set either with an explicit date or, through one SetSample overload, with Y
        ''' alone.
        ''' </summary>
        Sub SpreadSample(ByVal sampleDate As Date, ByVal y As Single)
        Sub SetSample(ByVal y As Single)
        Sub SetSample(ByVal sampleDate As Date, ByVal y As Single)
        ReadOnly Property Point(ByVal index As Integer) As OsiPointF
        ''' <summary>
        ''' The second indexer adds the rangeXcounted and rangeXshift flags to the index.
        ''' </summary>
        ReadOnly Property Point(ByVal index As Integer, ByVal rangeXcounted As Boolean, ByVal rangeXshift As Boolean) As OsiPointF
    End Interface

End Namespace
