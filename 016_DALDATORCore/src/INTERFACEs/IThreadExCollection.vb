' Contract for a collection of IThreadEx items that joins general collection behavior with
' thread-collection functions, properties and events. It links to a parent collection and an
' IBaseClass through setter and read-only property pairs.
Imports System.ComponentModel

Namespace INTERFACEs

    ''' <summary>
    ''' ExpandableObjectConverter lets property grids show an instance as an expandable node listing
    ''' its properties.
    ''' </summary>
    <TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))> _
    Public Interface IThreadExCollection
        Inherits ICollectionEx, IThreadExCollectionFunction, IThreadExCollectionProperty, IThreadExCollectionEvent

        ''' <summary>
        ''' It mirrors SetBaseClass, BaseClass and IsDisposing from IThreadEx without inheriting
        ''' IThreadEx, and adds IsDisposed.
        ''' </summary>
        Sub SetThreadExCollection(ByVal value As IThreadExCollection)
        ReadOnly Property ThreadExCollection() As IThreadExCollection

        Sub SetBaseClass(ByVal value As IBaseClass)
        ReadOnly Property BaseClass() As IBaseClass

        ReadOnly Property IsDisposed() As Boolean
        ReadOnly Property IsDisposing() As Boolean

        Overloads Sub Add(ByVal vItem As IThreadEx)
        Overloads Sub Remove(ByVal vItem As IThreadEx)
        Overloads Sub AddRange(ByVal collection As IEnumerable(Of IThreadEx))
        Overloads Sub SetRange(ByVal collection As IEnumerable(Of IThreadEx))
        Overloads Function Contains(ByVal vItem As IThreadEx) As Boolean
        ''' <summary>
        ''' Shadows replaces the inherited Items and default Item by name, so both are typed as
        ''' IThreadEx here.
        ''' </summary>
        Shadows ReadOnly Property Items() As IThreadEx()
        Shadows Default ReadOnly Property Item(ByVal vIndex As Integer) As IThreadEx

    End Interface

End Namespace
