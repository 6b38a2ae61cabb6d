' Hands one thermo stream frame to handlers, together with two integers, Index and Count, in an
' event that a handler can cancel through the inherited Cancel flag.
Imports DALDATOR.Core.INTERFACEs
Imports System.ComponentModel
Namespace EventArgs
    Public Class ThermoReaderEventArgs
        Inherits CancelEventArgs
        ''' <summary>
        ''' These fields are Friend, so code in the same assembly can swap the frame, index or count
        ''' after construction, while other callers can only read them.
        ''' </summary>
        Friend _ThermoStreamFrame As IThermoStreamFrame
        Friend _Index As Integer
        Friend _Count As Integer
        Public Sub New(ByVal vThermoStreamFrame As IThermoStreamFrame, ByVal vIndex As Integer, ByVal vCount As Integer)
            _ThermoStreamFrame = vThermoStreamFrame
            _Index = vIndex
            _Count = vCount
        End Sub
        Public ReadOnly Property ThermoStreamFrame As IThermoStreamFrame
            Get
                Return _ThermoStreamFrame
            End Get
        End Property
        Public ReadOnly Property Index As Integer
            Get
                Return _Index
            End Get
        End Property
        Public ReadOnly Property Count As Integer
            Get
                Return _Count
            End Get
        End Property
    End Class
End Namespace
