Option Explicit On
Option Strict On
Option Infer On

Namespace Classes

  ''' <summary>
  ''' Control base class for drag and drop operations
  ''' Min requirements: set DataFormats and HandlePresentedData method
  ''' </summary>
  Public MustInherit Class ToolDragDropBase
    Implements INTERFACEs.IDisposableEx

    ''' <summary>
    ''' WithEvents ties the Handles clauses below to whatever control is assigned. Setting it to
    ''' Nothing detaches them.
    ''' </summary>
    Friend WithEvents _container As Control
    ''' <summary>
    ''' The AllowDrop value the container had before the constructor set it to True; Dispose
    ''' restores it.
    ''' </summary>
    Friend _AllowDrop_Backup As Boolean

    Public Sub New(ByVal containter As Control)
      _container = containter

      ' A Nothing container is accepted; Enabled then stays False.
      If (containter IsNot Nothing) Then
        _AllowDrop_Backup = _container.AllowDrop
        _container.AllowDrop = True
      End If
    End Sub

    ''' <summary>
    ''' Indicates whether the instance is disposed.
    ''' </summary>
    Public ReadOnly Property IsDisposed() As Boolean Implements INTERFACEs.IDisposableEx.IsDisposed
      Get
        Return _IsDisposed
      End Get
    End Property

    Private _IsDisposed As Boolean

    ''' <summary>
    ''' This method releases unmanaged resources.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
      If Not _IsDisposed Then
        If disposing Then
          If _container IsNot Nothing Then _container.AllowDrop = _AllowDrop_Backup
          _container = Nothing
        End If
      End If
      ' Marked disposed even when disposing is False. In that case _container and its handlers
      ' stay attached.
      _IsDisposed = True
    End Sub

    ''' <summary>
    ''' Release all resources used by the current instance of the IDisposable class.
    ''' </summary>
    Public Sub Dispose() Implements INTERFACEs.IDisposableEx.Dispose
      Dispose(True)
      GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' _container DragEnter event
    ''' </summary>
    Private Sub _container_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles _container.DragEnter
      Try
        ' Refusing here also prevents the drop, since DragDrop follows only when the effect is not
        ' None.
        If Not Enabled Then
          e.Effect = DragDropEffects.None
          Return
        End If

        ' Only the format named by DataFormats is accepted.
        If e.Data.GetDataPresent(DataFormats) Then
          e.Effect = Effect
        Else
          e.Effect = DragDropEffects.None
        End If

      Catch ex As Exception
        Basics.HandleException(Me, ex)
      End Try
    End Sub

    ''' <summary>
    ''' _container DragDrop event
    ''' </summary>
    Private Sub _container_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles _container.DragDrop
      Try
        ' GetData can return Nothing, so HandlePresentedData has to cope with it.
        HandlePresentedData(e.Data.GetData(DataFormats))

      Catch ex As Exception
        Basics.HandleException(Me, ex)
      End Try
    End Sub

    ''' <summary>
    ''' Enabled
    ''' </summary>
    Protected Overridable ReadOnly Property Enabled() As Boolean
      Get
        If _container Is Nothing Then Return False

        Return True
      End Get
    End Property

    Protected MustOverride ReadOnly Property DataFormats() As String

    Protected MustOverride ReadOnly Property Effect() As DragDropEffects

    Protected MustOverride Sub HandlePresentedData(ByVal data As Object)

  End Class

End Namespace
