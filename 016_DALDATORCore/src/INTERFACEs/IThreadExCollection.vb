Imports System.ComponentModel

Namespace INTERFACEs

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

    End Interface

End Namespace
