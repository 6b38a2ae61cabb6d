Namespace Enums

    ''' <summary>
    ''' The part of DALDATORTrackBarDoubleControl that is selected: none, one of its two thumbs, or the
    ''' strip between them.
    ''' </summary>
    Public Enum THUMBs
        NONE
        THUMB_Low
        THUMB_High
        THUMB_Difference
    End Enum

    ''' <summary>
    ''' How DALDATORTrackBarDoubleControl is drawn.
    ''' </summary>
    Public Enum TrackBarDrawnStyle
        CoveredOutlined
        Trackbutton
        ThumbOnSides
    End Enum

End Namespace
