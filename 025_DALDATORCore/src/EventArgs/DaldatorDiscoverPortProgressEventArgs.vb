' Discovery progress event that adds the baud rate, the probed address and the stage (baud sweep
' or address sweep) to the base progress range.
Imports System.IO.Ports
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Enums
Namespace EventArgs

    <DebuggerNonUserCode()>
    Public Class DaldatorDiscoverPortProgressEventArgs : Inherits DiscoverPortProgressEventArgs
        Public ReadOnly Baudrate As Integer
        Public ReadOnly Address As String
        Public ReadOnly Owner As DaldatorDiscoverProgressOwner

        Public Overrides Function ToString() As String
            ' TCP progress shows only the address. COM progress shows the address and rate, such
            ' as "05, 19200". Any other port type gives an empty string.
            If Port.IsTCP Then
                Return String.Format("{0}", Address)
            ElseIf Port.IsCOM Then
                Return String.Format("{0}, {1}", Address, Baudrate)
            End If
            Return ""
        End Function
        Public Sub New(port As IPORT, min As Integer, max As Integer, value As Integer, baudrate As Integer, address As String, owner As DaldatorDiscoverProgressOwner)
            MyBase.New(port, min, max, value)
            Me.Baudrate = baudrate
            Me.Address = address
            Me.Owner = owner
        End Sub
    End Class

End Namespace
