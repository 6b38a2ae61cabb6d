Imports DALDATOR.Core.Classes

Namespace Global.DALDATOR.Core.EventArgs

    ''' <summary>
    ''' A page added to or removed from a DaldatorTabPagesControl, and the control it shows.
    ''' </summary>
    Public Class DaldatorTabPageEventArgs
        Inherits System.EventArgs

        Private ReadOnly _tabPage As DaldatorTabPage

        Public Sub New(ByVal tabPage As DaldatorTabPage)
            _tabPage = tabPage
        End Sub

        Public ReadOnly Property TabPage() As DaldatorTabPage
            Get
                Return _tabPage
            End Get
        End Property

        Public ReadOnly Property Control() As Control
            Get
                Return _tabPage.Control
            End Get
        End Property
    End Class

    ''' <summary>
    ''' A page about to be removed; Cancel = True keeps it.
    ''' </summary>
    Public Class DaldatorTabPageRemovingEventArgs
        Inherits System.ComponentModel.CancelEventArgs

        Private ReadOnly _tabPage As DaldatorTabPage

        Public Sub New(ByVal tabPage As DaldatorTabPage)
            _tabPage = tabPage
        End Sub

        Public ReadOnly Property TabPage() As DaldatorTabPage
            Get
                Return _tabPage
            End Get
        End Property

        Public ReadOnly Property Control() As Control
            Get
                Return _tabPage.Control
            End Get
        End Property
    End Class

End Namespace
