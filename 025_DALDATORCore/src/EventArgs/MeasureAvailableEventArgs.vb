' Carries one measured value and the channel number it belongs to, with the parameter passed to
' the ParamEventArgs base; both are fixed at construction.
Namespace EventArgs
    Public Class MeasureAvailableEventArgs
        Inherits ParamEventArgs

        Public Sub New(ByVal param As INTERFACEs.IPARAM, ByVal iChannel As Integer, ByVal measureValue As Single)
            MyBase.New(param)
            Me.iChannel = iChannel
            Me.MeasureValue = measureValue
        End Sub

        Public ReadOnly iChannel As Integer
        Public ReadOnly MeasureValue As Single
    End Class

End Namespace
