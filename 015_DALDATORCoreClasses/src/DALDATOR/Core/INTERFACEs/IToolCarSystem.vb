' Declares two interfaces through which a tool is handed a car-system control or a point-stream
' viewer explorer by a setter method, and exposes it again through a read-only property.
Imports DALDATOR.Core.Classes
Imports DALDATOR.Core.Enums

Namespace Global.DALDATOR.Core.INTERFACEs

    Public Interface IToolCarSystem

#Region "Properties"
        ''' <summary>
        ''' Assignment goes through this method because CarSystem is read-only.
        ''' </summary>
        Sub SetCarSystem(ByVal value As ICarSystemControl)

        ''' <summary>
        ''' has car-system assigned
        ''' </summary>
        ''' <value>car-system-control</value>
        ''' <returns>car-system-control</returns>
        ReadOnly Property CarSystem() As ICarSystemControl

#End Region

    End Interface

    Public Interface IToolPointStreamViewerExplorer

#Region "Properties"
        ''' <summary>
        ''' Assignment goes through this method because Explorer is read-only.
        ''' </summary>
        Sub SetExplorer(ByVal value As IPointStreamViewerExplorer)

        ''' <summary>
        ''' has opensignal-containter assigned
        ''' </summary>
        ''' <value>opensignal-containter-control</value>
        ''' <returns>opensignal-containter-control</returns>
        ReadOnly Property Explorer() As IPointStreamViewerExplorer

#End Region

    End Interface

End Namespace
