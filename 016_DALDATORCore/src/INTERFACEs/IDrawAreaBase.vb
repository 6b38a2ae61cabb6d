' Declares the contract for a drawing surface that keeps drawable objects in an IDrawList. The
' surface tracks the active tool, its current and maximum sizes and a net rectangle, and offers
' edit, clipboard, selection and painting operations over those objects. IDrawAreaFile, declared
' further down, adds file loading, saving and a file manager on top of the same contract, and also
' inherits IReadOnly. Most edit operations are Boolean functions, while selection, sizing and
' painting members are Subs. Changes to objects are reported through the event set, and each event
' has its own argument type from Core.EventArgs.
Namespace INTERFACEs

    Public Interface IDrawAreaBase

#Region "Einstellungen für eine Zeichenfläche"

        ''' <summary>
        ''' ActiveTool is read-write and pairs with the _ActiveToolChanged event below, which
        ''' carries plain System.EventArgs.
        ''' </summary>
        Property ActiveTool() As Enums.DrawToolType
        Property DefaultDrawingCursor() As System.Windows.Forms.Cursor
        Property DrawNetRectangle() As Boolean
        Property NetRectangle() As Rectangle

        ''' <summary>
        ''' The three sizes are read-only here, so callers change them only through
        ''' SetDrawAreaSizeCur and the SetDrawAreaSizeMax overloads. DrawAreaSizeScale is a SizeF,
        ''' so it can hold fractional factors.
        ''' </summary>
        ReadOnly Property DrawAreaSizeCur() As Size
        ReadOnly Property DrawAreaSizeMax() As Size
        ReadOnly Property DrawAreaSizeScale() As SizeF

#End Region

#Region "Listobjekt"

        ReadOnly Property DrawList() As IDrawList

        ''' <summary>
        ''' BottomTopByteArray is read-only; the row-order flag is passed in through the vBottomTop
        ''' argument of SetDrawAreaSizeMax.
        ''' </summary>
        ReadOnly Property BottomTopByteArray() As Boolean

        ''' <summary>
        ''' CopyClip has three overloads. This one returns a Bitmap built from a supplied background
        ''' image; the two Subs below draw into a caller's Graphics instead, one of them limited to
        ''' a rectangle.
        ''' </summary>
        Function CopyClip(ByVal vBackgroundImage As Bitmap) As Bitmap

        Function CreateDrawObjectsPixelArrays() As Boolean

#End Region

#Region "EditFunctions"

        Function EditCopy() As Boolean

        Function EditDeleteSelection() As Boolean

        Function EditMoveSelectedToBack() As Boolean

        Function EditMoveSelectedToFront() As Boolean

        Function EditMoveSelectionDown() As Boolean

        Function EditMoveSelectionLeft() As Boolean

        Function EditMoveSelectionRight() As Boolean

        ''' <summary>
        ''' Unlike the four single-direction moves, this one takes a target position; MoveSelection
        ''' below takes relative deltas instead.
        ''' </summary>
        Function EditMoveSelectionToPosition(ByVal vX As Integer, ByVal vY As Integer) As Boolean

        Function EditMoveSelectionUp() As Boolean

        Function EditShowPropertiesDialog() As Boolean

#End Region

#Region "Zwischenablage"

        ReadOnly Property ClipboardCopyed() As Boolean

        Function FindDrawObject(ByVal vPoint As Point) As IDrawObject

        Function GetDrawObjects() As IDrawObject()

        Function GetRoiIndex(ByVal vDrawObject As IDrawObject) As Integer

        Function EditPaste() As Boolean

#End Region

#Region "Procedures"

        Sub MoveSelection(ByVal xDelta As Integer, ByVal yDelta As Integer)

        Sub SetDirty()

        Sub AddNewDrawObjectArray(ByVal vDrawObjectArray As IDrawObject())

        Sub AddNewDrawObject(ByVal vDrawObject As IDrawObject)

        Sub CopyClip(ByVal g As Graphics, ByVal vRectangle As Rectangle)

        Sub CopyClip(ByVal g As Graphics)

        Sub SetDrawAreaSizeCur(ByVal vWidth As Integer, ByVal vHeight As Integer)

        ''' <summary>
        ''' Both overloads take the row-order flag together with the size, so the maximum size and
        ''' the row order are always set in one call.
        ''' </summary>
        Sub SetDrawAreaSizeMax(ByVal vSize As Size, ByVal vBottomTop As Boolean)

        Sub SetDrawAreaSizeMax(ByVal vWidth As Integer, ByVal vHeight As Integer, ByVal vBottomTop As Boolean)

        Sub EditUnselectAll()

        Sub EditSelectAll()

        Sub EditSelectObjects(ByVal vDrawObjectArray As IDrawObject())

        Sub EditPaste(ByVal vX As Integer, ByVal vY As Integer)

        Sub EditDeleteAll()

        Sub DrawNetSelection(ByVal g As Graphics)

#End Region

#Region "Events"

        ''' <summary>
        ''' Event names begin with an underscore, and subscribers must use these exact names with
        ''' AddHandler or Handles.
        ''' </summary>
        Event _EDrawObjectCreated(ByVal sender As Object, ByVal e As Core.EventArgs.DrawObjectCreatedEventArgs)
        Event _EDrawObjectDeleted(ByVal sender As Object, ByVal e As Core.EventArgs.DrawObjectDeletedEventArgs)
        Event _EDrawObjectEditted(ByVal sender As Object, ByVal e As Core.EventArgs.DrawObjectEdittedEventArgs)
        Event _EDrawObjectMove(ByVal sender As Object, ByVal e As Core.EventArgs.DrawObjectMoveEventArgs)
        Event _EDrawObjectMoveEnd(ByVal sender As Object, ByVal e As Core.EventArgs.DrawObjectMoveEndEventArgs)
        Event _EDrawObjectPaint(ByVal sender As Object, ByVal e As Core.EventArgs.DrawObjectPaintEventArgs)
        Event _EDrawObjectResize(ByVal sender As Object, ByVal e As Core.EventArgs.DrawObjectResizeEventArgs)
        Event _EDrawObjectResizeEnd(ByVal sender As Object, ByVal e As Core.EventArgs.DrawObjectResizeEndEventArgs)
        Event _EDrawObjectSelectionChanged(ByVal sender As Object, ByVal e As Core.EventArgs.DrawObjectSelectionChangedEventArgs)
        Event _ActiveToolChanged(ByVal sender As Object, ByVal e As System.EventArgs)

#End Region

    End Interface

    ''' <summary>
    ''' IDrawAreaFile redeclares SetDirty with the same signature as IDrawAreaBase.SetDirty, so an
    ''' implementing class must map both members, which it can do with one method.
    ''' </summary>
    Public Interface IDrawAreaFile
        Inherits IDrawAreaBase, IReadOnly

#Region "FileManager"

        ReadOnly Property IsFileLoading() As Boolean

        ReadOnly Property FileManager() As IFileManager

        ReadOnly Property IsFileSaving() As Boolean

        Function EditFileNew(ByVal vCheckChanges As Boolean) As Boolean

        Function LoadFromFile(ByVal vFullFilename As String) As Boolean

        Event _DrawObjectLoadedFromStream(ByVal sender As Object, ByVal e As Core.EventArgs.DrawObjectLoadEventArgs)

        Function SaveFile(ByVal vFullFilename As String) As Boolean

        Event _DrawObjectSavedToStream(ByVal sender As Object, ByVal e As Core.EventArgs.DrawObjectSaveEventArgs)

        Sub SetDirty()

        ''' <summary>
        ''' FileManager is read-only, so a manager can be attached only through SetFileManager.
        ''' </summary>
        Sub SetFileManager(ByVal vFileManager As IFileManager)

#End Region

    End Interface

End Namespace
