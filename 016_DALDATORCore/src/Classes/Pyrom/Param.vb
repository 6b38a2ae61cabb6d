' Abstract base for pyrometer parameters that wraps each subclass's DoReadValue, DoReadRange,
' DoWriteValue and DoWriteRange hook in the same sequence. It sets TargetFunc, raises the begin
' event, calls the hook, then raises the end event. It then compares the result with the cached
' value or range and raises a change event only when they differ. Exceptions from any step are
' caught, passed to SetError and turned into a Nothing result, and TargetFunc is reset to None on
' both paths. Commands go out through the device's terminal with the device address prefixed.
' Errors reported by the device are relayed as this parameter's own errors.
Imports DALDATOR.Core.Obsolete.Enums
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.Obsolete.INTERFACEs

Namespace Classes.Pyrom
  Partial Public MustInherit Class Param
    Inherits DALDATORBaseClassEx
    Implements IPARAM

#Region "Protected events"

    ''' <summary>
    ''' Shadows hides same-named events in the base class, so handlers must be attached to this
    ''' declaration to receive load-end and disposed notifications.
    ''' </summary>
    Protected Shadows Event _ELoadEnd As IPARAMEvent._ELoadEndEventHandler
    Protected Event _EReadBegin As IPARAMEvent._EReadBeginEventHandler
    Protected Event _EReadEnd As IPARAMEvent._EReadEndEventHandler
    Protected Event _EWriteBegin As IPARAMEvent._EWriteBeginEventHandler
    Protected Event _EWriteEnd As IPARAMEvent._EWriteEndEventHandler
    Protected Event _ESend As IPARAMEvent._ESendEventHandler
    Protected Shadows Event _EDisposed As IPARAMEvent._EDisposedEventHandler

#End Region

#Region "variable"

    ''' <summary>
    ''' Cached last known range and value. They are compared against fresh results so change events
    ''' fire only on a difference.
    ''' </summary>
    Private _vRange As Range
    Private _value As Object

    Private _vParamGroup As ParamGroup
    Private _vParamName As ParamName
    ''' <summary>
    ''' Set to Range or value only while a read or write is in progress, so begin/end event handlers
    ''' can tell which operation raised them.
    ''' </summary>
    Private _vTargetFunc As TargetFunc

    ''' <summary>
    ''' WithEvents lets the Handles clause below subscribe to the device's error event whenever this
    ''' field is assigned.
    ''' </summary>
    Private WithEvents _vDeviceImpl As IDevice

#End Region


    ''' <summary>
    ''' Device, name and group are set first. The value starts as Nothing (never read or written)
    ''' and the range as -9999..-9999, so the first read raises the change events.
    ''' </summary>
    Protected Sub New(ByVal vDeviceImpl As IDevice, ByVal vParamName As ParamName, ByVal vParamGroup As ParamGroup)
      MyBase.New(True)
      SetDeviceImpl(vDeviceImpl)
      SetParamName(vParamName)
      SetParamGroup(vParamGroup)
      _value = Nothing
      _vRange = New Range(-9999, -9999)
    End Sub

#Region "Subs"

#Region "Events"

    ''' <summary>
    ''' Forwards any device-level error through this parameter's OnError, so listeners on the
    ''' parameter also see terminal failures.
    ''' </summary>
    Private Sub _vTerminalImpl__EError(ByVal sender As Object, ByVal e As EventArgs.ErrorEventArgs) Handles _vDeviceImpl._EError
      OnError(e)
    End Sub

#End Region

#Region "Implements Protected Subs for Params class"

    Protected Overridable Sub OnLoadEnd(ByVal e As System.EventArgs) Implements IPARAMEvent.OnLoadEnd
      Debug.WriteLine(Me, System.Reflection.MethodInfo.GetCurrentMethod.Name)
      RaiseEvent _ELoadEnd(Me, e)
    End Sub

    Protected Sub OnReadBegin(ByVal e As System.EventArgs) Implements IPARAMEvent.OnReadBegin
      Debug.WriteLine(Me, System.Reflection.MethodInfo.GetCurrentMethod.Name)
      RaiseEvent _EReadBegin(Me, e)
    End Sub

    Protected Sub OnReadEnd(ByVal e As System.EventArgs) Implements IPARAMEvent.OnReadEnd
      Debug.WriteLine(Me, System.Reflection.MethodInfo.GetCurrentMethod.Name)
      RaiseEvent _EReadEnd(Me, e)
    End Sub

    Protected Sub OnWriteBegin(ByVal e As System.EventArgs) Implements IPARAMEvent.OnWriteBegin
      Debug.WriteLine(Me, System.Reflection.MethodInfo.GetCurrentMethod.Name)
      RaiseEvent _EWriteBegin(Me, e)
    End Sub

    Protected Sub OnWriteEnd(ByVal e As System.EventArgs) Implements IPARAMEvent.OnWriteEnd
      Debug.WriteLine(Me, System.Reflection.MethodInfo.GetCurrentMethod.Name)
      RaiseEvent _EWriteEnd(Me, e)
    End Sub

    Protected Overridable Sub OnSend(ByVal e As System.EventArgs) Implements IPARAMEvent.OnSend
      Debug.WriteLine(Me, System.Reflection.MethodInfo.GetCurrentMethod.Name)
      RaiseEvent _ESend(Me, e)
    End Sub

    Protected Overridable Sub OnDisposed(ByVal e As System.EventArgs) Implements IPARAMEvent.OnDisposed
      Debug.WriteLine(Me, System.Reflection.MethodInfo.GetCurrentMethod.Name)
      RaiseEvent _EDisposed(Me, e)
    End Sub
    ''' <summary>
    ''' Raised after ReadRange finds a different range, or after WriteRange stores a new one.
    ''' </summary>
    Public Event _ERangeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Implements IPARAMEvent._ERangeChanged
    Protected Sub OnTotalRangeChanged(ByVal e As System.EventArgs) Implements IPARAMEvent.OnTotalRangeChanged
      Debug.WriteLine(Me, System.Reflection.MethodInfo.GetCurrentMethod.Name & "= " & _vRange.ToString)
      RaiseEvent _ERangeChanged(Me, e)
    End Sub

    ''' <summary>
    ''' Raised after a read returns a different value, or after a write succeeds.
    ''' </summary>
    Public Event _EvalueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Implements IPARAMEvent._EvalueChanged
    Protected Sub OnValueChanged(ByVal e As System.EventArgs) Implements IPARAMEvent.OnValueChanged
      Debug.WriteLine(Me, System.Reflection.MethodInfo.GetCurrentMethod.Name & "= " & _value.ToString)
      RaiseEvent _EvalueChanged(Me, e)
    End Sub


#End Region

#End Region

#Region "Implements Functions for Params Class"

    ''' <summary>
    ''' Reads the value first and then the range, each raising its own change event if needed,
    ''' before signalling load end. ReadValue and ReadRange catch their own errors, so OnLoadEnd is
    ''' still raised after a failed read.
    ''' </summary>
    Public Sub Load() Implements IPARAM.Load
      Try

        ReadValue()
        ReadRange()

        OnLoadEnd(System.EventArgs.Empty)

      Catch ex As Exception
        SetError(ex)
      End Try
    End Sub

    Protected Sub SetDeviceImpl(ByVal vDeviceImpl As IDevice) Implements IPARAM.SetDeviceImpl
      _vDeviceImpl = vDeviceImpl

    End Sub

    Protected Sub SetParamGroup(ByVal value As ParamGroup) Implements IPARAM.SetParamGroup
      _vParamGroup = value
    End Sub

    Protected Sub SetParamName(ByVal value As ParamName) Implements IPARAM.SetParamName
      _vParamName = value
    End Sub


    ''' <summary>
    ''' Prefixes the command with the device address, e.g. address "01" and "em" sends "01em". The
    ''' reply's Result and Answer come back as the IProtocol.
    ''' </summary>
    Protected Function Send(ByVal vProtocol As String) As IProtocol Implements IPARAM.Send
      Send = DeviceImpl.Terminal.Send(DeviceImpl.Address & vProtocol)
    End Function

    Protected Overridable Function ReadRange() As Range Implements IPARAM.ReadRange
      Try

        _vTargetFunc = TargetFunc.Range
        OnReadBegin(System.EventArgs.Empty)

        Dim ret As Range = DoReadRange()

        OnReadEnd(System.EventArgs.Empty)

        ' The comparison runs only after the hook succeeds, so a failed read leaves the cached
        ' range unchanged.
        If _vRange <> ret Then
          _vRange = ret
          OnTotalRangeChanged(System.EventArgs.Empty)
        End If

        _vTargetFunc = TargetFunc.None

        Return ret
      Catch ex As Exception
        _vTargetFunc = TargetFunc.None
        SetError(ex)
      End Try
      ' Reached only after an exception, so callers get Nothing instead of a thrown error.
      Return Nothing
    End Function

    Protected Overridable Function ReadValue() As Object Implements IPARAM.ReadValue
      Try
        _vTargetFunc = TargetFunc.value
        OnReadBegin(System.EventArgs.Empty)

        Dim ret As Object = DoReadValue()

        OnReadEnd(System.EventArgs.Empty)

        ' _value starts as Nothing, so the first successful read raises OnValueChanged. After
        ' that, the old and new values are compared as objects, and the event fires only on a
        ' difference.
        If _value Is Nothing Or _value <> ret Then
          _value = ret
          OnValueChanged(System.EventArgs.Empty)
        End If
        _vTargetFunc = TargetFunc.None

        Return ret
      Catch ex As Exception
        _vTargetFunc = TargetFunc.None
        SetError(ex)
      End Try


      ' Reached only after an exception, e.g. when a subclass hook throws.
      Return Nothing
    End Function

    Protected Overridable Sub WriteRange(ByVal value As Range) Implements IPARAM.WriteRange
      Try

        ' Writing a range equal to the cached one sends nothing and raises no events.
        If _vRange = value Then
          Exit Sub
        End If

        _vTargetFunc = TargetFunc.Range
        OnWriteBegin(System.EventArgs.Empty)

        DoWriteRange(value)

        OnWriteEnd(System.EventArgs.Empty)
        ' The cache is updated only after DoWriteRange returns, so a throwing hook leaves the old
        ' range and raises no change event.
        _vRange = value
        OnTotalRangeChanged(System.EventArgs.Empty)

        _vTargetFunc = TargetFunc.None
      Catch ex As Exception
        _vTargetFunc = TargetFunc.None
        SetError(ex)
      End Try


    End Sub

    Protected Overridable Sub WriteValue(ByVal value As Object) Implements IPARAM.WriteValue
      Try

        ' Repeating the cached value skips the device write. The very first write always goes
        ' through because the cache is still Nothing.
        If Not _value Is Nothing AndAlso _value = value Then
          Exit Sub
        End If


        _vTargetFunc = TargetFunc.value

        OnWriteBegin(System.EventArgs.Empty)

        DoWriteValue(value)

        OnWriteEnd(System.EventArgs.Empty)

        ' Stored only after DoWriteValue returns normally, so a write the hook rejects does not
        ' change the cache.
        _value = value
        OnValueChanged(System.EventArgs.Empty)

        _vTargetFunc = TargetFunc.None

      Catch ex As Exception
        _vTargetFunc = TargetFunc.None
        SetError(ex)
      End Try
    End Sub

#End Region

#Region "MUSTINHERIT Subs"

    Protected MustOverride Function DoReadRange() As Range
    Protected MustOverride Function DoReadValue() As Object

    Protected MustOverride Sub DoWriteRange(ByVal value As Range)
    Protected MustOverride Sub DoWriteValue(ByVal value As Object)

#End Region

#Region "Overrides Subs"

    ''' <summary>
    ''' A second call returns at once. Errors thrown by disposed handlers go to SetError and do not
    ''' stop the device reference from being released.
    ''' </summary>
    Public Overrides Sub Dispose()
      If IsDisposed Then
        Exit Sub
      End If

      Try
        OnDisposed(System.EventArgs.Empty)
      Catch ex As Exception
        SetError(ex)
      End Try

      ' Clearing the WithEvents field also detaches the device error handler.
      _vDeviceImpl = Nothing

      MyBase.Dispose()
    End Sub

#End Region

#Region "Properties"

    ''' <summary>
    ''' Returns False instead of throwing when the subclass check fails.
    ''' </summary>
    Public Overridable ReadOnly Property Available() As Boolean Implements IPARAM.Available
      Get
        Try
          Return DoAvailable
        Catch ex As Exception
          SetError(ex)
        End Try
        Available = False
      End Get
    End Property
    Public ReadOnly Property ParamGroup() As ParamGroup Implements IPARAM.ParamGroup
      Get
        ParamGroup = _vParamGroup
      End Get
    End Property
    Public ReadOnly Property ParamName() As ParamName Implements IPARAM.ParamName
      Get
        ParamName = _vParamName
      End Get
    End Property
    Public ReadOnly Property TargetFunc() As TargetFunc Implements IPARAM.TargetFunc
      Get
        Return _vTargetFunc
      End Get
    End Property


    Public ReadOnly Property DeviceImpl() As IDevice Implements IPARAM.DeviceImpl
      Get
        DeviceImpl = _vDeviceImpl
      End Get
    End Property

#End Region

#Region "MUSTINHERIT Properties"
    Protected MustOverride ReadOnly Property DoAvailable() As Boolean
#End Region

End Class
End Namespace
