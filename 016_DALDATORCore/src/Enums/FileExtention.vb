Namespace Enums
Public Enum FileExtention
    ''' <summary>
    ''' All is 1, a value of its own, not a combination of the others.
    ''' </summary>
    Unknown
    All
    RoiProj
    Avi
    TiR
    TiD
    Zip
    Exe
    i12      'DANGER: SHOULD ONLY BE IN HERE
    i14      'DANGER: SHOULD ONLY BE IN HERE
End Enum
End Namespace
