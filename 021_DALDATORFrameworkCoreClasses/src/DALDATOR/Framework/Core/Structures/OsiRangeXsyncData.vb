' Snapshots a channel's X-axis range, zoom range, shift and start date into one value.
Imports DALDATOR.Framework.Core.INTERFACEs

Namespace DALDATOR.Framework.Core.Structures

    <DebuggerNonUserCode>
    Public Structure OsiRangeXsyncData
        Public RangeX As RangeF
        Public RangeXzoom As RangeF
        Public RangeXshift As Double
        Public RangeXstartDate As Date

        Public Sub New(channel As IOsiChannel)
            MyClass.New()

            RangeX = channel.RangeX
            RangeXzoom = channel.RangeXzoom
            RangeXshift = channel.RangeXshift
            RangeXstartDate = channel.RangeXstartDate
            ' Both ranges are stored shifted by the negated RangeXshift, while RangeXshift itself
            ' keeps the channel's value.
            RangeX = RangeX.Shift(-RangeXshift)
            RangeXzoom = RangeXzoom.Shift(-RangeXshift)
        End Sub
    End Structure

End Namespace
