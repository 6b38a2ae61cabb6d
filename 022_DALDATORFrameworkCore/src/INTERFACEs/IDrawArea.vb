' Declares the contracts of a drawing surface that holds draw objects. IDrawAreaBase covers tool
' choice, point lookup, clipboard copy and paste, selection editing, z-order and sizing, and
' reaches its objects through an IDrawList. IDrawAreaFile adds loading, saving and a file manager.
' IDrawList is the indexed store, with selection state and persistence through SerializationInfo.
' IDrawObject is one shape with numbered handles, bounds and pixel arrays, and IDrawRegion extends
' a shape with region creation.
Option Explicit On
Option Infer On

Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms

Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.Classes
Imports DALDATOR.Framework.Core.BaseClasses
Imports DALDATOR.Framework.Core.EventArgs


Namespace INTERFACEs
Public Interface IDrawAreaBase

#Region "Events"


#Region "DrawObject"

    Event _EDrawObjectCreated(sender As Object, e As DrawObjectCreatedEventArgs)

    Event _EDrawObjectDeleted(sender As Object, e As DrawObjectDeletedEventArgs)

    Event _EDrawObjectEditted(sender As Object, e As DrawObjectEdittedEventArgs)

    Event _EDrawObjectMove(sender As Object, e As DrawObjectMoveEventArgs) 'GUI

    ''' <summary>
    ''' Move and MoveEnd, like Resize and ResizeEnd, are separate events with their own argument
    ''' types, so handlers can subscribe to the end step alone.
    ''' </summary>
    Event _EDrawObjectMoveEnd(sender As Object, e As DrawObjectMoveEndEventArgs)

    Event _EDrawObjectPaint(sender As Object, e As DrawObjectPaintEventArgs)

    Event _EDrawObjectResize(sender As Object, e As DrawObjectResizeEventArgs)

    Event _EDrawObjectResizeEnd(sender As Object, e As DrawObjectResizeEndEventArgs) 'GUI

    Event _EDrawObjectSelectionChanged(sender As Object, e As DrawObjectSelectionChangedEventArgs)

#End Region 'DrawObject

    ''' <summary>
    ''' Carries plain System.EventArgs with no data, so the new tool has to be read from the
    ''' ActiveTool property.
    ''' </summary>
    Event _ActiveToolChanged(sender As Object, e As System.EventArgs)

#End Region 'Events


#Region "DrawObjects"

    ''' <summary>
    ''' Returns one IDrawObject for a point. IDrawObject.HitTest and PointInObject are the
    ''' per-object checks.
    ''' </summary>
    Function FindDrawObject(vPoint As Point) As IDrawObject

#End Region 'DrawObjects

#Region "DrawList"

    ReadOnly Property DrawList As IDrawList

#End Region 'DrawList

#Region "Drawing"

    Sub DrawNetSelection(g As Graphics)

#End Region 'Drawing


#Region "StreamIO"

    ''' <summary>
    ''' Array and single-object forms for adding new draw objects.
    ''' </summary>
    Sub AddNewDrawObjectArray(vDrawObjectArray As IDrawObject())

    Sub AddNewDrawObject(vDrawObject As IDrawObject)

    ''' <summary>
    ''' Three CopyClip forms. One takes a background Bitmap and returns a Bitmap. The other two draw
    ''' into a caller-supplied Graphics, and one of those is limited to a Rectangle.
    ''' </summary>
    Function CopyClip(vBackgroundImage As Bitmap) As Bitmap

    Sub CopyClip(g As Graphics, vRectangle As Rectangle)

    Sub CopyClip(g As Graphics)

    Function GetDrawObjects() As IDrawObject()
#End Region 'StreamIO

#Region "Dirty & Cursor & Tool"
    ''' <summary>
    ''' Returns an Int32 position for a draw object, with the same shape as IDrawList.IndexOf.
    ''' </summary>
    Function GetRoiIndex(vDrawObject As IDrawObject) As Int32

    ''' <summary>
    ''' Shifts the selection by signed deltas on both axes. The EditMoveSelection Up, Down, Left and
    ''' Right commands take no amounts.
    ''' </summary>
    Sub MoveSelection(xDelta As Int32, yDelta As Int32)

    ''' <summary>
    ''' IDrawAreaFile declares SetDirty again with the same signature. An implementer can map both
    ''' to one method.
    ''' </summary>
    Sub SetDirty()

#End Region 'Dirty & Cursor & Tool

#Region "TopRuler, LeftRuler"

    Sub SetDrawAreaSizeCur(ByVal vWidth As Int32, ByVal vHeight As Int32)

    ''' <summary>
    ''' Both overloads carry the vBottomTop flag, which IDrawObject.CreatePixelArrays also takes
    ''' alongside a bitmap size.
    ''' </summary>
    Sub SetDrawAreaSizeMax(ByVal vSize As Size, ByVal vBottomTop As Boolean)

    Sub SetDrawAreaSizeMax(ByVal vWidth As Int32, ByVal vHeight As Int32, ByVal vBottomTop As Boolean)

#End Region 'TopRuler, LeftRuler


    ''' <summary>
    ''' Works over the whole area and returns Boolean, whereas IDrawObject.CreatePixelArrays takes
    ''' an explicit bitmap size and flag per object.
    ''' </summary>
    Function CreateDrawObjectsPixelArrays() As Boolean

#Region "EditCommands"
    ''' <summary>
    ''' Most edit commands return Boolean. EditSelectAll, EditUnselectAll, EditDeleteAll,
    ''' EditSelectObjects and the coordinate form of EditPaste are Subs.
    ''' </summary>
    Sub EditSelectAll()

    Sub EditUnselectAll()

    Function EditDeleteSelection() As Boolean

    Sub EditDeleteAll()

    Function EditCopy() As Boolean

    Function EditMoveSelectedToBack() As Boolean

    Function EditMoveSelectedToFront() As Boolean

    Function EditMoveSelectionDown() As Boolean

    Function EditMoveSelectionLeft() As Boolean

    Function EditMoveSelectionRight() As Boolean

    ''' <summary>
    ''' Takes an absolute X and Y, unlike MoveSelection, which takes deltas.
    ''' </summary>
    Function EditMoveSelectionToPosition(vX As Int32, vY As Int32) As Boolean

    Function EditMoveSelectionUp() As Boolean

    Function EditShowPropertiesDialog() As Boolean

    Sub EditSelectObjects(vDrawObjectArray As IDrawObject())

    ''' <summary>
    ''' The parameterless EditPaste returns Boolean. The overload that takes X and Y returns
    ''' nothing. ClipboardCopyed is the read-only flag next to them.
    ''' </summary>
    Function EditPaste() As Boolean

    Sub EditPaste(vX As Int32, vY As Int32)
#End Region  'EditCommands


#Region "Properties"

    ''' <summary>
    ''' ActiveTool and the three properties after it are read-write. Every other property in this
    ''' region is ReadOnly.
    ''' </summary>
    Property ActiveTool As DrawToolType
    Property DefaultDrawingCursor As Cursor
    Property DrawNetRectangle As Boolean
    Property NetRectangle As Rectangle
    ReadOnly Property DrawAreaSizeCur As Size
    ReadOnly Property DrawAreaSizeMax As Size
    ''' <summary>
    ''' The scale is a SizeF and so can hold fractional factors, while the current and maximum sizes
    ''' are integer Size values.
    ''' </summary>
    ReadOnly Property DrawAreaSizeScale As SizeF
    ReadOnly Property BottomTopByteArray As Boolean
    ReadOnly Property ClipboardCopyed As Boolean

#End Region 'Properties


End Interface

''' <summary>
''' Adds file handling on top of IDrawAreaBase and IReadOnly. LoadFromFile and SaveFile take a full
''' filename and return Boolean, and two events report draw objects loaded from or saved to a
''' stream.
''' </summary>
Public Interface IDrawAreaFile
    Inherits IReadOnly, IDrawAreaBase

    ''' <summary>
    ''' Here vCheckChanges has to be passed, whereas IFileManager.NewFile makes checkDirty optional
    ''' with a default of True.
    ''' </summary>
    Function EditFileNew(vCheckChanges As Boolean) As Boolean

    Function LoadFromFile(vFullFilename As String) As Boolean

    Event _DrawObjectLoadedFromStream(sender As Object, e As DrawObjectLoadEventArgs)

    Function SaveFile(vFullFilename As String) As Boolean

    Event _DrawObjectSavedToStream(sender As Object, e As DrawObjectSaveEventArgs)

    ''' <summary>
    ''' Redeclares IDrawAreaBase.SetDirty with an identical signature.
    ''' </summary>
    Sub SetDirty()

    Sub SetFileManager(Byval vFileManager As IFileManager)

    ReadOnly Property IsFileLoading As Boolean

    ReadOnly Property FileManager As IFileManager

    ReadOnly Property IsFileSaving As Boolean

End Interface

''' <summary>
''' Offers custom save and load events over SerializationInfo, and also GetObjectData with the
''' parameter list of ISerializable.GetObjectData, without inheriting ISerializable.
''' </summary>
Public Interface IDrawList
    Inherits IDisposableEx

#Region "Events"

    ''' <summary>
    ''' Handlers receive the SerializationInfo directly rather than an EventArgs object.
    ''' </summary>
    Delegate Sub _SaveToStreamEventHandler(sender As Object, ByVal info As System.Runtime.Serialization.SerializationInfo)

    Delegate Sub _LoadFromStreamEventHandler(sender As Object, ByVal info As System.Runtime.Serialization.SerializationInfo)

    Event _SaveToStream As _SaveToStreamEventHandler

    Event _LoadFromStream As _LoadFromStreamEventHandler

#End Region

    Sub Draw(ByVal g As Graphics)

    ''' <summary>
    ''' A SerializationInfo, the same type that SaveToStream and LoadFromStream receive.
    ''' </summary>
    ReadOnly Property Info As System.Runtime.Serialization.SerializationInfo

    Sub SaveToStream(ByVal vInfo As System.Runtime.Serialization.SerializationInfo)

    Sub LoadFromStream(ByVal vInfo As System.Runtime.Serialization.SerializationInfo)

    ReadOnly Property Count() As Int32

    ReadOnly Property SelectionCount() As Int32

    ReadOnly Property Selection() As IDrawObject()

    ''' <summary>
    ''' Add and Insert share one signature. The difference between them lies in the implementation.
    ''' </summary>
    Sub Add(ByVal vDrawObject As IDrawObject)

    Sub Insert(ByVal vDrawObject As IDrawObject)

#Region "Select/Unselect"

    ''' <summary>
    ''' Both selection methods take a Rectangle. IDrawObject.IntersectsWith is the per-object
    ''' rectangle test.
    ''' </summary>
    Sub SelectInRectangle(ByVal vRectangle As Rectangle)

    Sub SelectToRectangle(ByVal vRectangle As Rectangle)

    Sub UnselectAll()

    Sub SelectObjects(ByVal vDrawObjectArray As IDrawObject())

#End Region 'Select/Unselect

    Function DeleteSelection() As Boolean

    Function MoveSelectionToFront() As Boolean

    Function MoveSelectionToBack() As Boolean

    Function DeleteAll() As Boolean

    Function GetSelectedObject(ByVal index As Int32) As IDrawObject

    Function SelectAll() As Boolean

    Function IndexOf(ByVal vDrawObject As IDrawObject) As Int32

    ReadOnly Property Items As IDrawObject()

    ''' <summary>
    ''' Declared Default, so a list can be indexed as list(i). Items returns all objects as an
    ''' array.
    ''' </summary>
    Default ReadOnly Property Item(ByVal index As Int32) As IDrawObject

    ''' <summary>
    ''' Takes an IWin32Window so the dialog can be owned by the caller's window.
    ''' </summary>
    Function ShowPropertiesDialog(ByVal vParent As System.Windows.Forms.IWin32Window) As Boolean

    Sub GetObjectData(ByVal vInfo As System.Runtime.Serialization.SerializationInfo, ByVal vContext As System.Runtime.Serialization.StreamingContext)

    ''' <summary>
    ''' Separate counts for ellipses, lines, points, polygons and rectangles.
    ''' </summary>
    Function GetDrawEllipseCount() As Int32

    Function GetDrawLineCount() As Int32

    Function GetDrawPointCount() As Int32

    Function GetDrawPolygonCount() As Int32

    Function GetDrawRectangleCount() As Int32

End Interface

''' <summary>
''' HitTest returns an Int32 rather than a Boolean, while the two PointInObject overloads give a yes
''' or no answer for a Point or for x and y.
''' </summary>
Public Interface IDrawObject
    Inherits IDisposableEx, IReadOnly

    ''' <summary>
    ''' Uses the standard EventHandler signature of sender and System.EventArgs.
    ''' </summary>
    Event _EDisposed As EventHandler

    Function GetHandleCursor(ByVal vHandleNr As Int32) As Cursor

    Function GetHandleLocation(ByVal vHandleNr As Int32) As Point

    Function GetHandleRectangle(ByVal vHandleNr As Int32) As Rectangle

    Function HitTest(ByVal vPoint As Point) As Int32

    Function IntersectsWith(ByVal vRectangle As Rectangle) As Boolean

    Function PointInObject(ByVal vPoint As Point) As Boolean

    Function PointInObject(ByVal x As Int32, ByVal y As Int32) As Boolean

    Overloads Function ToString() As String

    Function CreatePixelArrays(ByVal vBitmapSize As Size, ByVal vBottomTop As Boolean) As Boolean

    Sub Normalize()

    ''' <summary>
    ''' Takes a vOrderNr next to the shared SerializationInfo, mirroring the parameters of
    ''' LoadFromStream.
    ''' </summary>
    Sub SaveToStream(ByVal vInfo As System.Runtime.Serialization.SerializationInfo, ByVal vOrderNr As Int32)

    ''' <summary>
    ''' Moves the object by deltas or to a new location. MoveHandleTo moves a single numbered handle
    ''' instead.
    ''' </summary>
    Sub Move(ByVal vDeltaX As Int32, ByVal vDeltaY As Int32)

    Sub Move(ByVal newLocation As System.Drawing.Point)

    Sub MoveHandleTo(ByVal vPoint As Point, ByVal vHandleNr As Int32)

    Sub LoadFromStream(ByVal vInfo As System.Runtime.Serialization.SerializationInfo, ByVal vOrderNr As Int32)

    Sub Draw(ByVal g As Graphics)

    Sub DrawHandles(ByVal g As Graphics)

    Sub Dump()

    Sub SetDefaultText()

    Overloads Sub Dispose()

#Region "Properties"

    ''' <summary>
    ''' Pixel data held as flat Int32 indices and as Points. Both can be set from outside.
    ''' </summary>
    Property PixelIndArray As Int32()
    Property PixelPntArray As Point()


#Region "Dirty & Cursor & Tool"

    Property Selected As Boolean

#End Region 'Dirty & Cursor & Tool

#Region "Text"

    Property Text As String
    Property TextBounds As Rectangle

#End Region 'Text

    Property Width As Int32

    Property Font As Font

    Property Bounds As Rectangle

    Property Color As Color

    Property DashColor As Color

    Property DeInterlace As DeInterlace

    Property Number As Int32

    ReadOnly Property HandleCount() As Int32

    ReadOnly Property DrawType As DrawToolType

    ReadOnly Property BitmapRect() As Rectangle

    ReadOnly Property BitmapSize() As Size

    ReadOnly Property BottomTop() As Boolean

    ReadOnly Property Location() As System.Drawing.Point

    ReadOnly Property IsDisposed As Boolean

    ReadOnly Property SupportedProperties As Int32

    ''' <summary>
    ''' A System.Drawing.Drawing2D SmoothingMode, the enumeration that controls antialiasing in
    ''' Graphics drawing.
    ''' </summary>
    ReadOnly Property gSmoothingMode As SmoothingMode

    Property DrawAreaBounds As Rectangle

#End Region 'Properties

End Interface


''' <summary>
''' Adds region creation, which returns Boolean, and Invalidate to IDrawObject.
''' </summary>
Public Interface IDrawRegion
    Inherits IDrawObject

#Region "GraphicsPath"

    Function CreateRegion() As Boolean

    Sub Invalidate()

#End Region 'GraphicsPath

End Interface
End Namespace
