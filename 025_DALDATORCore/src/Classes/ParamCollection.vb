' Keeps a list of parameters that raises ParamAdded after each Add and ParamRemoved after each
' successful Remove, passing the affected parameter. Only these two overloads, called through a
' ParamCollection reference, raise events; Insert, AddRange and other List members do not.
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.EventArgs

Namespace Classes
    ''' <summary>
    ''' Sammlung von Parametern
    ''' </summary>
    <System.Diagnostics.DebuggerDisplay("{ToString}")> _
    Public Class ParamCollection
        Inherits List(Of IPARAM)
        Public Overrides Function ToString() As String
            Return String.Format("Count={0}", Me.Count)
        End Function

        Public Event ParamAdded(sender As Object, e As EventArgs.ParamEventArgs)
        Public Event ParamRemoved(sender As Object, e As EventArgs.ParamEventArgs)

        Public Overloads Sub Add(param As IPARAM)
            MyBase.Add(param)
            RaiseEvent ParamAdded(Me, New EventArgs.ParamEventArgs(param))
        End Sub

        ''' <summary>
        ''' Drops only the first occurrence of a duplicate; an absent item returns False without
        ''' raising anything.
        ''' </summary>
        Public Overloads Function Remove(param As IPARAM) As Boolean
            If (MyBase.Remove(param)) Then
                RaiseEvent ParamRemoved(Me, new EventArgs.ParamEventArgs(param))
                Return true
            End If
            Return False
        End Function

    End Class
End Namespace
