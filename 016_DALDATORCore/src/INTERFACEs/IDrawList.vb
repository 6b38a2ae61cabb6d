' Declares the ordered collection of IDrawObject items behind a drawing area. It covers selection,
' z-order moves, deletion, per-shape statistics and persistence into a SerializationInfo. Saving
' and loading each pair a method with a matching event, and GetObjectData follows the
' ISerializable signature. Through IDisposableEx the list is also disposable.
Imports System
Imports System.Runtime.Serialization

Namespace INTERFACEs

    Public Interface IDrawList
        Inherits IDisposableEx

#Region "Events"

        Event _SaveToStream(ByVal sender As Object, ByVal info As SerializationInfo)

        Event _LoadFromStream(ByVal sender As Object, ByVal info As SerializationInfo)

#End Region

#Region "Serialization"

        ReadOnly Property Info() As SerializationInfo

        Sub Draw(ByVal g As Graphics)

        Sub SaveToStream(ByVal vInfo As SerializationInfo)

        Sub LoadFromStream(ByVal vInfo As SerializationInfo)

#End Region

#Region "Public Properties"

        ReadOnly Property Count() As Integer

        ReadOnly Property SelectionCount() As Integer

        ''' <summary>
        ''' Selection, SelectionCount and GetSelectedObject expose the selected objects as an array,
        ''' as a count and by index.
        ''' </summary>
        ReadOnly Property Selection() As IDrawObject()

#End Region

#Region "Public Methods"

        Sub Add(ByVal vDrawObject As IDrawObject)

        Sub Insert(ByVal vDrawObject As IDrawObject)

        Sub SelectInRectangle(ByVal vRectangle As Rectangle)

        Sub SelectToRectangle(ByVal vRectangle As Rectangle)

        Sub UnselectAll()

        Sub SelectObjects(ByVal vDrawObjectArray As IDrawObject())

#End Region

#Region "Editfunctions"

        Function DeleteSelection() As Boolean

        Function MoveSelectionToFront() As Boolean

        Function MoveSelectionToBack() As Boolean

        Function DeleteAll() As Boolean

#End Region

#Region "Non Public Methods"

        Function GetSelectedObject(ByVal index As Integer) As IDrawObject

#End Region

#Region "System.Collections.IList Interface Implementations"

        Function SelectAll() As Boolean

        Function IndexOf(ByVal vDrawObject As IDrawObject) As Integer

#End Region

#Region "Interface"

        ReadOnly Property Items() As IDrawObject()

        ''' <summary>
        ''' As the Default property, Item lets callers write list(i); Items returns all objects as
        ''' one array.
        ''' </summary>
        Default ReadOnly Property Item(ByVal index As Integer) As IDrawObject

#End Region

#Region "GUI Element"

        Function ShowPropertiesDialog(ByVal vParent As IWin32Window) As Boolean

#End Region

#Region "Implementation of interface ISerializable"
        'Serialisierung und Deserialisierung
        Sub GetObjectData(ByVal vInfo As SerializationInfo, ByVal vContext As StreamingContext)
#End Region

#Region "Statistic"

        ''' <summary>
        ''' There is one counter per shape kind: ellipse, line, point, polygon and rectangle.
        ''' </summary>
        Function GetDrawEllipseCount() As Integer

        Function GetDrawLineCount() As Integer

        Function GetDrawPointCount() As Integer

        Function GetDrawPolygonCount() As Integer

        Function GetDrawRectangleCount() As Integer

#End Region

    End Interface

End Namespace
