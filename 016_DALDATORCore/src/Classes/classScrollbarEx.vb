' Helpers that compute the usable value range of a WinForms ScrollBar, where the user can only
' reach Maximum minus LargeChange plus one, and tell whether the current value sits at either end.
Imports System.Windows.Forms

Namespace Classes

    Public Class ScrollbarEx
#Region "Members"
#Region "Properties"

#End Region
#Region "Methods"
        Public Shared Function MaximumCritical(ByVal scrollbarObj As ScrollBar) As Boolean
            Return scrollbarObj.Value >= GetValueMax(scrollbarObj)
        End Function

        Public Shared Function MaximumCritical(ByVal scrollbarObj As ScrollBar, ByVal offset As Integer) As Boolean
            ' The offset looks ahead: with a reachable maximum of 91, a value of 85 and an offset
            ' of 10 give 95, so this returns True before the bar reaches the end.
            Return scrollbarObj.Value + offset >= GetValueMax(scrollbarObj)
        End Function

        Public Shared Function MinimumCritical(ByVal scrollbarObj As ScrollBar) As Boolean
            ' Exact equality works here because Value cannot go below Minimum, while the upper
            ' test uses >= since code can set Value above the user-reachable maximum.
            Return scrollbarObj.Value = GetValueMin(scrollbarObj)
        End Function

        Public Shared Function GetValueMin(ByVal scrollbarObj As ScrollBar) As Integer
            Return GetValueMin(scrollbarObj.Minimum, scrollbarObj.Maximum)
        End Function

        Public Shared Function GetValueMax(ByVal scrollbarObj As ScrollBar) As Integer
            Return GetValueMax(scrollbarObj.Minimum, scrollbarObj.Maximum, scrollbarObj.LargeChange)
        End Function

        Public Shared Function GetLargChange(ByVal scrollbarObj As ScrollBar) As Integer
            Return GetLargChangeMax(scrollbarObj.Minimum, scrollbarObj.Maximum, scrollbarObj.Value)
        End Function

#End Region
#Region "Private Methods"
        Shared Function GetValueMin(ByVal minimum As Integer, ByVal maximum As Integer) As Integer
            Return If(minimum < maximum, minimum, maximum)
        End Function

        ''' <summary>
        ''' Example: Minimum 0, Maximum 100 and LargeChange 10 give 100 - 9 = 91. When the bounds
        ''' are swapped, the larger one, Minimum, is used; equal bounds give 0.
        ''' </summary>
        Shared Function GetValueMax(ByVal minimum As Integer, ByVal maximum As Integer, ByVal largChange As Integer) As Integer
            If minimum < maximum Then
                Return maximum - (largChange - 1)
            ElseIf minimum > maximum Then
                Return minimum - (largChange - 1)
            Else
                Return 0
            End If
        End Function

        ''' <summary>
        ''' Same shape as GetValueMax, but with the current value in place of LargeChange: bounds 0
        ''' to 100 and value 30 give 71; equal bounds give 1.
        ''' </summary>
        Shared Function GetLargChangeMax(ByVal minimum As Integer, ByVal maximum As Integer, ByVal value As Integer) As Integer
            If minimum < maximum Then
                Return maximum - (value - 1)
            ElseIf minimum > maximum Then
                Return minimum - (value - 1)
            Else
                Return 1
            End If
        End Function

#End Region
#End Region

    End Class

    ''' <summary>
    ''' Adds nothing to ScrollbarEx; its Shared members can also be called through this name.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Class HScrollbarEx : Inherits ScrollbarEx : End Class

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Class VScrollbarEx : Inherits ScrollbarEx : End Class

End Namespace
