' Protocol list for the obsolete model. It offers add, remove, membership and index lookup, a Copy
' method taking one protocol, and a CurProtocol property, on top of IBaseCollectionClass.
Namespace Obsolete.INTERFACEs
    <System.ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))> Public Interface IProtocolCollection
        Inherits DALDATOR.Core.INTERFACEs.IBaseCollectionClass

        Sub Add(ByVal obj As DALDATOR.Core.Obsolete.INTERFACEs.IProtocol)
        Sub Remove(ByVal obj As DALDATOR.Core.Obsolete.INTERFACEs.IProtocol)
        Function Contains(ByVal obj As DALDATOR.Core.Obsolete.INTERFACEs.IProtocol) As Boolean
        Function IndexOf(ByVal obj As DALDATOR.Core.Obsolete.INTERFACEs.IProtocol) As Integer

        Sub Copy(ByVal obj As DALDATOR.Core.Obsolete.INTERFACEs.IProtocol)

        ''' <summary>
        ''' Returns the concrete DALDATORProtocolClass, not IProtocol.
        ''' </summary>
        Default ReadOnly Property Item(ByVal index As Integer) As DALDATOR.Core.Obsolete.Classes.DALDATORProtocolClass
        ''' <summary>
        ''' CurProtocol returns the interface, unlike Item, and IDevice exposes a CurProtocol of the
        ''' same type.
        ''' </summary>
        ReadOnly Property CurProtocol() As DALDATOR.Core.Obsolete.INTERFACEs.IProtocol
    End Interface
End Namespace
