' Integer and Double point pairs named S and T, converted to Point and PointF with S as X and T as
' Y.
Namespace Structures
<DebuggerNonUserCode(), DebuggerDisplay("S={S}; T={T}")> _
Public Structure STpoint
    Public T As Integer
    Public S As Integer

    ''' <summary>
    ''' Arguments come S first, so New STpoint(3, 7) gives S=3, T=7, and ToPoint gives (3, 7).
    ''' </summary>
    Public Sub New(vS As Integer, vT As Integer)
        T = vT
        S = vS
    End Sub

    Public Overloads Function ToString() As String
        Return "{S= " & S.ToString() & ", T= " & T.ToString() & "}"
    End Function

    ''' <summary>
    ''' Needs both coordinates nonzero, so (0, 5) and (5, 0) are both invalid.
    ''' </summary>
    Public Function IsValid() As Boolean
        Return S <> 0 AndAlso T <> 0
    End Function

    Public Function ToPoint() As Point
        Dim vPoint As New Point(S, T)
        Return vPoint
    End Function
End Structure

<DebuggerDisplay("Dbl: S={S}; T={T}"), DebuggerNonUserCode()> _
Public Structure STpointF
    Public T As Double
    Public S As Double

    Public Sub New(vS As Double, vT As Double)
        T = vT
        S = vS
    End Sub

    Public Shadows Function ToString() As String
        Return "{S= " & S.ToString() & ", T= " & T.ToString() & "}"
    End Function

    Public Function ToPointF() As PointF
        ' PointF holds Single values, so S and T are narrowed from Double.
        Dim vPointF As New PointF(S, T)
        Return vPointF
    End Function

    Public Function IsValid() As Boolean
        Return S <> 0 AndAlso T <> 0
    End Function
End Structure
End Namespace
