Namespace EventArgs
    ''' <summary>
    ''' Provides data for the Avg calulated event from frame buffer.
    ''' </summary>
    <Diagnostics.DebuggerNonUserCode()> _
    Public Class AvgBuiltEventArgs
        Inherits System.EventArgs
        ''' <summary>
        ''' A snapshot. The average is copied at construction, unlike the wrappers in this namespace
        ''' that read their source live.
        ''' </summary>
        Private _avg As Double
        ''' <summary>
        ''' Creates a new instance of the AvgBuiltEventArgs class.
        ''' </summary>
        ''' <param name="avg">specifies the average value.</param>
        Public Sub New(ByVal avg As Double)
            _avg = avg
        End Sub

        ''' <summary>
        ''' Gets the value of the avg propert.
        ''' </summary>
        Public ReadOnly Property Avg() As Double
            Get
                Return _avg
            End Get
        End Property
    End Class
End Namespace
