' Wraps an LUT set in a user control. The control can create an LUT set and be given one.
Namespace INTERFACEs
Public Interface ILUTsTControl
    Inherits IBaseUserControl
    Inherits ILUTsT

#Region "Methods"
    ''' <summary>
    ''' Creates an LUT set. SetLUTsT and LUTsT assign and read the one used by the control.
    ''' </summary>
    Function CreateLUTsT() As ILUTsT
#End Region

#Region "Property"
    Sub SetLUTsT(vLUTsT As ILUTsT)
    ReadOnly Property LUTsT() As ILUTsT
#End Region

End Interface
End Namespace
