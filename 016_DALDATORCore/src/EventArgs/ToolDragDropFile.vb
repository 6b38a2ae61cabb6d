' Event arguments that carry dropped file paths, and a drag-and-drop tool attached to a container
' that accepts file drops with the copy effect. When the base hands over dropped data, the tool
' casts it to a string array and raises _FilesDropped only if at least one path is present.
Imports System.Windows.Forms

Namespace EventArgs

    Public Class FilesDroppedEventArgs
        Inherits System.EventArgs

#Region "Fields"

        ''' <summary>
        ''' Stored as a general Array; FileArray casts it back to a string array on each read.
        ''' </summary>
        Friend _fileArray As Array

#End Region 'Fields

#Region "Properties"

        ReadOnly Property FileArray As String()
            Get
                Return DirectCast(_fileArray, String())
            End Get
        End Property

#End Region 'Properties

#Region "Constructor"

        Public Sub New(ByVal fileArray As String())
            _fileArray = fileArray
        End Sub

#End Region 'Constructor

    End Class

End Namespace

Namespace Classes

    Public Class ToolDragDropFile
        Inherits ToolDragDropBase

#Region "Events"

        Public Event _FilesDropped(sender As Object, e As EventArgs.FilesDroppedEventArgs)

#End Region

#Region "Constructor"

        Public Sub New(ByVal container As Control)
            MyBase.New(container)
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If IsDisposed Then
                Exit Sub
            End If

            MyBase.Dispose(disposing)

        End Sub

#End Region

#Region "Methods"

        ''' <summary>
        ''' The data comes in the file-drop format named by DataFormats, so it is cast to an array
        ''' of path strings.
        ''' </summary>
        Protected Overrides Sub HandlePresentedData(data As Object)
            Dim fileArray As String() = DirectCast(DirectCast(data, Array), String())

            ' Nothing or an empty array raises no event, so handlers always receive at least one
            ' path.
            If fileArray Is Nothing Then
                Exit Sub
            End If

            If fileArray.Length = 0 Then
                Exit Sub
            End If

            OnFilesDropped(New EventArgs.FilesDroppedEventArgs(fileArray:=fileArray))

        End Sub

        Protected Sub OnFilesDropped(e As EventArgs.FilesDroppedEventArgs)
            RaiseEvent _FilesDropped(Me, e)
        End Sub

#End Region

#Region "Tools"

#Region "Definitions"

        ''' <summary>
        ''' Adds no conditions of its own, so the tool is enabled exactly when the base is.
        ''' </summary>
        Protected Overrides ReadOnly Property Enabled As Boolean
            Get
                If Not MyBase.Enabled Then
                    Return False
                End If

                Return True
            End Get
        End Property

        Protected Overrides ReadOnly Property DataFormats As String
            Get
                Return System.Windows.Forms.DataFormats.FileDrop
            End Get
        End Property

        Protected Overrides ReadOnly Property Effect As DragDropEffects
            Get
                Return DragDropEffects.Copy
            End Get
        End Property

#End Region
#End Region

    End Class

End Namespace
