' Event data for parameter and function results from a Device or Sensor source.
' ParameterNameEventArgs adds only the parameter's short name. ReadParameterCompletedEventArgs
' adds the read value, the parameter property and a masked flag, and at construction derives a
' display text and a display maximum from the parameter's metadata. That metadata, the supported
' flag and the last read error are looked up on the source at each access.
' RunFunctionCompletedEventArgs records a function call's name, arguments, return value as text
' and any exception.
Imports System.ComponentModel
Imports System.Security.Permissions


''' <summary>
''' Parametername.
''' Devices.ReadSupportedParameterCompleted.
''' </summary>
''' <seeDevice></seeDevice>
''' <seeSensor></seeSensor>
<Serializable()> <System.Diagnostics.DebuggerDisplay("{ToString}")> <System.Diagnostics.DebuggerNonUserCode> _
Public Class ParameterNameEventArgs : Inherits SourceObjectEventArgs

  Private _paramname As String
  Public Sub New(ByVal py As Py, ByVal paramname As String)
    MyBase.New(py)
    _paramname = paramname

  End Sub
  Public Overridable ReadOnly Property ParameterName() As String
    Get
      Return _paramname
    End Get
  End Property


End Class
''' <summary>
''' Funktionen.
''' </summary>
''' <seeDevice></seeDevice>
''' <seeSensor></seeSensor>
<Serializable()> <System.Diagnostics.DebuggerDisplay("{ToString}")> <System.Diagnostics.DebuggerNonUserCode> _
Public Class RunFunctionCompletedEventArgs : Inherits SourceObjectEventArgs

  Private _functionname As String
  Private _functionargs As String()
  Private _functionreturnvalue As String
  Private _exception As System.Exception
  Public Overrides Function ToString() As String
    ' Example: return value "OK", source text "Dev1" and function "Reset" give "OK=Dev1.Reset".
    Return String.Format("{0}={1}.{2}", FunctionReturnValue, SourceObject.ToString, FunctionName)
  End Function

  Public Sub New(ByVal py As Py, ByVal functionname As String, ByVal functionargs As String(), ByVal functionreturnvalue As Object, ByVal exception As System.Exception)
    MyBase.New(py)
    Me._functionname = functionname
    Me._functionargs = functionargs
    ' CStr converts the return value to text once, here; a value that cannot be converted to
    ' String raises InvalidCastException from the constructor.
    Me._functionreturnvalue = CStr(functionreturnvalue)
    Me._exception = exception

  End Sub


  Public ReadOnly Property FunctionName() As String
    Get
      Return _functionname
    End Get
  End Property

  Public ReadOnly Property FunctionArgs() As String()
    Get
      Return _functionargs
    End Get
  End Property

  Public ReadOnly Property FunctionReturnValue() As String
    Get
      Return _functionreturnvalue
    End Get
  End Property

  Public ReadOnly Property Exception() As System.Exception
    Get
      Return _exception
    End Get
  End Property

End Class
''' <summary>
''' Daten des Ereignisses "Device.ReadSupportedparameterCompleted"
''' , "Sensors.ReadSupportedparameterCompleted" und "DeviceDriver.ReadSupportedparameterCompleted".
''' <seeDevice></seeDevice>
''' <seeSensor></seeSensor>
''' <seeDeviceDriver></seeDeviceDriver>
''' </summary>
<Serializable()> <System.Diagnostics.DebuggerDisplay("{ToString}")> _
Public Class ReadParameterCompletedEventArgs : Inherits ParameterNameEventArgs

  Private _paramproperty As API.Parameter.Parameter.ParameterProperty
  Private _readvalue As String
  Private _valuetext As String
  Private _valuetextmaximum As String
  Private _parameterreadvaluemasked As Boolean
  Public Overrides Function ToString() As String
    ' The class label is always the DeviceCollection type name; value "12.5", parameter "Temp",
    ' property text P and no error message give "12.5 = DeviceCollection.ReadParameter (Temp, P,
    ' err=)".
    Return String.Format("{4} = {0}.{1} ({2}, {3}, err={5})", GetType(DeviceCollection).Name, "ReadParameter", ParameterName, ParameterProperty.ToString, ParameterReadValue, ParameterReadLastErrorMessage)
  End Function

  Public Sub New(ByVal py As Py, ByVal paramname As String, ByVal paramproperty As API.Parameter.Parameter.ParameterProperty, ByVal readvalue As String, ByVal masked As Boolean)
    MyBase.New(py, paramname)
    _readvalue = readvalue
    _paramproperty = paramproperty
    _parameterreadvaluemasked = masked
    ' Runs last because it reads the stored read value and masked flag, and looks up metadata
    ' through SourceObject and ParameterName, which the base constructors set.
    ctrTextMaximum()
  End Sub


  Public Overridable ReadOnly Property ParameterProperty() As API.Parameter.Parameter.ParameterProperty
    Get
      Return _paramproperty
    End Get
  End Property
  ''' <summary>
  ''' Wert für diesen Parameter vom letzten oder diesem Lesevorgang oder leer wenn der Wert nicht gelesen werden kann.
  ''' Die  Eigenschaft ParameterSupported zeigt an, ob der Parameter unterstützt ist.
  ''' </summary>
  ''' <value>Der Wert ist leer "" wenn der Parameter nie gelesen werden konnte.</value>
  ''' <returns>Der Wert ist leer "" wenn der Parameter nie gelesen werden konnte.</returns>
  Public Overridable ReadOnly Property ParameterReadValue() As String
    Get
      Return _readvalue
    End Get
  End Property

  ''' <summary>
  ''' Anzeigewert.
  ''' </summary>
  ''' <returns>Anzeigewert.</returns>
  Public ReadOnly Property ParameterReadValueText() As String
    Get
      Return _valuetext
    End Get
  End Property
  ''' <summary>
  ''' Maximalanzeigewert.
  ''' </summary>
  ''' <returns>Maximalanzeigewert.</returns>
  Public ReadOnly Property ParameterReadValueTextMaximum() As String
    Get
      Return _valuetextmaximum
    End Get
  End Property
  ''' <summary>
  ''' Both display texts start as the raw read value and keep it whenever a step below does not
  ''' apply. Example in a culture with '.' as decimal separator: read value "12.345", Format "0.0",
  ''' Unit "V" and Maximum "30V" give the text "12.3" and the maximum "+30.0V".
  ''' </summary>
  Private Sub ctrTextMaximum()
    _valuetext = ParameterReadValue
    _valuetextmaximum = _valuetext
    Dim paramdata = Me.ParameterData

    If paramdata Is Nothing Then Exit Sub

    Dim parameterNumericItems = paramdata.Unit
    ' Formatting needs a measurable parameter, an unmasked value, a non-empty Format and an empty
    ' last error message from the source.
    If paramdata.Measurable AndAlso _
       Not ParameterReadValueMasked AndAlso _
       Not String.IsNullOrEmpty(paramdata.Format) AndAlso Not Me.ParameterReadFailed Then
      Dim parameterNumericValue As Single = 0
      ' Single.TryParse uses the current culture; a read value that does not parse leaves the raw
      ' text in place.
      If Single.TryParse(ParameterReadValue, parameterNumericValue) Then
        ' When PresentParameterRequired is True, no formatting is applied at all.
        If paramdata.PresentParameterRequired = False Then
          _valuetext = parameterNumericValue.ToString(paramdata.Format)
          Dim maximumtext As String
          maximumtext = paramdata.Maximum
          ' Einheit entfernen, um den Zahlenwert zu erhalten
          If paramdata.Unit <> "" Then maximumtext = maximumtext.Replace(paramdata.Unit, "")

          ' The numeric variable is reused for the maximum; if the stripped maximum does not
          ' parse, the maximum shows the formatted value without a plus sign or unit.
          If Single.TryParse(maximumtext, parameterNumericValue) Then
            _valuetextmaximum = "+" & parameterNumericValue.ToString(paramdata.Format) & paramdata.Unit
          Else
            _valuetextmaximum = _valuetext
          End If
        End If
      End If
    End If
  End Sub
  Public Overridable ReadOnly Property ParameterSupported() As Boolean
    Get
      Return Me.ParameterHeader IsNot Nothing
    End Get
  End Property
  Public Overridable ReadOnly Property ParameterReadValueMasked() As Boolean
    Get
      Return _parameterreadvaluemasked
    End Get
  End Property
  Public Overridable ReadOnly Property ParameterHeader() As ParameterHeader
    Get
      If SourceObject Is Nothing Then Return Nothing
      ' Not cached: every call searches the source again, and ParameterData alone triggers this
      ' lookup up to three times.
      Return SourceObject.FindSupportedParameterByShortName(ParameterName)
    End Get
  End Property
  Public Overridable ReadOnly Property ParameterData() As ParameterData
    Get
      If Me.ParameterHeader Is Nothing Then Return Nothing
      ' Only headers reporting IsParameterData are cast; any other header yields Nothing, which
      ' also makes ctrTextMaximum keep the raw text.
      If Not Me.ParameterHeader.IsParameterData Then Return Nothing
      Return CType(Me.ParameterHeader, ParameterData)
    End Get
  End Property

  Public Overridable ReadOnly Property ParameterReadLastErrorMessage() As String
    Get
      If SourceObject Is Nothing Then Return Nothing
      ' Returns the source's current last read error, not one captured with this event;
      ' ParameterReadFailed turns any non-empty message into True.
      Return _py.ReadParameterLastErrorMessage
    End Get
  End Property
  Public Overridable ReadOnly Property ParameterReadFailed() As Boolean
    Get
      Return Not String.IsNullOrEmpty(ParameterReadLastErrorMessage)
    End Get
  End Property
End Class
