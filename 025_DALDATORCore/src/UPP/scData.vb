' Holds the device's hardware configuration as parsed from the answer to the "sc" command. Each of
' the first 13 characters of the answer fills one field in order: three counts, seven flags, the
' hardware variant, and two reserved flags.
Namespace UPP
Public Class scData : Inherits uppData_nCharsValue
    Public OutCnt As Integer
    Public Sp1Cnt As Integer
    Public PwmCnt As Integer
    Public bLCD As Boolean
    Public bRS As Boolean
    Public bPN As Boolean
    Public bPB As Boolean
    Public bEC As Boolean
    Public bET As Boolean
    Public bFE As Boolean
    Public Enum Hardware_Variant
        KONVBOX = 0
        ANALOG1A = 1
        ANALOG1B = 2
        ANALOG8 = 3
        USB = 4
    End Enum
    Public HwVariant As Hardware_Variant
    Public ReadOnly Property HwVariant_ANALOG1() As Boolean
        Get
            Return HwVariant = Hardware_Variant.ANALOG1A OrElse HwVariant = Hardware_Variant.ANALOG1B
        End Get
    End Property
    Public ReadOnly Property HwVariant_ANALOG8() As Boolean
        Get
            Return HwVariant = Hardware_Variant.ANALOG8
        End Get
    End Property
    Public bRESERVIERT1 As Boolean
    Public bRESERVIERT2 As Boolean
    Sub New()
        MyBase.New(0, Enums.UppRangeCoding.None)
    End Sub
    Protected Friend Overrides Function doParse(answer As String, sLength As Integer) As Object
        ' Short answers are padded with "0" to 13 characters so every Mid call finds a character;
        ' missing trailing entries read as 0 or False, e.g. "21" becomes "2100000000000".
        Do Until answer.Length >= 13
            answer &= "0"
        Loop
        ' Each single character is converted implicitly: digits become counts and the
        ' Hardware_Variant value, and for the flags "0" reads as False and other digits as True.
        OutCnt = Mid(answer, 1, 1)
        Sp1Cnt = Mid(answer, 2, 1)
        PwmCnt = Mid(answer, 3, 1)
        bLCD = Mid(answer, 4, 1)
        bRS = Mid(answer, 5, 1)
        bPN = Mid(answer, 6, 1)
        bPB = Mid(answer, 7, 1)
        bEC = Mid(answer, 8, 1)
        bET = Mid(answer, 9, 1)
        bFE = Mid(answer, 10, 1)
        HwVariant = Mid(answer, 11, 1)
        bRESERVIERT1 = Mid(answer, 12, 1)
        bRESERVIERT2 = Mid(answer, 13, 1)
        Return answer
    End Function
    Public Overrides ReadOnly Property CMD As String
        Get
            Return "sc"
        End Get
    End Property

End Class
End Namespace
