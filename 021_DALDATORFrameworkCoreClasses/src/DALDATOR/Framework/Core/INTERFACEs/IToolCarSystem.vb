' Declares two small contracts for tool items that receive a collaborator through a setter and
' expose it again through a read-only property.
Namespace DALDATOR.Framework.Core.INTERFACEs

    Public Interface IToolCarSystem
        Sub SetCarSystem(value As ICarSystemControl)
        ReadOnly Property CarSystem As ICarSystemControl
    End Interface

    Public Interface IToolPointStreamViewerExplorer
        Sub SetExplorer(value As IPointStreamViewerExplorer)
        ReadOnly Property Explorer As IPointStreamViewerExplorer
    End Interface

End Namespace
