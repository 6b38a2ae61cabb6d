' Combines reading, writing, getting and setting language texts into one language contract.
Namespace INTERFACEs
''' <summary>
''' The ExpandableObjectConverter lets a property grid expand a language into its members.
''' </summary>
<System.ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))> Public Interface ILanguage
    Inherits ILanguageReader
    Inherits ILanguageWriter

#Region "Add-On Interfaces"
    Inherits ILanguageGet
    Inherits ILanguageSet
#End Region

#Region "TestProperty"
    ''' <summary>
    ''' Exposes the list of file names as a string array.
    ''' </summary>
    ReadOnly Property FileArray() As String()
#End Region

End Interface
End Namespace
