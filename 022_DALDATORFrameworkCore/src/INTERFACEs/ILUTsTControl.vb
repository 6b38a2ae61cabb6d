' Declares a user control that is itself an ILUTsT and also holds one, either created by
' CreateLUTsT or assigned through SetLUTsT.
Namespace INTERFACEs
Public Interface ILUTsTControl
    Inherits IBaseUserControl, ILUTsT

#Region "Methods"
    Function CreateLUTsT() As ILUTsT
    Sub SetLUTsT(vLUTsT As ILUTsT)

#End Region

#Region "Properties"

#Region " "
    ReadOnly Property LUTsT() As ILUTsT
#End Region


#End Region

End Interface
End Namespace
