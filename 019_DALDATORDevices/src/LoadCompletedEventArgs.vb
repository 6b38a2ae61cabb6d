Imports System.ComponentModel
Imports System.Security.Permissions


''' <summary>
''' Daten des Ereignisses "LoadCompleted"; wird nach dem Laden ausgelöst.
''' </summary>
<Serializable()> <System.Diagnostics.DebuggerDisplay("{ToString}")> <System.Diagnostics.DebuggerNonUserCode> _
Public Class LoadCompletedEventArgs : Inherits SourceObjectEventArgs

  ''' <summary>
  ''' Friend, so assembly code can still change the value after construction even though
  ''' ToolVisible is read-only outside.
  ''' </summary>
  Friend _toolvisible As Boolean
  Public Overrides Function ToString() As String
    ' Same text as the base, so _py must not be Nothing here.
    Return MyBase.ToString
  End Function
  Public Sub New(ByVal py As Py, toolvisible As Boolean)
    MyBase.New(py)
    _toolvisible = toolvisible
  End Sub
  ''' <summary>
  ''' Configdialog darf angezeigt werden.
  ''' </summary>
  Public ReadOnly Property ToolVisible() As Boolean
    Get
      Return _toolvisible
    End Get
  End Property
End Class
