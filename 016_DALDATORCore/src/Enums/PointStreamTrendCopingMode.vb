' Copy modes numbered 0 to 2; two further names alias ClipboardCopy and PrintDocumentCopy.
Namespace Enums
Public Enum PointStreamTrendCopingMode
    None
    ClipboardCopy
    PrintDocumentCopy
    SingelCopyClip = ClipboardCopy
    PagedCopyClipPrint = PrintDocumentCopy
End Enum
End Namespace
