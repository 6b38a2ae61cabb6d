' A Timer that raises Tick only while the object it watches, and the form holding it, are alive
' and visible; it also records how long the UI thread went between idle events. The first instance
' hooks Application.Idle for the whole process. Each idle event stops a shared stopwatch, stores
' its milliseconds in Idle and restarts it, so Idle holds the gap between the last two idle
' events.
Namespace Classes
Public NotInheritable Class ToolTimer
    Inherits Timer

    Private Shared _SW As New Stopwatch
    Private _obj As Object
    Private Shared _Idle As Long
    Public Shared ReadOnly Property Idle() As Long
        Get
            Return _Idle
        End Get
    End Property
    Private Shared _IdleDelegateSet As Boolean

    Public Sub New(ByVal obj As Object)
        MyBase.New()
        _obj = obj
        ' The shared flag keeps later instances from adding a second Idle handler.
        If _IdleDelegateSet Then Return
        AddHandler System.Windows.Forms.Application.Idle, AddressOf Application_Idle
        _IdleDelegateSet = True
    End Sub
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
        _obj = Nothing
    End Sub

    Private Shared Sub Application_Idle(ByVal sender As Object, ByVal e As System.EventArgs)
        If _SW.IsRunning Then
            _SW.Stop()
            _Idle = _SW.ElapsedMilliseconds
            If _Idle > 50 Then
            End If
        End If
        _SW.Reset()
        _SW.Start()
    End Sub

    Protected Overrides Sub OnTick(ByVal e As System.EventArgs)
        Try
            If _obj Is Nothing Then Return
            ' These are late-bound calls, so an object without IsDisposed or Visible throws here.
            ' The Catch passes that to Basics.HandleException and disables the timer.
            If _obj.IsDisposed Then Return
            If _obj.Visible = False Then Return

            ' A ToolStripItem is not a Control, so its visibility is judged through its Owner
            ' strip and that strip's top-level control.
            If TypeOf (_obj) Is ToolStripItem Then
                If DirectCast(_obj, ToolStripItem).Owner Is Nothing Then Return
                If DirectCast(_obj, ToolStripItem).Owner.IsDisposed Then Return
                If Not DirectCast(_obj, ToolStripItem).Owner.Visible Then Return
                If DirectCast(_obj, ToolStripItem).Owner.TopLevelControl Is Nothing Then Return
                If DirectCast(_obj, ToolStripItem).Owner.TopLevelControl.IsDisposed Then Return
                If Not DirectCast(_obj, ToolStripItem).Owner.TopLevelControl.Visible Then Return
            ElseIf TypeOf (_obj) Is Control Then
                If DirectCast(_obj, Control).TopLevelControl Is Nothing Then Return
                If DirectCast(_obj, Control).TopLevelControl.IsDisposed Then Return
                If Not DirectCast(_obj, Control).TopLevelControl.Visible Then Return
            End If

            MyBase.OnTick(e)
        Catch ex As Exception
            Basics.HandleException(Me, ex)
            Me.Enabled = False
        Finally

        End Try
    End Sub

End Class

End Namespace
