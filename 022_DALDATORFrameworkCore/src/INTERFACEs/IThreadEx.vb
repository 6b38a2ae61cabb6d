' Full worker-thread contract that merges the function, property and event parts. It adds setters
' that link the worker to another IThreadEx and to its owning base class.
Imports System.ComponentModel

Namespace INTERFACEs

    ''' <summary>
    ''' Asks designers to show instances as expandable objects.
    ''' </summary>
    <TypeConverter(GetType(ExpandableObjectConverter))> _
    Public Interface IThreadEx : Inherits IThreadExFunction, IThreadExProperty, IThreadExEvent

        Sub SetThreadEx(ByVal value As IThreadEx)
        Sub SetBaseClass(ByVal value As IBaseClass)
        ReadOnly Property BaseClass() As IBaseClass
        ReadOnly Property IsDisposing() As Boolean

    End Interface

End Namespace
