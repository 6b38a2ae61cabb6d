' Pairs a timestamp with a single-precision reading, with both fields readable and writable
' through properties. Its text form adds the milliseconds, and its equality operators compare both
' the date and the value.
Imports DALDATOR.Core.Classes

Namespace Structures
<System.Diagnostics.DebuggerNonUserCode()> _
<System.Diagnostics.DebuggerDisplay("{ToString}")> _
Public Structure OsiDateSample

    Private _date As Date
    Private _value As Single

    Public Sub New(ByVal [date] As Date, ByVal value As Single)
        _date = [date]
        _value = value
    End Sub

    Public Overrides Function ToString() As String
        ' The default Date text carries no milliseconds, so they are appended padded to three
        ' digits; for example, 7 ms shows as 007.
        Return String.Format("date={0}, value={1}", _date.ToString & " " & _date.Millisecond.ToString("000"), Value)
    End Function

    Public Property [Date]() As Date
        Get
            Return _date
        End Get
        Set(ByVal vDate As Date)
            _date = vDate
        End Set
    End Property

    Public Property Value() As Single
        Get
            Return _value
        End Get
        Set(ByVal vValue As Single)
            _value = vValue
        End Set
    End Property

    Public Shared Operator =(ByVal obj1 As OsiDateSample, ByVal obj2 As OsiDateSample) As Boolean
        ' A NaN value never compares equal, so a sample holding NaN fails the value test and is
        ' unequal even to an identical copy.
        If obj1.[Date] = obj2.Date Then
            If obj1.Value = obj2.Value Then
                If Single.IsNaN(obj1.Value) AndAlso Not Single.IsNaN(obj2.Value) Then
                    Return False
                ElseIf Single.IsNaN(obj2.Value) AndAlso Not Single.IsNaN(obj1.Value) Then
                    Return False
                Else
                    Return True
                End If
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Operator

    Public Shared Operator <>(ByVal obj1 As OsiDateSample, ByVal obj2 As OsiDateSample) As Boolean
        Return Not obj1 = obj2
    End Operator

End Structure
End Namespace
