''' <summary>
''' Describes one parameter by index, short and full name, description, group and measurability, and
''' carries the SourceObject it belongs to through its event-args base. A header is loaded from the
''' parameter API by index, or copied from another header and optionally bound to a different
''' source. The parameterless form makes a template whose ToString falls back to the base. The
''' selected number raises changing and changed notifications on the SourceObject and drives the
''' colours taken from the device settings.
''' </summary>
<System.Serializable()>
<DebuggerDisplay("{ToString}")>
Public Class ParameterHeader : Inherits SourceObjectEventArgs

    Protected _istemplate As Boolean
    Protected _tag As Object                'Indication the owner of this PARAMETERHEADER object
    Private _site As Object                'Indicated the device of this PARAMETERDATA object
    Protected _iparam As Integer            'Contains the index number of STRSUPP.index
    Protected _shortname As String          'Contains the value of PARAMSUPP.shortname or STRSUPP.value if PARAMSUPP.shortname.count=1
    Protected _fullname As String           'Contains the value of STRSUPP.value if PARAMSUPP.shortname.count>1
    Protected _description As String        'Contains the value of STRSUPP.value if PARAMSUPP.shortname.count>1
    Private _groupname As String
    Private _measurable As Boolean

    Private _selectednumber As Integer

    ''' <summary>
    ''' Shared by every header and ParameterData, so setting it changes how all instances render in
    ''' ToString at once.
    ''' </summary>
    Public Shared ToStringCommand As String
    Public Shared EmptyParameterHeader As New ParameterHeader()
    Public Overrides Function ToString() As String
        If _istemplate Then Return MyBase.ToString
        If ToStringCommand = "ParameterName" Then
            Return String.Format("{0}", FullName)
        Else
            Return String.Format("{0}: {1}, {2}, {3}", Index, ShortName, FullName, Description)
        End If
    End Function

    Public Sub New()
        MyBase.New(Nothing)
        _istemplate = True
    End Sub

    Public Sub New(iparam As Integer)
        MyBase.New(Nothing)
        _iparam = iparam
        ' Every text is looked up by the same index. Full name, description and group are then
        ' capitalised, while the short name is kept as returned.
        _shortname = API.Parameter.Parameter.ReadParamNameByIndex(_iparam)
        _fullname = API.Parameter.Parameter.ReadParamFullNameByIndex(_iparam)
        _description = API.Parameter.Parameter.ReadParamDescriptionByIndex(_iparam)
        _groupname = API.Parameter.Parameter.ReadParamGroupNameByIndex(_iparam)
        _measurable = CBool(API.Parameter.Parameter.ReadParamMeasurableByIndex(_iparam))

        _fullname = API.Str.Str.Capitalize(_fullname)
        _description = API.Str.Str.Capitalize(_description)
        _groupname = API.Str.Str.Capitalize(_groupname)

    End Sub

    Public Sub New(e As ParameterHeader)
        ' Copies the header and keeps its SourceObject; a Nothing header fails here on
        ' e.SourceObject before the guard below is reached.
        Me.New(e, e.SourceObject)
    End Sub

    Public Sub New(e As ParameterHeader, py As Py)
        MyBase.New(py)
        ' A Nothing source header gives index -1 and empty strings, so an empty header can still
        ' be bound to a source.
        If e Is Nothing Then
            _iparam = -1
            _shortname = ""
            _fullname = ""
            _description = ""
            _groupname = ""
            _measurable = False
        Else
            _iparam = e.Index
            _shortname = e.ShortName
            _fullname = e.FullName
            _description = e.Description
            _groupname = e.GroupName
            _measurable = e.Measurable
        End If
    End Sub

#Region "Properties"

    ''' <summary>
    ''' indication the owner of the current parameterheader class, to prevent multiple threading bugs one parameterheader class recommended
    ''' </summary>
    Public Overridable Property Tag As Object
        Get
            Return _tag
        End Get
        Set(value As Object)
            _tag = value
        End Set
    End Property

    ''' <summary>
    ''' indication the device owner
    ''' </summary>
    Public Overridable Property Site As Object
        Get
            Return _site
        End Get
        Set(value As Object)
            _site = value
        End Set
    End Property


#End Region

#Region "ReadOnly Properties"


    Public Overridable ReadOnly Property Index As Integer
        Get
            Return _iparam
        End Get
    End Property

    Public Overridable ReadOnly Property ShortName As String
        Get
            Return _shortname
        End Get
    End Property

    Public Overridable ReadOnly Property FullName As String
        Get
            Return _fullname
        End Get
    End Property

    Public Overridable ReadOnly Property Description As String
        Get
            Return _description
        End Get
    End Property

    Public ReadOnly Property GroupName As String
        Get
            Return _groupname
        End Get
    End Property

    Public ReadOnly Property Measurable As Boolean
        Get
            Return _measurable
        End Get
    End Property


#End Region

#Region "Extended Parameter Properties"

    Public Property SelectedNumber As Integer
        Get
            Return _selectednumber
        End Get
        Set(value As Integer)
            ' Assigning the current number does nothing and raises no events. Otherwise the
            ' SourceObject may cancel the change before it is stored and is told after it is
            ' stored. Without a SourceObject the number changes with no notification.
            If _selectednumber <> value Then

                If SourceObject IsNot Nothing Then
                    ' The cast to ParameterData throws InvalidCastException when this is a plain
                    ' ParameterHeader that has a SourceObject.
                    If SourceObject.OnSelectedParameterNumberChanging(New SelectedParameterNumberChangingEventArgs(DirectCast(Me, ParameterData), False)).Cancel Then
                        'cancel setting
                        Exit Property
                    End If
                End If

                _selectednumber = value
                If SourceObject IsNot Nothing Then
                    SourceObject.OnSelectedParameterNumberChanged(New SelectedParameterNumberChangedEventArgs(DirectCast(Me, ParameterData)))
                End If
            End If
        End Set
    End Property

    Public ReadOnly Property ForeColor As System.Drawing.Color
        Get
            ' All four colours are looked up from the selected number; the light variants also
            ' pass 100 as a second argument.
            Return MySettings.DllDeviceSettings.GetForeColorByNumb(SelectedNumber)
        End Get
    End Property

    Public ReadOnly Property ForeLigthColor As System.Drawing.Color
        Get
            Return MySettings.DllDeviceSettings.GetForeLightColorByNumb(SelectedNumber, 100)
        End Get
    End Property

    Public ReadOnly Property BackColor As System.Drawing.Color
        Get
            Return MySettings.DllDeviceSettings.GetBackColorByNumb(SelectedNumber)
        End Get
    End Property

    Public ReadOnly Property BackLigthColor As System.Drawing.Color
        Get
            Return MySettings.DllDeviceSettings.GetBackLightColorByNumb(SelectedNumber, 100)
        End Get
    End Property

    Public ReadOnly Property IsParameterData As Boolean
        Get
            Return TypeOf Me Is ParameterData
        End Get
    End Property

    Public ReadOnly Property ToParameterData As ParameterData
        Get
            If IsParameterData Then Return DirectCast(Me, ParameterData)
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property Image As System.Drawing.Bitmap
        Get
            ' The image and its key are both looked up from the SourceObject's settings and the
            ' short name, so both throw without a SourceObject.
            Return Py.GetImageForDeviceOrSensorOrParameterBySettings(SourceObject.Settings, ShortName)
        End Get
    End Property

    Public ReadOnly Property ImageKey As String
        Get
            Return Py.GetImagekeyForDeviceOrSensorOrParameterBySettings(SourceObject.Settings, ShortName)
        End Get
    End Property

#End Region

End Class
