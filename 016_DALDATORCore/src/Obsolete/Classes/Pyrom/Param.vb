' Abstract base for pyrometer parameters. It wraps each device read or write of a value or range
' in begin and end events, caches the last value and range, and raises a change event only when
' the cached item changes. Subclasses supply the Do methods, which build commands and pass them to
' Send, and Send puts the device address in front. TargetFunc shows whether a value or a range
' operation is running, and it returns to None afterwards on both success and error. Exceptions
' from the Do methods are caught and handed to SetError instead of reaching the caller, and device
' error events are forwarded to the same error handling.
Namespace Obsolete.Classes

    Public MustInherit Class Param
        Inherits Core.Classes.DALDATORBaseClassEx
        Implements INTERFACEs.IPARAM

#Region "Param"

        ''' <summary>
        ''' Device, name and group are set first. The value starts as Nothing (never read or written)
        ''' and the range as -9999..-9999, so the first read raises the change events.
        ''' </summary>
        Protected Sub New(ByVal vDeviceImpl As INTERFACEs.IDevice, ByVal vParamName As Enums.ParamName, ByVal vParamGroup As Enums.ParamGroup)
            MyBase.New(True)
            SetDeviceImpl(vDeviceImpl)
            SetParamName(vParamName)
            SetParamGroup(vParamGroup)
            _value = Nothing
            _vRange = New Structures.Range(-9999, -9999)
        End Sub

#Region "Param DEVICE"

        ''' <summary>
        ''' WithEvents ties the _EError handler to whichever device is assigned here, so replacing
        ''' or clearing this field moves or drops that subscription.
        ''' </summary>
        Private WithEvents _vDeviceImpl As INTERFACEs.IDevice

        Public ReadOnly Property DeviceImpl() As INTERFACEs.IDevice Implements INTERFACEs.IPARAMProperty.DeviceImpl
            Get
                Return _vDeviceImpl
            End Get
        End Property

        ''' <summary>
        ''' Relays device errors into this parameter's own error handling.
        ''' </summary>
        Private Sub _vTerminalImpl__EError(sender As Object, e As Core.EventArgs.ErrorEventArgs) Handles _vDeviceImpl._EError
            BaseClass.OnError(e)
        End Sub

#End Region

#Region "Param EVENTs"

        ''' <summary>
        ''' Each On method writes its own name to the debug output before raising its event; only
        ''' the range and value change events are public.
        ''' </summary>
        Protected Event _ELoadEnd As INTERFACEs.IPARAMEvent._ELoadEndEventHandler
        Protected Overridable Sub OnLoadEnd(ByVal e As System.EventArgs) Implements INTERFACEs.IPARAMEvent.OnLoadEnd
            Core.Classes.Debug.WriteLine(Me, System.Reflection.MethodBase.GetCurrentMethod.Name)
            RaiseEvent _ELoadEnd(Me, e)
        End Sub

        Protected Event _EReadBegin As INTERFACEs.IPARAMEvent._EReadBeginEventHandler
        Protected Sub OnReadBegin(ByVal e As System.EventArgs) Implements INTERFACEs.IPARAMEvent.OnReadBegin
            Core.Classes.Debug.WriteLine(Me, System.Reflection.MethodBase.GetCurrentMethod.Name)
            RaiseEvent _EReadBegin(Me, e)
        End Sub

        Protected Event _EReadEnd As INTERFACEs.IPARAMEvent._EReadEndEventHandler
        Protected Sub OnReadEnd(ByVal e As System.EventArgs) Implements INTERFACEs.IPARAMEvent.OnReadEnd
            Core.Classes.Debug.WriteLine(Me, System.Reflection.MethodBase.GetCurrentMethod.Name)
            RaiseEvent _EReadEnd(Me, e)
        End Sub

        Protected Event _EWriteBegin As INTERFACEs.IPARAMEvent._EWriteBeginEventHandler
        Protected Sub OnWriteBegin(ByVal e As System.EventArgs) Implements INTERFACEs.IPARAMEvent.OnWriteBegin
            Core.Classes.Debug.WriteLine(Me, System.Reflection.MethodBase.GetCurrentMethod.Name)
            RaiseEvent _EWriteBegin(Me, e)
        End Sub

        Protected Event _EWriteEnd As INTERFACEs.IPARAMEvent._EWriteEndEventHandler
        Protected Sub OnWriteEnd(ByVal e As System.EventArgs) Implements INTERFACEs.IPARAMEvent.OnWriteEnd
            Core.Classes.Debug.WriteLine(Me, System.Reflection.MethodBase.GetCurrentMethod.Name)
            RaiseEvent _EWriteEnd(Me, e)
        End Sub

        Protected Event _ESend As INTERFACEs.IPARAMEvent._ESendEventHandler
        Protected Overridable Sub OnSend(ByVal e As System.EventArgs) Implements INTERFACEs.IPARAMEvent.OnSend
            Core.Classes.Debug.WriteLine(Me, System.Reflection.MethodBase.GetCurrentMethod.Name)
            RaiseEvent _ESend(Me, e)
        End Sub

        Protected Event _EDisposed As INTERFACEs.IPARAMEvent._EDisposedEventHandler
        Protected Overridable Sub OnDisposed(ByVal e As System.EventArgs) Implements INTERFACEs.IPARAMEvent.OnDisposed
            Core.Classes.Debug.WriteLine(Me, System.Reflection.MethodBase.GetCurrentMethod.Name)
            RaiseEvent _EDisposed(Me, e)
        End Sub

        Public Event _ERangeChanged As INTERFACEs.IPARAMEvent._ERangeChangedEventHandler Implements INTERFACEs.IPARAMEvent._ERangeChanged
        Protected Sub OnTotalRangeChanged(ByVal e As System.EventArgs) Implements INTERFACEs.IPARAMEvent.OnTotalRangeChanged
            Core.Classes.Debug.WriteLine(Me, System.Reflection.MethodBase.GetCurrentMethod.Name & "= " & _vRange.ToString)
            RaiseEvent _ERangeChanged(Me, e)
        End Sub

        Public Event _EvalueChanged As INTERFACEs.IPARAMEvent._EvalueChangedEventHandler Implements INTERFACEs.IPARAMEvent._EvalueChanged
        Protected Sub OnValueChanged(ByVal e As System.EventArgs) Implements INTERFACEs.IPARAMEvent.OnValueChanged
            Core.Classes.Debug.WriteLine(Me, System.Reflection.MethodBase.GetCurrentMethod.Name & "= " & If(_value IsNot Nothing, _value.ToString, ""))
            RaiseEvent _EvalueChanged(Me, e)
        End Sub

#End Region

        Private _vRange As Structures.Range
        Private _value As Object

        Private _vParamGroup As Enums.ParamGroup
        Private _vParamName As Enums.ParamName
        ''' <summary>
        ''' Set to Value or Range only while a read or write is running, so event handlers can tell
        ''' which operation triggered them.
        ''' </summary>
        Private _vTargetFunc As Enums.TargetFunc

#End Region

#Region "FUNCs"

        Public Sub Load() Implements INTERFACEs.IPARAM.Load
            Try
                ' The value is read before the range. ReadValue and ReadRange catch their own
                ' errors, so a failed read stops neither the other read nor the LoadEnd event.
                ReadValue()
                ReadRange()
                OnLoadEnd(System.EventArgs.Empty)
            Catch ex As Exception
                BaseClass.SetError(ex, True)
            End Try
        End Sub

#End Region

#Region "SUBs"

        ''' <summary>
        ''' Sets a new device implementation that will be used the next time the terminal is used.
        ''' </summary>
        Protected Sub SetDeviceImpl(vDeviceImpl As INTERFACEs.IDevice) Implements INTERFACEs.IPARAM.SetDeviceImpl
            _vDeviceImpl = vDeviceImpl
        End Sub

        Protected Sub SetParamGroup(value As Enums.ParamGroup) Implements INTERFACEs.IPARAM.SetParamGroup
            _vParamGroup = value
        End Sub

        Protected Sub SetParamName(value As Enums.ParamName) Implements INTERFACEs.IPARAM.SetParamName
            _vParamName = value
        End Sub

        Protected Function Send(vProtocol As String) As INTERFACEs.IProtocol Implements INTERFACEs.IPARAM.Send
            ' The device address is put in front of every command, so with address "01" the
            ' command "em" goes out as "01em".
            Return DeviceImpl.Terminal.Send(DeviceImpl.Address & vProtocol)
        End Function

#End Region

#Region "Output"

        ''' <summary>
        ''' Reads the minimum and maximum value of this parameter
        ''' </summary>
        Protected Overridable Function ReadRange() As Structures.Range Implements INTERFACEs.IPARAM.ReadRange
            Try
                ' Set before OnReadBegin so that its handlers already see Range as the target.
                _vTargetFunc = Enums.TargetFunc.Range

                OnReadBegin(System.EventArgs.Empty)
                Dim vResult = DoReadRange()
                OnReadEnd(System.EventArgs.Empty)

                ' Compared with the Range <> operator; an equal result is returned without raising
                ' the change event.
                If _vRange <> vResult Then
                    _vRange = vResult
                    OnTotalRangeChanged(System.EventArgs.Empty)
                End If
                _vTargetFunc = Enums.TargetFunc.None
                Return vResult
            Catch ex As Exception
                _vTargetFunc = Enums.TargetFunc.None
                ' The function then ends without a Return, so it yields the default Range value.
                BaseClass.SetError(ex, True)
            End Try
        End Function
        Protected MustOverride Function DoReadRange() As Structures.Range

        ''' <summary>
        ''' Reads the value
        ''' </summary>
        Protected Overridable Function ReadValue() As Object Implements INTERFACEs.IPARAM.ReadValue
            Try
                _vTargetFunc = Enums.TargetFunc.Value

                OnReadBegin(System.EventArgs.Empty)
                Dim vResult = DoReadValue()
                OnReadEnd(System.EventArgs.Empty)

                ' The Nothing check makes the first read always count as a change, so that read
                ' raises the value change event.
                If _value Is Nothing Or _value <> vResult Then
                    _value = vResult
                    OnValueChanged(System.EventArgs.Empty)
                End If
                _vTargetFunc = Enums.TargetFunc.None
                ' Returns the fresh result even when it is unchanged, so callers always get the
                ' latest reply.
                Return vResult
            Catch ex As Exception
                _vTargetFunc = Enums.TargetFunc.None
                BaseClass.SetError(ex, True)
            End Try
        End Function
        Protected MustOverride Function DoReadValue() As Object

#End Region

#Region "Input"

        ''' <summary>
        ''' Writes the minimum and maximum value of this parameter
        ''' </summary>
        Protected Overridable Sub WriteRange(value As Structures.Range) Implements INTERFACEs.IPARAM.WriteRange
            Try
                ' An equal range returns before any event or DoWriteRange call, so writing the
                ' same range again sends no device command.
                If _vRange = value Then
                    ' Cool the range is the same
                    Exit Sub
                Else
                    _vTargetFunc = Enums.TargetFunc.Range

                    OnWriteBegin(System.EventArgs.Empty)
                    DoWriteRange(value)
                    OnWriteEnd(System.EventArgs.Empty)

                    ' The cache update and the change event come only after DoWriteRange succeeds;
                    ' if it throws, both are skipped and the old range stays cached.
                    _vRange = value
                    OnTotalRangeChanged(System.EventArgs.Empty)
                End If
                ' Also reached on the equal path, where the target was never set, so it stays
                ' None.
                _vTargetFunc = Enums.TargetFunc.None
            Catch ex As Exception
                _vTargetFunc = Enums.TargetFunc.None
                BaseClass.SetError(ex, True)
            End Try
        End Sub
        Protected MustOverride Sub DoWriteRange(value As Structures.Range)

        ''' <summary>
        ''' Writes a new value
        ''' </summary>
        Protected Overridable Sub WriteValue(value As Object) Implements INTERFACEs.IPARAM.WriteValue
            Try
                ' AndAlso skips the comparison while nothing is cached, so the first write always
                ' reaches DoWriteValue.
                If _value IsNot Nothing AndAlso _value = value Then
                    ' Cool the value is the same
                    Exit Sub
                Else
                    _vTargetFunc = Enums.TargetFunc.Value

                    OnWriteBegin(System.EventArgs.Empty)
                    DoWriteValue(value)
                    OnWriteEnd(System.EventArgs.Empty)

                    ' The cache holds the value as it was passed in, not a device reply, and the
                    ' next ReadValue compares against it.
                    _value = value
                    OnValueChanged(System.EventArgs.Empty)
                End If
                _vTargetFunc = Enums.TargetFunc.None
            Catch ex As Exception
                _vTargetFunc = Enums.TargetFunc.None
                BaseClass.SetError(ex, True)
            End Try
        End Sub
        Protected MustOverride Sub DoWriteValue(value As Object)

#End Region


#Region "IDisposable"

        Public Overrides Sub Dispose()
            ' Once the base class reports that it is disposed, further Dispose calls do nothing.
            If BaseClass.IsDisposed = True Then
            Else
                Try
                    ' OnDisposed runs while DeviceImpl is still set, so handlers can still use it.
                    ' A failing handler is reported and cleanup continues.
                    OnDisposed(System.EventArgs.Empty)
                Catch ex As Exception
                    BaseClass.SetError(ex, True)
                End Try
                _vDeviceImpl = Nothing
                BaseClass.Dispose()
            End If
        End Sub

#End Region


        Public Overridable ReadOnly Property Available() As Boolean Implements INTERFACEs.IPARAMProperty.Available
            Get
                Try
                    ' If DoAvailable throws, the error is reported and the getter yields False,
                    ' the Boolean default.
                    Return DoAvailable
                Catch ex As Exception
                    BaseClass.SetError(ex, True)
                End Try
            End Get
        End Property
        Protected MustOverride ReadOnly Property DoAvailable() As Boolean

        ''' <summary>
        ''' Set by the constructor through SetParamGroup and SetParamName; nothing here calls them
        ''' again afterwards.
        ''' </summary>
        Public ReadOnly Property [ParamGroup]() As Enums.ParamGroup Implements INTERFACEs.IPARAMProperty.ParamGroup
            Get
                Return _vParamGroup
            End Get
        End Property

        Public ReadOnly Property [ParamName]() As Enums.ParamName Implements INTERFACEs.IPARAMProperty.ParamName
            Get
                Return _vParamName
            End Get
        End Property

        Public ReadOnly Property [TargetFunc]() As Enums.TargetFunc Implements INTERFACEs.IPARAMProperty.TargetFunc
            Get
                Return _vTargetFunc
            End Get
        End Property

    End Class

End Namespace
