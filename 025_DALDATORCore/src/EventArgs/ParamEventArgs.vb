Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.Classes

Namespace EventArgs
    ''' <summary>
    ''' Wird bei verschiedenen Param-Ereignissen ausgelöst und enthält 
    ''' den betreffenden Param
    ''' </summary>
    Public Class ParamEventArgs
        Inherits System.EventArgs

        ''' <summary>
        ''' Der betreffende Param
        ''' </summary>
        Public Param As IPARAM
        ''' <summary>
        ''' Param is a public field, not read-only, so a handler can replace it. Later handlers
        ''' receiving the same object then see the new value.
        ''' </summary>
        Public Sub New(ByVal paramValue As IPARAM)
            Me.Param = paramValue
        End Sub
    End Class

    ''' <summary>
    ''' Wird ausgelöst wenn Einstellungen eines Param per ipLoadParamFromRecallBuffer eingestellt wurden
    ''' </summary>
    Public Class ParamLoadEventArgs
        Inherits ParamEventArgs

        ''' <summary>
        ''' Die Antwort des Param
        ''' </summary>
        Public Response As PortResponse
        Public Sub New(ByVal paramValue As IPARAM, ByVal result As PortResponse)
            MyBase.New(paramValue)
            Me.Response = result
        End Sub
    End Class

    ''' <summary>
    ''' Wird ausgelöst nachdem ein Messwert erfasst wurde
    ''' </summary>
    Public Class ParamMeasureEventArgs
        Inherits System.EventArgs

        ''' <summary>
        ''' Die Nummer des Parameter
        ''' </summary>
        Public ReadOnly Sensornumber As Integer
        Public ReadOnly PortReadTimeout As Integer
        Public ReadOnly ChannelCount As Integer
        ''' <summary>
        ''' Der Messwert
        ''' </summary>
        Public MeasuredValue As Single
        ''' <summary>
        ''' Die Antwort des Param
        ''' </summary>
        Public PortResponse As PortResponse
        ''' <summary>
        ''' Only the read-only values are set here. MeasuredValue and PortResponse keep their
        ''' default values until something assigns them. This class derives from System.EventArgs
        ''' directly, so it carries a sensor number rather than an IPARAM reference.
        ''' </summary>
        Public Sub New(ByVal sensornumberValue As Integer, ByVal portReadTimeoutValue As Integer, ByVal channelCountValue As Integer)
            Me.Sensornumber = sensornumberValue
            Me.PortReadTimeout = portReadTimeoutValue
            Me.ChannelCount = channelCountValue
        End Sub
    End Class

    ''' <summary>
    ''' Ausgelöst bei Param-Selection
    ''' </summary>
    Public Class ParamSelectEventArgs
        Inherits System.EventArgs
        ''' <summary>
        ''' Der zu selektierende Param
        ''' </summary>
        Public ParamSelect As ParamSelect
        Public Sub New(ByVal paramSelectValue As ParamSelect)
            Me.ParamSelect = paramSelectValue
        End Sub
    End Class

    ''' <summary>
    ''' Wird ausgelöst wenn sich eine Einstellung des Param ändert
    ''' </summary>
    Public Class ParamSettingChangedEventArgs
        Inherits ParamEventArgs

        ''' <summary>
        ''' Der Name der geänderten Einstellung
        ''' </summary>
        Public SettingName As ParamSettingName
        Public Sub New(ByVal paramValue As IPARAM, ByVal settingNameValue As ParamSettingName)
            MyBase.New(paramValue)
            Me.SettingName = settingNameValue
        End Sub
    End Class

    ''' <summary>
    ''' Wird ausgelöst sobald der Param seine Einstellungen zum Programm übertragen will
    ''' </summary>
    Public Class ParamUploadBeginEventArgs
        Inherits ParamEventArgs

        ''' <summary>
        ''' True um die Übertragung abzubrechen oder aufzuschieben, sonst False
        ''' </summary>
        Public Cancel As Boolean

        ''' <summary>
        ''' Cancel starts as False, so the upload goes ahead unless a handler sets it to True.
        ''' Because Cancel is a writable field, that choice can be read from this same object once
        ''' the handlers return.
        ''' </summary>
        Public Sub New(ByVal paramValue As IPARAM)
            Me.New(paramValue, False)
        End Sub
        Public Sub New(ByVal paramValue As IPARAM, ByVal cancelValue As Boolean)
            MyBase.New(paramValue)
            Me.Cancel = cancelValue
        End Sub
    End Class
End Namespace
