' Declares an indexed, labelled state element that is tied to an IROI through SetROI.
Namespace INTERFACEs
Public Interface IRoiSingleIoStateElement

    Sub SetState()
    Sub SetDefault()
    Sub SetROI(ByVal value As IROI)
    Function IsON() As Boolean
    Property TestEnabled() As Boolean
    Property Index() As Integer
    Property Text() As String
    ReadOnly Property ROI() As IROI

End Interface
End Namespace
