Partial Class DaldatorMouseCoursor
   Inherits DaldatorCarSystemControl

#Region "Komponenten-Designer-generierter Code"


#End Region

End Class
