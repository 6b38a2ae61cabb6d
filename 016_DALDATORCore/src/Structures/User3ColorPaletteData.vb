' Immutable settings for a three-color palette: a color scheme index plus pyrometer, TMB and
' threshold ranges. A new value is built from scratch, from another value with a new index, or
' from another value with one named range replaced. Equality compares all four fields, and IsEmpty
' compares against the all-default Empty value.
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Classes.LUTsT
Imports DALDATOR.Core.Classes.Pyrometry
Imports System.Windows.Forms
Imports DALDATOR.Core.Classes.Xml
Imports System.Xml.Serialization
Imports System.ComponentModel
Imports System.Drawing.Design

Namespace Structures
<DebuggerDisplay("{ToString}"), DebuggerNonUserCode()> _
Public Structure User3ColorPaletteData

    ''' <summary>
    ''' Assigning Nothing gives every field its default, so Empty has index 0 and default ranges.
    ''' </summary>
    Public Shared Empty As User3ColorPaletteData = Nothing


    Public ReadOnly ColorSchemaIndex As Integer
    Public ReadOnly PyrometerRange As DALDATOR.Core.Structures.Range
    Public ReadOnly TMB As DALDATOR.Core.Structures.Range
    Public ReadOnly ThresholdRange As DALDATOR.Core.Structures.Range




    Public Sub New(vColorSchemaIndex As Integer, vPyrometerRange As DALDATOR.Core.Structures.Range, ByVal vTMB As DALDATOR.Core.Structures.Range, vThresholdRange As DALDATOR.Core.Structures.Range)
        ColorSchemaIndex = vColorSchemaIndex
        PyrometerRange = vPyrometerRange
        TMB = vTMB
        ThresholdRange = vThresholdRange
    End Sub

    Public Sub New(vUser3ColorPaletteData As User3ColorPaletteData, vColorSchemaIndex As Integer)
        ColorSchemaIndex = vColorSchemaIndex
        PyrometerRange = vUser3ColorPaletteData.PyrometerRange
        TMB = vUser3ColorPaletteData.TMB
        ThresholdRange = vUser3ColorPaletteData.ThresholdRange
    End Sub

    ''' <summary>
    ''' Copies all four fields first, then overwrites only the range named by vRangeName. A name not
    ''' handled below leaves the copy unchanged.
    ''' </summary>
    Public Sub New(vUser3ColorPaletteData As User3ColorPaletteData, vRange As DALDATOR.Core.Structures.Range, vRangeName As User3ColorPaletteDataInputRangeName)
        ColorSchemaIndex = vUser3ColorPaletteData.ColorSchemaIndex
        PyrometerRange = vUser3ColorPaletteData.PyrometerRange
        TMB = vUser3ColorPaletteData.TMB
        ThresholdRange = vUser3ColorPaletteData.ThresholdRange
        Select Case vRangeName
            Case User3ColorPaletteDataInputRangeName.Pyrometer
                PyrometerRange = vRange
            Case User3ColorPaletteDataInputRangeName.TMB
                TMB = vRange
            Case User3ColorPaletteDataInputRangeName.Threshold
                ThresholdRange = vRange
        End Select
    End Sub

    ''' <summary>
    ''' True for any value equal field by field to Empty, so an explicitly built value with index 0
    ''' and default ranges also counts as empty.
    ''' </summary>
    Public ReadOnly Property IsEmpty As Boolean
        Get
            Return Me = Empty
        End Get
    End Property

    Public Shared Operator =(obj1 As User3ColorPaletteData, obj2 As User3ColorPaletteData) As Boolean
        ' Ranges are compared with Range's own = operator, and AndAlso stops at the first
        ' mismatch.
        Return obj1.ColorSchemaIndex = obj2.ColorSchemaIndex AndAlso _
        obj1.PyrometerRange = obj2.PyrometerRange AndAlso _
        obj1.TMB = obj2.TMB AndAlso _
        obj1.ThresholdRange = obj2.ThresholdRange
    End Operator

    Public Shared Operator <>(obj1 As User3ColorPaletteData, obj2 As User3ColorPaletteData) As Boolean
        Return Not (obj1 = obj2)
    End Operator

    Public Overrides Function ToString() As String
        ' For example, index 2 gives "i=2; p=...; TMB=...; th=...", with each range in its own
        ' ToString form.
        Return String.Format("i={0}; p={1}; TMB={2}; th={3}", ColorSchemaIndex, PyrometerRange.ToString(), TMB.ToString(), ThresholdRange.ToString())
    End Function

End Structure
End Namespace
