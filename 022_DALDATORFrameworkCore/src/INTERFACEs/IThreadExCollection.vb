' Collection of worker threads that combines ICollectionEx with collection-level run, cancel,
' status and event members. It can point to another IThreadExCollection and an owning base class,
' and it reports disposed and disposing state.
Imports System.ComponentModel

Namespace INTERFACEs

    <TypeConverter(GetType(ExpandableObjectConverter))> _
    Public Interface IThreadExCollection : Inherits ICollectionEx, IThreadExCollectionFunction, IThreadExCollectionProperty, IThreadExCollectionEvent

        Sub SetThreadExCollection(ByVal value As IThreadExCollection)
        ReadOnly Property ThreadExCollection() As IThreadExCollection
        Sub SetBaseClass(ByVal value As IBaseClass)
        ReadOnly Property BaseClass() As IBaseClass
        ReadOnly Property IsDisposed() As Boolean
        ReadOnly Property IsDisposing() As Boolean

    End Interface

End Namespace
