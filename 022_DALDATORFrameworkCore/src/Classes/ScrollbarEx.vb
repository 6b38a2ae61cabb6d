' Tests a WinForms ScrollBar's Value against the highest value a user can reach, which is Maximum
' minus LargeChange plus one, and against its minimum. Bounds may be given in either order.
Imports System.Windows.Forms

Namespace Classes
Public Class ScrollbarEx

    Public Shared Function MaximumCritical(scrollbarObj As ScrollBar) As Boolean
        Return scrollbarObj.Value >= GetValueMax(scrollbarObj)
    End Function

    ''' <summary>
    ''' Checks whether moving by offset would reach or pass the reachable top.
    ''' </summary>
    Public Shared Function MaximumCritical(scrollbarObj As ScrollBar, offset As Integer) As Boolean
        Return scrollbarObj.Value + offset >= GetValueMax(scrollbarObj)
    End Function

    Public Shared Function MinimumCritical(scrollbarObj As ScrollBar) As Boolean
        Return scrollbarObj.Value = GetValueMin(scrollbarObj)
    End Function


    Public Shared Function GetValueMin(scrollbarObj As ScrollBar) As Integer
        Return GetValueMin(scrollbarObj.Minimum, scrollbarObj.Maximum)
    End Function

    Public Shared Function GetValueMax(scrollbarObj As ScrollBar) As Integer
        Return GetValueMax(scrollbarObj.Minimum, scrollbarObj.Maximum, scrollbarObj.LargeChange)
    End Function

    Public Shared Function GetLargChange(scrollbarObj As ScrollBar) As Integer
        Return GetLargChangeMax(scrollbarObj.Minimum, scrollbarObj.Maximum, scrollbarObj.Value)
    End Function


    Public Shared Function GetValueMin(minimum As Integer, maximum As Integer) As Integer
        If minimum < maximum Then
            Return minimum
        Else
            Return maximum
        End If
    End Function

    ''' <summary>
    ''' With minimum 0, maximum 100 and LargeChange 10, the reachable top is 91. Reversed bounds use
    ''' minimum as the top, and equal bounds give 0.
    ''' </summary>
    Public Shared Function GetValueMax(minimum As Integer, maximum As Integer, largChange As Integer) As Integer
        If minimum < maximum Then
            Return maximum - (largChange - 1)
        ElseIf minimum > maximum Then
            Return minimum - (largChange - 1)
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Solves the same formula for the LargeChange that would make value the reachable top: 0 to
    ''' 100 with value 91 gives 10. Equal bounds give 1.
    ''' </summary>
    Public Shared Function GetLargChangeMax(minimum As Integer, maximum As Integer, value As Integer) As Integer
        If minimum < maximum Then
            Return maximum - (value - 1)
        ElseIf minimum > maximum Then
            Return minimum - (value - 1)
        Else
            Return 1
        End If
    End Function

End Class
End Namespace
