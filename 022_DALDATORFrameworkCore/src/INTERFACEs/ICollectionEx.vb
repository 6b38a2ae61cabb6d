Imports System
Imports System.Collections
Imports System.Collections.Generic
Imports System.ComponentModel

Namespace INTERFACEs
    ''' <summary>
    ''' Inherits IList(Of Object), so items are untyped and callers must cast them; both IDisposable
    ''' and IDisposableEx are inherited.
    ''' </summary>
    <TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))> _
    Public Interface ICollectionEx
        Inherits IList(Of Object), ICollectionExFunction, ICollectionExProperty, ICollectionExEvent, IDisposable, IDisposableEx

#Region "Update to CollectionEx"

        ''' <summary>
        ''' upcasting the generic interface to be conform with ICollectionEx-Interface
        ''' </summary>
        ''' <param name="value"></param>
        ''' <remarks></remarks>
        Sub SetCollectionEx(ByVal value As ICollectionEx)

        ''' <summary>
        ''' Read-only; SetCollectionEx is the only setter here.
        ''' </summary>
        ReadOnly Property CollectionEx() As ICollectionEx
#End Region 'Update to CollectionEx


        ''' <summary>
        ''' Returns true if object already disposed, returns false if object not disposed
        ''' </summary>
        ReadOnly Property IsDisposed() As Boolean

    End Interface
End Namespace
