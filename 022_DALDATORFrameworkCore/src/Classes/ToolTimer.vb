' Timer that polls on behalf of one UI object. It forwards a tick only when that object exists, is
' not disposed and is visible; for a ToolStripItem its owner strip and top-level form must also
' pass these checks, and for a Control its top-level form must. The first instance hooks
' Application.Idle once for all instances, and a shared Stopwatch times the gap between idle
' events, exposed as Idle.
Namespace Classes
Public NotInheritable Class ToolTimer
    Inherits Timer
    Private _obj As Object
    Sub New(ByVal obj As Object)
        Me._obj = obj
        ' The shared flag keeps later instances from adding a second Idle handler.
        If ToolTimer._IdleDelegateSet Then Exit Sub
        AddHandler Application.Idle, AddressOf ToolTimer.Application_Idle
        ToolTimer._IdleDelegateSet = True
    End Sub
    Protected Overrides Sub Dispose(disposing As Boolean)
        MyBase.Dispose(disposing)
        Me._obj = Nothing
    End Sub
    Private Shared _SW As New Stopwatch
    Private Shared _Idle As Long
    Private Shared Sub Application_Idle(ByVal sender As Object, ByVal e As System.EventArgs)
        If _SW.IsRunning Then
            _SW.Stop()
            ' _Idle becomes the milliseconds between two consecutive Idle events; for example,
            ' events 30 ms apart give Idle = 30. The first event only starts the stopwatch.
            _Idle = _SW.ElapsedMilliseconds
            If _Idle > 50 Then
            End If
        End If
        _SW.Reset()
        _SW.Start()
    End Sub
    Protected Overrides Sub OnTick(ByVal e As System.EventArgs)
        Try

            Try
                If Me._obj Is Nothing Then Exit Sub
                ' _obj is typed as Object, so IsDisposed and Visible are resolved by late binding.
                ' An object without these members throws, and the catch below handles it.
                If Me._obj.IsDisposed Then Exit Sub
                If Me._obj.Visible = False Then Exit Sub
                If TypeOf Me._obj Is ToolStripItem Then
                    If CType(Me._obj, ToolStripItem).Owner Is Nothing Then Exit Sub
                    If CType(Me._obj, ToolStripItem).Owner.IsDisposed Then Exit Sub
                    If CType(Me._obj, ToolStripItem).Owner.Visible = False Then Exit Sub
                    If CType(Me._obj, ToolStripItem).Owner.TopLevelControl Is Nothing Then Exit Sub
                    If CType(Me._obj, ToolStripItem).Owner.TopLevelControl.IsDisposed Then Exit Sub
                    If CType(Me._obj, ToolStripItem).Owner.TopLevelControl.Visible = False Then Exit Sub
                ElseIf TypeOf Me._obj Is Control Then
                    If CType(Me._obj, Control).TopLevelControl Is Nothing Then Exit Sub
                    If CType(Me._obj, Control).TopLevelControl.IsDisposed Then Exit Sub
                    If CType(Me._obj, Control).TopLevelControl.Visible = False Then Exit Sub
                End If

                MyBase.OnTick(e)

            Catch ex As Exception
                Basics.HandleException(Me, ex)
                ' After a failure the timer switches itself off, so the error is reported once
                ' instead of on every interval.
                Me.Enabled = False
            End Try

        Finally
        End Try
    End Sub
    Public Shared ReadOnly Property Idle() As Long
        Get
            Return ToolTimer._Idle
        End Get
    End Property
    Private Shared _IdleDelegateSet As Boolean

End Class
End Namespace
