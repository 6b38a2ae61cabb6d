' Tracks a progress value against a maximum and publishes it as a whole-number percentage. Callers
' set the maximum first, then report values through SetValue. Each SetValue recomputes the
' percentage and raises _ProgressChanged synchronously, passing the percentage and any attached
' data object. Changing the maximum resets the value to 0.
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Classes

Namespace Classes
Public Class ProgressData
    Implements IDisposableEx

    Public Event _ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs)

    Sub New()

    End Sub

    ''' <summary>
    ''' If maximum is 0, SetMaximum returns at once because the field already holds 0, so no event
    ''' is raised.
    ''' </summary>
    Public Sub New(maximum As Integer)
        Call SetMaximum(maximum)
    End Sub

#Region "INCLUDE: IDisposable implementation"
    Private _IsDisposed As Boolean

    Public ReadOnly Property IsDisposed As Boolean Implements IDisposableEx.IsDisposed
        Get
            Return _IsDisposed
        End Get
    End Property

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If (Not Me._IsDisposed) Then
            If disposing Then
                ' Resets the numeric fields to 0 and drops the data reference, but event
                ' subscribers stay attached.
                _Maximum = Nothing
                _Value = Nothing
                _Percentage = Nothing
                _Data = Nothing
            End If
        End If
        Me._IsDisposed = True
    End Sub

#Region " IDisposable Support "

    Public Sub Dispose() Implements IDisposableEx.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub


#End Region
#End Region

    Friend _Maximum As Integer
    Friend _Value As Integer
    Friend _Percentage As Integer
    Friend _Data As Object

    Public Sub SetMaximum(ByVal value As Integer)
        ' An unchanged maximum leaves value and data as they are and raises no event.
        If (_Maximum = value) Then
            Return
        End If
        _Maximum = value
        Call SetValue(Nothing)

    End Sub

    Public Sub SetValue(ByVal value As Integer)
        Call SetValue(value, Nothing)
    End Sub

    ''' <summary>
    ''' The value is stored and the event is raised even when it equals the current one, so repeated
    ''' reports still notify listeners.
    ''' </summary>
    Public Sub SetValue(ByVal value As Integer, ByVal data As Object)
        If (_Value = value) Then

        End If
        _Value = value
        _Data = data

        Call SetPercentage()
    End Sub

    Protected Sub SetPercentage()
        ' A maximum of 0 yields 0 percent instead of dividing by zero.
        If (_Maximum = Nothing) Then
            _Percentage = Nothing
        Else
            ' The / operator divides as Double, and the result is rounded on conversion to
            ' Integer: value 2 of maximum 3 gives 66.67, stored as 67. There is no upper clamp, so
            ' value 5 of maximum 4 gives 125.
            _Percentage = ((_Value / _Maximum) * 100)
        End If

        OnProgressChanged(New System.ComponentModel.ProgressChangedEventArgs(_Percentage, _Data))
    End Sub

    Protected Overridable Sub OnProgressChanged(e As System.ComponentModel.ProgressChangedEventArgs)
        RaiseEvent _ProgressChanged(Me, e)
    End Sub

    Public ReadOnly Property Maximum As Integer
        Get
            Return _Maximum
        End Get
    End Property

    Public ReadOnly Property Value As Integer
        Get
            Return _Value
        End Get
    End Property

    Public ReadOnly Property Data As Object
        Get
            Return _Data
        End Get
    End Property

    Public ReadOnly Property Percentage As Integer
        Get
            Return _Percentage
        End Get
    End Property

End Class
End Namespace
