' Declares the read-only class name and Type, plus four Boolean Is properties about the kind of
' class.
Namespace INTERFACEs
    Public Interface IClassInfoProperty

#Region "Properties"

        ReadOnly Property ClassName() As String
        ReadOnly Property ClassType() As Type
        ReadOnly Property IsBaseUserControl() As Boolean
        ReadOnly Property IsBaseForm() As Boolean
        ReadOnly Property IsBaseUI() As Boolean
        ReadOnly Property IsBaseClass() As Boolean

#End Region 'Property

    End Interface
End Namespace
