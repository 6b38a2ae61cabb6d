' Builds and caches the parameter headers offered for selection: every parameter the API reports,
' minus those whose names are forbidden, sorted by full name. The forbidden names are read once
' and feed the header list, which is also built once. Module initialization forces both reads.
' Short-name lookups and the temperature header search this cached list, while ports are read
' fresh on each call.
Imports DALDATOR.Devices
Imports DALDATOR.API

Namespace Global.DALDATOR.MySettings

    Partial Public Module DllDeviceSettings
        Public DefaultParameterName As String = "name"
        Public DefaultDeviceNumber As UInt32 = 1
        Public DefaultSensorNumber As UInt32 = 0

        Friend __binder As New AP3.AP3Binder
        Private _forbiddenparameters As String()
        Public Property ForbiddenParameters As String()
            Set(value As String())
                _forbiddenparameters = value
            End Set
            Get
                ' Read from the API on the first get only; assigning Nothing makes the next get
                ' read it again.
                If _forbiddenparameters Is Nothing Then _forbiddenparameters = Parameter.Parameter.ReadForbiddenParameters
                Return _forbiddenparameters
            End Get
        End Property

        ''' <summary>
        ''' Module field initializers run when the module is first used, so these force both lists
        ''' to be built then, in this order; neither backing field has an initializer that could
        ''' later reset them.
        ''' </summary>
        Private _forceread_1 As Object = ForbiddenParameters
        Private _forceread_2 As Object = AvailableParameterHeaders

        Public Class AvailableParameterHeaderComperator
            Implements IComparer(Of Devices.ParameterHeader)
            Public Function Compare(x As Devices.ParameterHeader, y As Devices.ParameterHeader) As Integer Implements IComparer(Of Devices.ParameterHeader).Compare
                Return x.FullName.CompareTo(y.FullName)
            End Function
        End Class
        Private _presentedparameterHeaders As Devices.ParameterHeader()
        Public ReadOnly Property AvailableParameterHeaders As Devices.ParameterHeader()
            Get
                ' Built once and never rebuilt, so later changes to ForbiddenParameters do not
                ' alter the cached array.
                If _presentedparameterHeaders Is Nothing Then
                    Dim forbiddenNames As New List(Of String)
                    forbiddenNames.AddRange(ForbiddenParameters)

                    Dim localList As New List(Of Devices.ParameterHeader)

                    ' Example: with three API parameters where index 1 has a forbidden name,
                    ' headers for indices 0 and 2 are kept and then sorted by FullName; a count of
                    ' zero gives an empty array.
                    For i As Double = 0 To Parameter.Parameter.ReadParamCount - 1
                        Dim name As String = Parameter.Parameter.ReadParamNameByIndex(CInt(i))
                        If Not forbiddenNames.Contains(name) Then
                            localList.Add(New Devices.ParameterHeader(CInt(i)))
                        End If
                    Next

                    localList.Sort(New AvailableParameterHeaderComperator)
                    _presentedparameterHeaders = localList.ToArray
                    forbiddenNames = Nothing
                    localList = Nothing
                End If
                Return _presentedparameterHeaders
            End Get
        End Property

        ''' <summary>
        ''' Reads the Available Ports without string formating.
        ''' </summary>
        Public ReadOnly Property AvailablePorts(Optional porttype As Port.Port.PORT_TYPE = Nothing) As String()
            Get
                ' Not cached: the count and each port are read from the API on every get; the
                ' default porttype is the enum's zero value.
                Dim localList As New List(Of String)

                For v As Int32 = 0 To Port.Port.ReadAvailablePortCount(porttype) - 1
                    localList.Add(Port.Port.ReadAvailablePortByIndex(v, porttype))
                Next

                Return localList.ToArray
            End Get
        End Property

        Public ReadOnly Property AvailableTempratureHeader As Devices.ParameterHeader
            Get
                Return FindAvailableParameterHeaderByShortName("temp")
            End Get
        End Property

        Public Function FindAvailableParameterHeaderByShortName(ByVal param_name As String) As Devices.ParameterHeader
            If Not String.IsNullOrEmpty(param_name) Then
                For Each header In AvailableParameterHeaders
                    ' Returns the first match in FullName order, so a duplicated short name yields
                    ' the header that sorts first; Nothing, empty input or no match gives Nothing.
                    If header.ShortName = param_name Then Return header
                Next
            End If
            Return Nothing
        End Function
    End Module
End Namespace
