' Base for accepting drops onto an existing control. It turns on AllowDrop for the control and
' accepts a drag only when the data offers the format named by DataFormats. The dropped data in
' that format is handed to HandlePresentedData. Dispose puts the control's original AllowDrop
' value back and detaches from it.
Imports DALDATOR.Core.Helper


Namespace Classes

  Public MustInherit Class ToolDragDropBase
    Implements INTERFACEs.IDisposableEx

    Protected MustOverride ReadOnly Property DataFormats() As String
    Protected MustOverride ReadOnly Property Effect() As DragDropEffects
    Protected MustOverride Sub HandlePresentedData(data As Object)


    Friend WithEvents _container As Control
    Friend _AllowDrop_Backup As Boolean

    ''' <summary>
    ''' A Nothing container is accepted: no events are hooked and Enabled stays False.
    ''' </summary>
    Sub New(containter As Control)
      _container = containter
      If containter Is Nothing Then Exit Sub
      _AllowDrop_Backup = _container.AllowDrop
      _container.AllowDrop = True
    End Sub

    Public ReadOnly Property IsDisposed() As Boolean Implements INTERFACEs.IDisposableEx.IsDisposed
      <System.Diagnostics.DebuggerStepThrough()> _
      Get
        Return _IsDisposed
      End Get
    End Property
    Private _IsDisposed As Boolean

    Protected Overridable Sub Dispose(disposing As Boolean)
      If _IsDisposed Then Exit Sub
      If disposing Then
        If _container IsNot Nothing Then _container.AllowDrop = _AllowDrop_Backup
        ' Clearing the WithEvents field also removes the DragEnter and DragDrop handlers.
        _container = Nothing
      End If
      _IsDisposed = True
    End Sub

    Public Sub Dispose() Implements INTERFACEs.IDisposableEx.Dispose
      Dispose(True)
      GC.SuppressFinalize(Me)
    End Sub

    Private Sub _container_DragEnter(sender As Object, e As DragEventArgs) Handles _container.DragEnter
      Try
        ' Enabled is False once the container is gone; derived classes can override it to refuse
        ' drops.
        If Not Enabled Then
          e.Effect = DragDropEffects.None
          Exit Sub
        End If

        If e.Data.GetDataPresent(DataFormats) Then
          e.Effect = Effect
        Else
          e.Effect = DragDropEffects.None
        End If

      Catch ex As Exception
        HandleException(Me, ex)
      End Try
    End Sub

    Private Sub _container_DragDrop(sender As Object, e As DragEventArgs) Handles _container.DragDrop
      Try
        ' Windows Forms raises DragDrop only when DragEnter left a non-None effect, so the data is
        ' read in the same format that was checked there.
        HandlePresentedData(e.Data.GetData(DataFormats))
      Catch ex As Exception
        HandleException(Me, ex)
      End Try
    End Sub

    Protected Overridable ReadOnly Property Enabled() As Boolean
      Get
        If _container Is Nothing Then Return False
        Return True
      End Get
    End Property

  End Class

End Namespace
