' Event data carrying one Double average, set once in the constructor and read back through Avg.
Namespace EventArgs
<System.Diagnostics.DebuggerNonUserCode()> _
Public Class AvgBuiltEventArgs
    Inherits System.EventArgs

    Private _avg As Double

    Public Sub New(ByVal avg As Double)
        MyBase.New()
        _avg = avg
    End Sub
    Public ReadOnly Property Avg() As Double
        Get
            Return _avg
        End Get
    End Property
End Class
End Namespace
