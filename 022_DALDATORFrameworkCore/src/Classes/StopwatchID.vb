' Adds an owner ID to StopwatchEx. Start records the ID only when the watch is idle, and once the
' watch runs, only Stop or Reset with the same ID affect it; ForceStop bypasses that check. The
' ByRef overloads pass a busy flag back to the caller: Start sets it True, and it is cleared when
' the owning ID stops the watch.
Imports DALDATOR.Framework.Core.INTERFACEs

Namespace Classes

    <ComponentModel.TypeConverter(GetType(ComponentModel.ExpandableObjectConverter))>
    <DebuggerDisplay("{ToString}")>
    Public Class StopwatchID
        Inherits StopwatchEx
        Implements IStopwatchID

        Private _vLockID As String
        Private _vIsBusyRef As Boolean

        Public Sub New()
        End Sub

        ''' <summary>
        ''' The caller's flag becomes True even if the watch was already running and Start(vID)
        ''' changed nothing.
        ''' </summary>
        Public Overloads Sub Start(ByVal vID As String, ByRef vIsBusyRef As Boolean)
            Start(vID)
            vIsBusyRef = True
            _vIsBusyRef = vIsBusyRef
        End Sub

        ''' <summary>
        ''' While running, any call is ignored, so another ID cannot take over. A null or empty ID
        ''' throws only when the watch is idle.
        ''' </summary>
        Public Overloads Sub Start(ByVal vID As String)
            If Not IsRunning Then
                If Not String.IsNullOrEmpty(vID) Then
                    MyBase.Start()
                    _vLockID = vID
                Else
                    Throw New Exception("Bad start Stopwatch ID")
                End If
            End If
        End Sub

        Public Overloads Sub Reset(ByVal vID As String)
            If Not IsRunning OrElse _vLockID = vID Then MyBase.Reset()
        End Sub

        Public Function ForceStop() As Long
            If IsRunning Then
                If Not String.IsNullOrEmpty(LockID) Then
                    Return [Stop](LockID)
                Else
                    Return [Stop]()
                End If
            Else
                Return ElapsedMilliseconds
            End If
        End Function

        ''' <summary>
        ''' With a different ID the watch keeps running and the elapsed milliseconds are returned.
        ''' _vLockID is never cleared, so ToString keeps showing the last owner.
        ''' </summary>
        Public Overloads Function [Stop](ByVal vID As String) As Long
            If IsRunning AndAlso _vLockID = vID Then
                _vIsBusyRef = False
                Return MyBase.Stop()
            Else
                Return ElapsedMilliseconds
            End If
        End Function

        ''' <summary>
        ''' Takes the flag that Start set: it is cleared once this ID stops the watch.
        ''' </summary>
        Public Overloads Function [Stop](ByVal vID As String, ByRef vIsBusyRef As Boolean) As Long
            Dim vElapsed As Long = [Stop](vID)
            vIsBusyRef = _vIsBusyRef
            Return vElapsed
        End Function

        Public ReadOnly Property LockID As String
            Get
                Return _vLockID
            End Get
        End Property

        Public Overrides Function ToString() As String
            If String.IsNullOrEmpty(LockID) Then
                Return MyBase.ToString().Replace("}", "; ID=null}")
            Else
                Return MyBase.ToString().Replace("}", "; ID=" & LockID & "}")
            End If
        End Function

    End Class

End Namespace
