''' <summary>
''' Basisklasse der Fortschritts-Ereignisse: Wert zwischen ProgressMinimum und ProgressMaximum,
''' Cancel zum Abbrechen.
''' </summary>
<Serializable()> <System.Diagnostics.DebuggerDisplay("{ToString}")> <System.Diagnostics.DebuggerNonUserCode>
Public Class ProgressedEventArgs : Inherits SourceObjectEventArgs
  Private _value As Integer
  Private _cancel As Boolean
  Friend _minimum As Integer = 0
  Friend _maximum As Integer = 100
  Friend _toolvisible As Boolean = True
  Public Overrides Function ToString() As String
    Return String.Format("{0}%", _value)
  End Function
  Public Sub New(py As Py, progressvalue As Integer, cancel As Boolean)
    MyBase.New(py)
    _value = progressvalue
    _cancel = cancel
  End Sub
  Public ReadOnly Property ProgressValue As Integer
    Get
      Return _value
    End Get
  End Property
  Public ReadOnly Property ProgressMinimum As Integer
    Get
      Return _minimum
    End Get
  End Property
  Public ReadOnly Property ProgressMaximum As Integer
    Get
      Return _maximum
    End Get
  End Property
  ''' <summary>
  ''' Set by a handler to stop the running operation.
  ''' </summary>
  Public Overridable Property Cancel As Boolean
    Get
      Return _cancel
    End Get
    Set(value As Boolean)
      _cancel = value
    End Set
  End Property
  ''' <summary>
  ''' Whether a progress tool should show this step.
  ''' </summary>
  Public ReadOnly Property ToolVisible As Boolean
    Get
      Return _toolvisible
    End Get
  End Property
End Class

''' <summary>
''' Fortschritt beim Verbinden: der zuletzt geprüfte Parameter.
''' </summary>
<Serializable()> <System.Diagnostics.DebuggerDisplay("{ToString}")> <System.Diagnostics.DebuggerNonUserCode>
Public Class ConnectingProgressedEventArgs : Inherits ProgressedEventArgs
  Private _padt As ParameterHeader
  Public Sub New(py As Py, padt As ParameterHeader, progressvalue As Integer, cancel As Boolean)
    MyBase.New(py, progressvalue, cancel)
    _padt = padt
  End Sub
  Public ReadOnly Property ParameterHeader As ParameterHeader
    Get
      Return _padt
    End Get
  End Property
  ''' <summary>
  ''' The parameter when it was found supported (a ParameterData), else Nothing.
  ''' </summary>
  Public ReadOnly Property SupportedParameterData As ParameterData
    Get
      Return TryCast(_padt, ParameterData)
    End Get
  End Property
End Class
<Serializable()> Public Class DeviceConnectingProgressedEventArgs : Inherits ConnectingProgressedEventArgs
  Public Sub New(py As Py, padt As ParameterHeader, progressvalue As Integer, cancel As Boolean)
    MyBase.New(py, padt, progressvalue, cancel)
  End Sub
End Class
<Serializable()> Public Class SensorConnectingProgressedEventArgs : Inherits ConnectingProgressedEventArgs
  Public Sub New(py As Py, padt As ParameterHeader, progressvalue As Integer, cancel As Boolean)
    MyBase.New(py, padt, progressvalue, cancel)
  End Sub
End Class

''' <summary>
''' Fortschritt beim Abarbeiten der Warteschlange (Laden) eines Py.
''' </summary>
<Serializable()> <System.Diagnostics.DebuggerDisplay("{ToString}")> <System.Diagnostics.DebuggerNonUserCode>
Public Class LoadProgressedEventArgs : Inherits ProgressedEventArgs
  Private _paramname As String
  Public Sub New(py As Py, paramname As String, progressvalue As Integer, cancel As Boolean, toolvisible As Boolean)
    MyBase.New(py, progressvalue, cancel)
    _paramname = paramname
    _toolvisible = toolvisible
  End Sub
  Public ReadOnly Property ParameterName As String
    Get
      Return _paramname
    End Get
  End Property
End Class

''' <summary>
''' Fortschritt von SelectParameters: Wert von ProgressMaximum (Anzahl der Header).
''' </summary>
<Serializable()> <System.Diagnostics.DebuggerDisplay("{ToString}")> <System.Diagnostics.DebuggerNonUserCode>
Public Class SelectParametersProgressed : Inherits ProgressedEventArgs
  Public Sub New(progressvalue As Integer, maximum As Integer, cancel As Boolean)
    MyBase.New(Nothing, progressvalue, cancel)
    _maximum = maximum
  End Sub
End Class

''' <summary>
''' Fortschritt beim Laden einer Konfigurationsdatei.
''' </summary>
<Serializable()> <System.Diagnostics.DebuggerDisplay("{ToString}")> <System.Diagnostics.DebuggerNonUserCode>
Public Class FileLoadProgressedEventArgs : Inherits ProgressedEventArgs
  Private _devs As DeviceCollection
  Public Sub New(devs As DeviceCollection, progressvalue As Integer, cancel As Boolean)
    MyBase.New(Nothing, progressvalue, cancel)
    _devs = devs
  End Sub
  Public ReadOnly Property DeviceCollection As DeviceCollection
    Get
      Return _devs
    End Get
  End Property
End Class
