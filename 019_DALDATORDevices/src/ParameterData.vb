''' <summary>
''' contains the present parameter values
''' </summary>
<System.Serializable()>
<DebuggerDisplay("{ToString}")>
Public Class ParameterData : Inherits ParameterHeader

    ''' <summary>
    ''' Backing fields filled by SetPresentedData. Strings keep the raw text from the presenting
    ''' call, while flags and numbers hold parsed results with fallbacks for text that does not
    ''' parse.
    ''' </summary>
    Private _sup As Boolean
    Private _vis As Boolean
    Private _ena As Boolean
    Private _rdo As Boolean
    Private _masked As Boolean
    Private _max As String
    Private _min As String
    Private _rangetext As String
    Private _value As String
    Private _uni As String
    Private _items As String()
    Private _itemstostring As String
    Private _txt As String
    Private _type As String
    Private _dig As Integer
    Private _fac As Single
    Private _sig As Boolean
    ''' <summary>
    ''' Starts True, so a new instance reports PresentParameterRequired until SetPresentedData runs.
    ''' _readrequired likewise stays True until a value is stored and becomes True again on
    ''' ResetReadParameterValue.
    ''' </summary>
    Private _presentquired As Boolean = True
    Private _e As PresentingDataEventArgs
    Private _readrequired As Boolean = True
    Private _readparametererrormessage As String
    Private _unmaskedval As String
    Private _unmaskedmax As String
    Private _unmaskedmin As String
    Private _function As String

    ''' <summary>
    ''' Built by the parameterless constructor, which marks it as a template in the base class, so
    ''' its ToString defers to the base.
    ''' </summary>
    Public Shared EmptyParameterData As New ParameterData()
    ''' <summary>
    ''' The shared ToStringCommand picks the form: just the name, the name prefixed by its device or
    ''' by device and sensor, a placeholder while both present and read are pending, or name=value.
    ''' For example, FullName "Gain" with Value "5" gives "Gain=5".
    ''' </summary>
    Public Overrides Function ToString() As String
        If _istemplate Then Return MyBase.ToString
        If ParameterHeader.ToStringCommand = "ParameterName" Then
            Return String.Format("{0}", FullName)
        ElseIf ParameterHeader.ToStringCommand = "PresentingParameterFunction" Then
            If SourceObject Is Nothing Then
                Return String.Format("{0}", FullName)
            ElseIf SourceObject.IsDevice Then
                Return String.Format("{0} - {1}", SourceObject.ToDevice.ToString, FullName)
            ElseIf SourceObject.IsSensor Then
                Return String.Format("{0} - {1} - {2}", SourceObject.ToSensor.Device.ToString, SourceObject.ToSensor.ToString, FullName)
            Else
                ' A SourceObject that is neither device nor sensor has no display form here and
                ' throws.
                Throw New NotImplementedException()
            End If
        ElseIf PresentParameterRequired AndAlso ReadParameterRequired Then
            Return String.Format("{1} {0}", FullName, "<PresentParameterRequired>")
        Else
            Return String.Format("{0}={1}", FullName, Value)
        End If
    End Function

    ''' <summary>
    ''' Compares content, not references: short name, full name, description, both range ends and
    ''' value. Unit, items and flags are not compared, so instances differing only there are equal.
    ''' </summary>
    Public Overloads Shared Operator =(obj1 As ParameterData, obj2 As ParameterData) As Boolean
        'if both null, then return true
        If obj1 Is Nothing AndAlso obj2 Is Nothing Then Return True
        ' Exactly one side Nothing is unequal. Checking this before any member access keeps the
        ' comparison below from dereferencing Nothing.
        If obj1 Is Nothing AndAlso obj2 IsNot Nothing Then Return False
        If obj2 Is Nothing AndAlso obj1 IsNot Nothing Then Return False

        Return obj1.ShortName = obj2.ShortName AndAlso
            obj1.FullName = obj2.FullName AndAlso
            obj1.Description = obj2.Description AndAlso
            obj1.Maximum = obj2.Maximum AndAlso
            obj1.Minimum = obj2.Minimum AndAlso
            obj1.Value = obj2.Value
    End Operator

    Public Overloads Shared Operator <>(obj1 As ParameterData, obj2 As ParameterData) As Boolean
        Return Not (obj1 = obj2)
    End Operator

    Public Sub New()
        MyBase.New()
    End Sub


    Public Sub New(suppparamheader As ParameterHeader, py As Py)
        MyBase.New(suppparamheader, py)
    End Sub

    ''' <summary>
    ''' Fills every presenting field from text supplied with the event args. Boolean and number
    ''' texts that fail to parse fall back to False, digits 0 and factor 1, so bad text never
    ''' throws. The present-required flag is cleared before SetRangeText runs, because SetRangeText
    ''' yields empty text while a present is still required.
    ''' </summary>
    Public Overridable Sub SetPresentedData(e As PresentingDataEventArgs, shortname As String, fullname As String, description As String, supported As String,
        visble As String, enabled As String, [readonly] As String, masked As String, minimum As String, maximum As String,
        value As String, unit As String, items As String(), text As String, digits As String, factor As String, signed As String, type As String, unmaskedval As String, unmaskedmin As String, unmaskedmax As String, [function] As String)

        _e = e

        If Not Boolean.TryParse(supported, _sup) Then _sup = False
        If Not Boolean.TryParse(visble, _vis) Then _vis = False
        If Not Boolean.TryParse(enabled, _ena) Then _ena = False
        If Not Boolean.TryParse([readonly], _rdo) Then _rdo = False
        If Not Boolean.TryParse(masked, _masked) Then _masked = False
        _max = maximum
        _min = minimum
        ' Stores the value and marks the read as done, taking the masked flag and read error from
        ' the SourceObject, which must therefore be set. The masked text is parsed again on the
        ' next line, so the argument's flag is the one that stays.
        SetReadParameterValue(value, MyBase.SourceObject)
        If Not Boolean.TryParse(masked, _masked) Then _masked = False
        _uni = unit
        _items = items
        ' Builds a one-based list: items {"Off","On"} give "(1) Off (2) On " with a trailing
        ' space. An empty array gives "<empty>", and Nothing leaves the earlier text in place.
        If items IsNot Nothing Then
            _itemstostring = ""
            For i = 0 To items.Length - 1
                _itemstostring &= "(" & i + 1 & ") " & items(i) & " "
            Next
            If items.Length = 0 Then
                _itemstostring = "<empty>"
            End If
        End If
        _txt = text
        _type = type
        _function = [function]
        If Not Integer.TryParse(digits, _dig) Then _dig = 0
        ' Text that does not parse falls back to 1, the neutral factor, rather than to 0.
        If Not Single.TryParse(factor, _fac) Then _fac = 1
        If Not Boolean.TryParse(signed, _sig) Then _sig = False
        SetUnmaskedData(unmaskedval, unmaskedmin, unmaskedmax)
        _presentquired = False
        SetRangeText()
    End Sub

    ''' <summary>
    ''' Only an event from its own SourceObject, for the MASKED property, whose masked state matches
    ''' the sender's current state, updates the value. Anything else returns False and changes
    ''' nothing. Otherwise the result is True once the value counts as read.
    ''' </summary>
    Friend Function Py_ReadParameterCompleted(sender As Py, e As ReadParameterCompletedEventArgs) As Boolean
        If Not sender Is MyBase.SourceObject Then Return False

        Select Case e.ParameterProperty
            Case API.Parameter.Parameter.ParameterProperty.MASKED
                If sender.Masked <> e.ParameterReadValueMasked Then Return False
            Case Else
                Return False
        End Select

        SetReadParameterValue(e.ParameterReadValue, e.ParameterReadValueMasked, e.ParameterReadLastErrorMessage)
        Return Not ReadParameterRequired
    End Function

    ''' <summary>
    ''' A failed write returns False and leaves the stored value alone. Otherwise the value is taken
    ''' over together with the sender's masked flag and error message.
    ''' </summary>
    Friend Function Py_ParameterValueChanged(sender As Py, e As ParameterValueChangedEventArgs) As Boolean
        If e.WriteParameterFailed Then Return False
        SetReadParameterValue(e.ParameterReadValue, sender)
        Return Not ReadParameterRequired
    End Function

    Friend Sub SetReadParameterValue(valid_value As String, py As Py)
        SetReadParameterValue(valid_value, py.Masked, py.ReadParameterLastErrorMessage)
    End Sub

    ''' <summary>
    ''' Core setter that the other overload and both event handlers go through. Formatting with {0}
    ''' turns Nothing into an empty string, so Value is never Nothing after a read.
    ''' ResetReadParameterValue is the only way back to Nothing with the read required again.
    ''' </summary>
    Friend Sub SetReadParameterValue(valid_value As String, masked As Boolean, errormessage As String)
        _masked = masked
        _readparametererrormessage = errormessage
        _value = String.Format("{0}", valid_value)
        _readrequired = False
    End Sub

    Friend Sub ResetReadParameterValue()
        _value = Nothing
        _readrequired = True
    End Sub

    Public Overridable Sub PerformParameterReadCompleted(wasmasked As Boolean)
        ' Without a SourceObject this throws with a readable message instead of failing on the
        ' forwarding call.
        If MyBase.SourceObject Is Nothing Then Throw New NullReferenceException("SourceObject=null")
        MyBase.SourceObject.PerformParameterReadCompleted(Me, wasmasked)
    End Sub

#Region "Property"

    Public ReadOnly Property Supported As Boolean
        Get
            Return _sup
        End Get
    End Property

    Public ReadOnly Property Visible As Boolean
        Get
            Return _vis
        End Get
    End Property

    Public ReadOnly Property Enabled As Boolean
        Get
            Return _ena
        End Get
    End Property

    Public ReadOnly Property [ReadOnly] As Boolean
        Get
            Return _rdo
        End Get
    End Property

    Public ReadOnly Property EditRequired As Boolean
        Get
            ' Editing is required only for a supported, visible, enabled, writable parameter
            ' whose single item equals Text. No items count as 0.
            If Not Supported Then Return False
            If Not Visible Then Return False
            If Not Enabled Then Return False
            If [ReadOnly] Then Return False

            Return If(Items?.Length, 0) = 1 AndAlso Items(0) = Text
        End Get
    End Property

    Public ReadOnly Property Masked As Boolean
        Get
            Return _masked
        End Get
    End Property

    Public ReadOnly Property Maximum As String
        Get
            Return _max
        End Get
    End Property


    Public ReadOnly Property Minimum As String
        Get
            Return _min
        End Get
    End Property

    ''' <summary>
    ''' Equal unmasked ends mean there is no range, and the text is empty in either mode. Otherwise
    ''' bmasked picks the masked or the unmasked bounds: 0 and 10 give "0 ... 10".
    ''' </summary>
    Public ReadOnly Property RangeText(bmasked As Boolean) As String
        Get
            If UnmaskedMinimum = UnmaskedMaximum Then Return ""
            If bmasked Then
                Return String.Format("{0} ... {1}", Minimum, Maximum)
            Else
                Return String.Format("{0} ... {1}", UnmaskedMinimum, UnmaskedMaximum)
            End If
        End Get
    End Property

    Public ReadOnly Property RangeText() As String
        Get
            Return _rangetext
        End Get
    End Property

    ''' <summary>
    ''' Caches the text returned by RangeText(). It is called at the end of SetPresentedData, so the
    ''' text is empty for an unsupported parameter and before any present.
    ''' </summary>
    Friend Sub SetRangeText()
        If Not Supported Then
            _rangetext = ""
            Exit Sub
        End If
        If PresentParameterRequired Then
            _rangetext = ""
        Else
            Dim result = ""
            Dim prefix = " ({0} .. {1})"

            ' No items count as 0. With 0 or 1 item, Minimum "0" and Maximum "10" give " (0 ..
            ' 10)" with a leading space. With 2 to 49 items, each item is listed zero-based on
            ' its own line, as "0: Off". With 50 or more, the text falls back to the range.
            Select Case If(Items?.Length, 0)
                Case 0, 1
                    If Minimum = "" Then
                        result = ""
                    ElseIf Minimum = "n.s." OrElse Minimum = Maximum Then
                        ' Formatting an empty argument yields an empty string, so this case also
                        ' shows no range.
                        result = String.Format("{0}", "")
                    Else
                        result = String.Format(prefix, Minimum, Maximum)
                    End If
                Case Is < 50
                    Dim i = 0
                    For Each str As String In Items
                        If result <> "" Then result &= vbNewLine
                        result &= String.Format("{0}:{1}{2}", i, Space(1), str)
                        i += 1
                    Next
                Case Else
                    result &= String.Format(prefix, Minimum, Maximum)
            End Select
            _rangetext = result
        End If
    End Sub


    Public ReadOnly Property Value As String
        Get
            Return _value
        End Get
    End Property

    Public ReadOnly Property Unit As String
        Get
            Return _uni
        End Get
    End Property

    Public ReadOnly Property Items As String()
        Get
            Return _items
        End Get
    End Property

    Public ReadOnly Property ItemsToString As String
        Get
            Return _itemstostring
        End Get
    End Property

    Public ReadOnly Property Text As String
        Get
            Return _txt
        End Get
    End Property

    Public ReadOnly Property Type As String
        Get
            Return _type
        End Get
    End Property

    Public ReadOnly Property Digits As Integer
        Get
            Return _dig
        End Get
    End Property

    ''' <summary>
    ''' Builds a numeric format string: Digits 2 gives "0.00", Digits 0 or less gives "0", and a
    ''' parameter that is not measurable gets an empty string.
    ''' </summary>
    Public ReadOnly Property Format As String
        Get
            If Measurable Then
                If Digits > 0 Then
                    Dim str = "0."
                    For i As Integer = 0 To Digits - 1
                        str &= "0"
                    Next
                    Return str
                Else
                    Return "0"
                End If
            Else
                Return ""
            End If
        End Get
    End Property

    Public ReadOnly Property Factor As Single
        Get
            Return _fac
        End Get
    End Property

    Public ReadOnly Property Signed As Boolean
        Get
            Return _sig
        End Get
    End Property

    ''' <summary>
    ''' Determine if a present call is required to initialize the class
    ''' </summary>
    Public ReadOnly Property PresentParameterRequired As Boolean
        Get
            Return _presentquired
        End Get
    End Property

    Public ReadOnly Property PresentingDataEventArgs As PresentingDataEventArgs
        Get
            Return _e
        End Get
    End Property

#End Region

#Region "ReadOnly"

    ''' <summary>
    ''' True from construction until a value is stored, and again after ResetReadParameterValue.
    ''' ToString shows its placeholder only while this and PresentParameterRequired are both True.
    ''' </summary>
    Public ReadOnly Property ReadParameterRequired As Boolean
        Get
            Return _readrequired
        End Get
    End Property

    Public ReadOnly Property ReadParameterErrorMessage As String
        Get
            Return _readparametererrormessage
        End Get
    End Property

    Public ReadOnly Property ReadParameterFailed As Boolean
        Get
            ' A failed read is recognised only by a non-empty stored error message. Nothing and an
            ' empty string both count as success.
            Return Not String.IsNullOrEmpty(ReadParameterErrorMessage)
        End Get
    End Property

    ''' <summary>
    ''' Stores the unmasked value and bounds as given, unparsed. RangeText(bmasked) compares these
    ''' bounds as strings.
    ''' </summary>
    Friend Sub SetUnmaskedData(unmaskedval As String, unmaskedmin As String, unmaskedmax As String)
        _unmaskedval = unmaskedval
        _unmaskedmin = unmaskedmin
        _unmaskedmax = unmaskedmax
    End Sub

    Public ReadOnly Property UnmaskedValue As String
        Get
            Return _unmaskedval
        End Get
    End Property

    Public ReadOnly Property UnmaskedMaximum As String
        Get
            Return _unmaskedmax
        End Get
    End Property

    Public ReadOnly Property UnmaskedMinimum As String
        Get
            Return _unmaskedmin
        End Get
    End Property

#End Region

#Region "Extended Parameter Properties"

    Public ReadOnly Property [Function] As String
        Get
            ' Not cached: each get asks the SourceObject for the FUNCTION property of this short
            ' name, so it throws when there is no SourceObject.
            Return SourceObject.ReadParameterProperty(ShortName, API.Parameter.Parameter.ParameterProperty.FUNCTION)
        End Get
    End Property

#End Region

End Class
