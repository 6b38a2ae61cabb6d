Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.Enums

Namespace EventArgs
    Public Class CarSystemEventArgs
        Inherits System.EventArgs

        Private _Control As ICarSystemControl
        Private _Direction As Axis

        ''' <summary>
        ''' Initialises a new instance of the <see cref="CarSystemEventArgs"/> class
        ''' </summary>
        ''' <param name="carSystemControl">The <see cref="ICarSystemControl"/> for this event.</param>
        ''' <param name="direction">Optional parameter which specifies the Direction.</param>
        Public Sub New(ByVal carSystemControl As ICarSystemControl, Optional ByVal direction As Axis = -1)
            ' Without a direction, -1 is stored as an Axis value. Handlers should compare
            ' Direction with CType(-1, Axis) to detect that none was given.
            _Control = carSystemControl
            _Direction = direction
        End Sub

        ''' <summary>
        ''' The <see cref="ICarSystemControl"/> for this Event
        ''' </summary>
        Public ReadOnly Property Control As ICarSystemControl
            Get
                Return _Control
            End Get
        End Property

        ''' <summary>
        ''' Gets the <see cref="Axis">Direction</see>.
        ''' </summary>
        ''' <returns><see cref="Axis">Axis</see>.</returns>
        Public ReadOnly Property Direction As Axis
            Get
                Return _Direction
            End Get
        End Property


    End Class


End Namespace
