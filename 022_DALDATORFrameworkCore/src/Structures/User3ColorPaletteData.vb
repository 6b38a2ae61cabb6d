' Immutable set of palette settings: a color scheme index and three ranges for pyrometer, TMB and
' threshold. A value is changed only by building a new one with the copy constructors, which take
' every field from an existing value and replace either the index or one chosen range. Equality
' compares all four fields, and IsEmpty compares against the shared default value.
Namespace Structures
<System.Diagnostics.DebuggerNonUserCode> _
<System.Diagnostics.DebuggerDisplay("{ToString}")> _
Public Structure User3ColorPaletteData

#Region " Def "

    Sub New(ByVal vColorSchemaIndex As Integer, ByVal vPyrometerRange As Range, ByVal vTMB As Range, ByVal vThresholdRange As Range)
        ColorSchemaIndex = vColorSchemaIndex
        PyrometerRange = vPyrometerRange
        TMB = vTMB
        ThresholdRange = vThresholdRange
    End Sub

    Sub New(vUser3ColorPaletteData As User3ColorPaletteData, vColorSchemaIndex As Integer)
        ColorSchemaIndex = vColorSchemaIndex
        PyrometerRange = vUser3ColorPaletteData.PyrometerRange
        TMB = vUser3ColorPaletteData.TMB
        ThresholdRange = vUser3ColorPaletteData.ThresholdRange
    End Sub

    ''' <summary>
    ''' Copies all fields, then replaces the one range named by vRangeName; a name matching no Case
    ''' leaves an unchanged copy.
    ''' </summary>
    Sub New(vUser3ColorPaletteData As User3ColorPaletteData, vRange As Range, vRangeName As Enums.User3ColorPaletteDataInputRangeName)
        ColorSchemaIndex = vUser3ColorPaletteData.ColorSchemaIndex
        PyrometerRange = vUser3ColorPaletteData.PyrometerRange
        TMB = vUser3ColorPaletteData.TMB
        ThresholdRange = vUser3ColorPaletteData.ThresholdRange
        Select Case vRangeName
            Case Enums.User3ColorPaletteDataInputRangeName.Pyrometer
                PyrometerRange = vRange
            Case Enums.User3ColorPaletteDataInputRangeName.TMB
                TMB = vRange
            Case Enums.User3ColorPaletteDataInputRangeName.Threshold
                ThresholdRange = vRange
        End Select
    End Sub


#End Region

    Public ReadOnly ColorSchemaIndex As Integer
    Public ReadOnly PyrometerRange As Range
    Public ReadOnly TMB As Range
    Public ReadOnly ThresholdRange As Range

    ''' <summary>
    ''' Not assigned in this structure, so it holds the default: index 0 and default ranges.
    ''' </summary>
    Public Shared Empty As User3ColorPaletteData

    Public ReadOnly Property IsEmpty As Boolean
        Get
            Return Me = Empty
        End Get
    End Property

    Public Shared Operator =(ByVal obj1 As User3ColorPaletteData, obj2 As User3ColorPaletteData) As Boolean
        ' Each range is compared with Range's own = operator.
        Return obj1.ColorSchemaIndex = obj2.ColorSchemaIndex AndAlso obj1.PyrometerRange = obj2.PyrometerRange AndAlso obj1.TMB = obj2.TMB AndAlso obj1.ThresholdRange = obj2.ThresholdRange
    End Operator

    Public Shared Operator <>(ByVal obj1 As User3ColorPaletteData, obj2 As User3ColorPaletteData) As Boolean
        Return Not (obj1 = obj2)
    End Operator

    Public Overloads Overrides Function ToString() As String
        ' Example: index 2 prints as i=2; p=...; TMB=...; th=..., with each range's own ToString.
        Return String.Format("i={0}; p={1}; TMB={2}; th={3}", ColorSchemaIndex, PyrometerRange.ToString, TMB.ToString, ThresholdRange.ToString)
    End Function

End Structure
End Namespace
