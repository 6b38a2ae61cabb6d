' Frame recording codecs, implicitly numbered from 0 (Avi_FLV1) to 9 (Thermo).
Namespace Enums
Public Enum FrameRecordCodec
    Avi_FLV1
    Avi_H263P
    Avi_MPEG2
    Avi_MPEG4
    Avi_MSMPEG4v2
    Avi_MSMPEG4v3
    Raw
    Avi_WMV1
    Avi_WMV2
    Thermo
End Enum
End Namespace
