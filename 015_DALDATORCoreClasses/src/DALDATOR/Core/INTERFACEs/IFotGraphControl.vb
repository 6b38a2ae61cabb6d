Namespace Global.DALDATOR.Core.INTERFACEs

    ''' <summary>
    ''' A trend control as a graph: the Osi control's members (SaveRamToFile, IsClosing, ...) under
    ''' this name.
    ''' </summary>
    Public Interface IFotGraphControl
        Inherits IOsiControl
    End Interface

End Namespace
