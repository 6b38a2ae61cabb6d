' Defines event-argument classes for drawing-object operations. The shared base holds an array of
' affected objects plus a DrawObjectHandlingType. Every derived constructor fixes that type, so
' one handler typed on the base can branch on HandlingType. The Load and Save variants also carry
' the FileSerializationEventArgs of the file operation. The Paint variant exposes the clip
' rectangle and Graphics of the PaintEventArgs it wraps. DrawObjectEventArgs stands apart and
' carries a single object rather than an array.
Namespace EventArgs
    Public Class DrawObjectEdittedEventArgs
        Inherits System.EventArgs

        ''' <summary>
        ''' Stores the caller's array reference without copying, so any later change to its elements
        ''' is visible to every reader of DrawObjects.
        ''' </summary>
        Public Sub New(ByVal vEdittedDrawObjects() As INTERFACEs.IDrawObject, ByVal vHandlingType As Enums.DrawObjectHandlingType)
            _vDrawObjects = vEdittedDrawObjects
            _vHandlingType = vHandlingType
        End Sub

#Region "Fields"

        Private _vDrawObjects() As INTERFACEs.IDrawObject
        Private _vHandlingType As Enums.DrawObjectHandlingType

#End Region
        Public ReadOnly Property DrawObjects As INTERFACEs.IDrawObject()
            Get
                Return _vDrawObjects
            End Get
        End Property
        Public ReadOnly Property HandlingType As Enums.DrawObjectHandlingType
            Get
                Return _vHandlingType
            End Get
        End Property
    End Class
    Public Class DrawObjectCreatedEventArgs
        Inherits DrawObjectEdittedEventArgs

        Public Sub New(ByVal vCreatedDrawObjects() As INTERFACEs.IDrawObject)
            ' Each subclass below follows this pattern: it takes only the objects and passes a
            ' fixed handling type, so callers cannot mislabel the operation.
            MyBase.New(vCreatedDrawObjects, Enums.DrawObjectHandlingType.Created)

        End Sub
    End Class

    Public Class DrawObjectDeletedEventArgs
        Inherits DrawObjectEdittedEventArgs

        Public Sub New(ByVal vCreatedDrawObjects() As INTERFACEs.IDrawObject)
            MyBase.New(vCreatedDrawObjects, Enums.DrawObjectHandlingType.Deleted)

        End Sub
    End Class
    ''' <summary>
    ''' DebuggerNonUserCode makes the debugger step over this class.
    ''' </summary>
    <DebuggerNonUserCode()>
    Public Class DrawObjectEventArgs
        Inherits System.EventArgs
        Sub New(ByVal drawObject As INTERFACEs.IDrawObject)
            _DrawObject = drawObject
        End Sub
#Region "Fields"
        Private _DrawObject As INTERFACEs.IDrawObject
#End Region

        ReadOnly Property DrawObject() As INTERFACEs.IDrawObject
            Get
                Return _DrawObject
            End Get
        End Property
    End Class

    Public Class DrawObjectLoadEventArgs
        Inherits DrawObjectEdittedEventArgs

        ''' <summary>
        ''' The serialization arguments are kept alongside the objects, so a Load handler can see
        ''' which file operation produced them.
        ''' </summary>
        Public Sub New(ByVal vCreatedDrawObjects() As INTERFACEs.IDrawObject, ByVal vSerializationEventArgs As EventArgs.FileSerializationEventArgs)
            MyBase.New(vCreatedDrawObjects, Enums.DrawObjectHandlingType.Load)
            _SerializationEventArgs = vSerializationEventArgs
        End Sub
        Private _SerializationEventArgs As FileSerializationEventArgs
        Public ReadOnly Property FileSerializationEventArgs As FileSerializationEventArgs
            Get
                Return _SerializationEventArgs
            End Get
        End Property
    End Class
    Public Class DrawObjectSaveEventArgs
        Inherits DrawObjectEdittedEventArgs

        Public Sub New(ByVal vCreatedDrawObjects() As INTERFACEs.IDrawObject, ByVal vSerializationEventArgs As EventArgs.FileSerializationEventArgs)
            MyBase.New(vCreatedDrawObjects, Enums.DrawObjectHandlingType.Save)
            _SerializationEventArgs = vSerializationEventArgs

        End Sub
        Private _SerializationEventArgs As FileSerializationEventArgs
        Public ReadOnly Property FileSerializationEventArgs As FileSerializationEventArgs
            Get
                Return _SerializationEventArgs
            End Get
        End Property
    End Class

    Public Class DrawObjectMoveEndEventArgs
        Inherits DrawObjectEdittedEventArgs
        ''' <summary>
        ''' The end of a move reports Moved, while the move in progress reports Move. Resized and
        ''' Resize form the same pair below.
        ''' </summary>
        Public Sub New(ByVal vCreatedDrawObjects() As INTERFACEs.IDrawObject)
            MyBase.New(vCreatedDrawObjects, Enums.DrawObjectHandlingType.Moved)
        End Sub
    End Class

    Public Class DrawObjectMoveEventArgs
        Inherits DrawObjectEdittedEventArgs

        Public Sub New(ByVal vCreatedDrawObjects() As INTERFACEs.IDrawObject)
            MyBase.New(vCreatedDrawObjects, Enums.DrawObjectHandlingType.Move)

        End Sub
    End Class

    Public Class DrawObjectResizeEndEventArgs
        Inherits DrawObjectEdittedEventArgs
        Public Sub New(ByVal vCreatedDrawObjects() As INTERFACEs.IDrawObject)
            MyBase.New(vCreatedDrawObjects, Enums.DrawObjectHandlingType.Resized)

        End Sub
    End Class

    Public Class DrawObjectResizeEventArgs
        Inherits DrawObjectEdittedEventArgs
        Public Sub New(ByVal vCreatedDrawObjects() As INTERFACEs.IDrawObject)
            MyBase.New(vCreatedDrawObjects, Enums.DrawObjectHandlingType.Resize)

        End Sub
    End Class

    Public Class DrawObjectSelectionChangedEventArgs
        Inherits DrawObjectEdittedEventArgs

        Public Sub New(ByVal vCreatedDrawObjects() As INTERFACEs.IDrawObject)
            ' An empty array means the selection was cleared: Length 0 gives Unselect, and Length
            ' 3 gives Select. The array must not be Nothing, because .Length is read before the
            ' base constructor runs.
            MyBase.New(vCreatedDrawObjects, IIf(vCreatedDrawObjects.Length = 0, Enums.DrawObjectHandlingType.Unselect, Enums.DrawObjectHandlingType.Select))

        End Sub
    End Class

    Public Class DrawObjectPaintEventArgs
        Inherits DrawObjectEdittedEventArgs

        Public Sub New(ByVal vCreatedDrawObjects() As INTERFACEs.IDrawObject, ByVal e As PaintEventArgs)
            MyBase.New(vCreatedDrawObjects, Enums.DrawObjectHandlingType.Paint)
            ' Keeps the whole PaintEventArgs; the two properties below read from it on demand.
            _e = e
        End Sub
        Private _e As PaintEventArgs
        Public ReadOnly Property ClipRectangle As Rectangle
            Get
                Return _e?.ClipRectangle
            End Get
        End Property
        Public ReadOnly Property Graphics As System.Drawing.Graphics
            Get
                ' Returns Nothing when no PaintEventArgs was supplied.
                Return _e?.Graphics
            End Get
        End Property
    End Class
End Namespace
