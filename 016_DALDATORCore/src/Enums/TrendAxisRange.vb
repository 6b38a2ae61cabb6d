' Lists axis range modes for trends, and each mode carries display text through its Description
' attribute. The values are standalone codes, not combinable flags: YFixed Or XFixed gives 6,
' which is XFixed, not XYFixed (10).
Imports System.ComponentModel

Namespace Enums

    Public Enum TrendAxisRange As Integer
        <Description("Mode Off")> Off = 0

        <Description("Y Default")> YDefault = 1
        <Description("Y Fixed")> YFixed = 2
        <Description("Y Shift")> YShift = 4

        <Description("X Default")> XDefault = 5
        <Description("X Fixed")> XFixed = 6
        <Description("X Shift")> XShift = 8

        <Description("X Y Fixed")> XYFixed = 10
        <Description("X Y Default")> XYDefault = 16
        <Description("X Y Shift")> XYShift = 20

    End Enum

End Namespace
