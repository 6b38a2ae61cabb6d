Imports System.Diagnostics.Debug
Imports System.Reflection.MethodBase

Imports DALDATOR.Framework.Core.EventArgs
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.Structures
Imports DALDATOR.Framework.Core.INTERFACEs
Imports Obs = DALDATOR.Framework.Core.Obsolete

Namespace Classes.Pyrom
    ''' <summary>
    ''' Abstract base for one pyrometer setting. Subclasses supply the Do* members, and this class
    ''' wraps them with events, change detection and caching. Failures go to BaseClass.SetError
    ''' rather than out to the caller.
    ''' </summary>
    Public MustInherit Class Param : Inherits Core.DALDATORBaseClassEx : Implements IPARAM

#Region "ATTRIBUTES"
        ''' <summary>
        ''' WithEvents lets the device's _EError be handled below, so terminal errors reach this
        ''' object's own error channel.
        ''' </summary>
        Private WithEvents _vDeviceImpl As IDevice

        Private _vRange As Range
        Private _value As Object

        Private _vParamGroup As ParamGroup
        Private _vParamName As ParamName

        Private _vTargetFunc As TargetFunc
#End Region

#Region "METHODS FOR OVERRIDE"
        Protected MustOverride Function DoReadRange() As Range
        Protected MustOverride Function DoReadValue() As Object
        Protected MustOverride Sub DoWriteRange(ByVal value As Range)
        Protected MustOverride Sub DoWriteValue(ByVal value As Object)
        Protected MustOverride ReadOnly Property DoAvailable() As Boolean
#End Region

#Region "CONSTRUCTEUR"
        Public Sub New(ByVal vDeviceImpl As IDevice, ByVal vParamName As ParamName, ByVal vParamGroup As ParamGroup)
            MyBase.New(True)

            SetDeviceImpl(vDeviceImpl)
            SetParamName(vParamName)
            SetParamGroup(vParamGroup)

            ' Nothing means the value was never read or written. ReadValue then always raises
            ' OnValueChanged, and WriteValue never skips the device write.
            _value = Nothing
            ' This pair is the range until the first read or write. ReadRange raises the change
            ' event only when the device's range differs from it.
            _vRange = New Range(-9999, -9999)
        End Sub

        ''' <summary>
        ''' Device errors are forwarded to this parameter's subscribers through BaseClass.OnError.
        ''' </summary>
        Private Sub _vTerminalImpl__EError(ByVal sender As Object, ByVal e As ErrorEventArgs) Handles _vDeviceImpl._EError
            BaseClass.OnError(e)
        End Sub
#End Region

#Region "EVENT _ELoadEndHandler "
        ''' <summary>
        ''' Notifie la fin de la lecture des propriétés du paramètre
        ''' </summary>
        ''' <remarks></remarks>
        Protected Event _ELoadEnd As IPARAMEvent._ELoadEndEventHandler

        ''' <summary>
        ''' Utilisée pour notifier la fin de la lecture des propriétés du paramètre
        ''' </summary>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Protected Overridable Sub OnLoadEnd(ByVal e As System.EventArgs) Implements IPARAMEvent.OnLoadEnd

            Debug.WriteLine(Me, GetCurrentMethod.Name)

            RaiseEvent _ELoadEnd(Me, e)
        End Sub
#End Region

#Region "EVENT _EReadBeginEventHandler"
        ''' <summary>
        ''' Notifie le début d'une lecture de propriétés
        ''' </summary>
        ''' <remarks></remarks>
        Protected Event _EReadBegin As IPARAMEvent._EReadBeginEventHandler

        ''' <summary>
        ''' Utilisée pour notifier le début d'une lecture de propriétés
        ''' </summary>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Protected Sub OnReadBegin(ByVal e As System.EventArgs) Implements IPARAMEvent.OnReadBegin

            Debug.WriteLine(Me, GetCurrentMethod.Name)

            RaiseEvent _EReadBegin(Me, e)
        End Sub
#End Region

#Region "EVENT _EReadEndEventHandler"
        ''' <summary>
        ''' Notifie la fin d'une lecture
        ''' </summary>
        ''' <remarks></remarks>
        Protected Event _EReadEnd As IPARAMEvent._EReadEndEventHandler

        ''' <summary>
        ''' Utilisée pour notifier la fin d'une lecture
        ''' </summary>
        ''' <remarks></remarks>
        Protected Sub OnReadEnd(ByVal e As System.EventArgs) Implements IPARAMEvent.OnReadEnd

            Debug.WriteLine(Me, GetCurrentMethod.Name)

            RaiseEvent _EReadEnd(Me, e)
        End Sub
#End Region

#Region "EVENT _EWriteBeginEventHandler"

        ''' <summary>
        ''' Notifie le début d'une écriture
        ''' </summary>
        ''' <remarks></remarks>
        Protected Event _EWriteBegin As IPARAMEvent._EWriteBeginEventHandler

        ''' <summary>
        ''' Utilisée pour notifier le début d'une écriture
        ''' </summary>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Protected Sub OnWriteBegin(ByVal e As System.EventArgs) Implements IPARAMEvent.OnWriteBegin

            Debug.WriteLine(Me, GetCurrentMethod.Name)

            RaiseEvent _EWriteBegin(Me, e)
        End Sub
#End Region

#Region "EVENT _EWriteEndEventHandler"
        ''' <summary>
        ''' Notifie la fin d'une écriture
        ''' </summary>
        ''' <remarks></remarks>
        Protected Event _EWriteEnd As IPARAMEvent._EWriteEndEventHandler

        ''' <summary>
        ''' Utilisée pour notifier la fin d'une écriture
        ''' </summary>
        ''' <remarks></remarks>
        Protected Sub OnWriteEnd(ByVal e As System.EventArgs) Implements IPARAMEvent.OnWriteEnd

            Debug.WriteLine(Me, GetCurrentMethod.Name)

            RaiseEvent _EWriteEnd(Me, e)
        End Sub
#End Region

#Region "EVENT _ESendEventHandler"
        ''' <summary>
        ''' Notifie l'envoi d'un protocole
        ''' </summary>
        ''' <remarks></remarks>
        Protected Event _ESend As IPARAMEvent._ESendEventHandler

        ''' <summary>
        ''' Notifie l'envoi d'un protocole
        ''' </summary>
        ''' <remarks></remarks>
        Protected Overridable Sub OnSend(ByVal e As System.EventArgs) Implements IPARAMEvent.OnSend

            Debug.WriteLine(Me, GetCurrentMethod.Name)

            RaiseEvent _ESend(Me, e)
        End Sub
#End Region

#Region "EVENT _EDisposedEventHandler"
        ''' <summary>
        ''' Notifie la libération de la ressource
        ''' </summary>
        ''' <remarks></remarks>
        Protected Event _EDisposed As IPARAMEvent._EDisposedEventHandler

        ''' <summary>
        ''' Notifie la libération de la ressource
        ''' </summary>
        ''' <remarks></remarks>
        Protected Overridable Sub OnDisposed(ByVal e As System.EventArgs) Implements IPARAMEvent.OnDisposed

            Debug.WriteLine(Me, GetCurrentMethod.Name)

            RaiseEvent _EDisposed(Me, e)
        End Sub
#End Region

#Region "EVENT _ERangeChangedEventHandler"

        ''' <summary>
        ''' Notifie la modification de la plage de valeurs
        ''' </summary>
        ''' <remarks></remarks>
        Public Event _ERangeChanged As IPARAMEvent._ERangeChangedEventHandler Implements IPARAMEvent._ERangeChanged

        ''' <summary>
        ''' Utilisée pour notifier la modification de la plage de valeurs
        ''' </summary>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Protected Sub OnTotalRangeChanged(ByVal e As System.EventArgs) Implements IPARAMEvent.OnTotalRangeChanged

            Debug.WriteLine(Me, GetCurrentMethod.Name & "= " & _vRange.ToString)

            RaiseEvent _ERangeChanged(Me, e)
        End Sub
#End Region

#Region "EVENT _EvalueChangedEventHandler"

        ''' <summary>
        ''' Notifie la modification de la valeur
        ''' </summary>
        ''' <remarks></remarks>
        Public Event _EvalueChanged As IPARAMEvent._EvalueChangedEventHandler Implements IPARAMEvent._EvalueChanged

        ''' <summary>
        ''' Utilisée pour notifier la modification de la valeur
        ''' </summary>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Protected Sub OnValueChanged(ByVal e As System.EventArgs) Implements IPARAMEvent.OnValueChanged

            Debug.WriteLine(Me, GetCurrentMethod.Name & "= " & _value.ToString)

            RaiseEvent _EvalueChanged(Me, e)
        End Sub
#End Region

#Region "METHODS"
        ''' <summary>
        ''' A appeler pour initialiser les propriétés RANGES et VALUES
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub Load() Implements IPARAM.Load
            Try
                ' The value is read before the range, so on the first Load value-change handlers
                ' still see the initial range. The base reads catch their own errors, so OnLoadEnd
                ' is raised even when a read failed.
                ReadValue()
                ReadRange()

                OnLoadEnd(System.EventArgs.Empty)

            Catch ex As Exception : BaseClass.SetError(ex, True)
            End Try
        End Sub

#Region "SETTERs"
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
        ''' Envoi vers le Pyrométre un message de commande
        ''' </summary>
        ''' <param name="vProtocol"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Protected Function Send(ByVal vProtocol As String) As Obs.INTERFACEs.IProtocol Implements IPARAM.Send
            ' The device address is prepended to every command. With Address "A" and vProtocol
            ' "X?", the terminal receives "AX?".
            Return DeviceImpl.Terminal.Send(DeviceImpl.Address & vProtocol)
        End Function
#End Region

#Region "READs"
        ''' <summary>
        ''' Lecture des valeurs de ranges min et max (si applicable)
        ''' </summary>
        ''' <remarks></remarks>
        Protected Overridable Function ReadRange() As Range Implements IPARAM.ReadRange
            Try
                ' TargetFunc is set before OnReadBegin so handlers and DoReadRange can tell a
                ' range access from a value access. It goes back to None both on success and in
                ' the Catch.
                _vTargetFunc = TargetFunc.Range

                OnReadBegin(System.EventArgs.Empty)

                ReadRange = DoReadRange()

                OnReadEnd(System.EventArgs.Empty)

                ' The cache is updated and the event raised only on a real change, after
                ' OnReadEnd. Repeated reads of the same range stay silent.
                If _vRange <> CType(ReadRange, Range) Then
                    _vRange = ReadRange
                    OnTotalRangeChanged(System.EventArgs.Empty)
                End If

                _vTargetFunc = TargetFunc.None

            Catch ex As Exception : _vTargetFunc = TargetFunc.None : BaseClass.SetError(ex, True)
            End Try
        End Function

        ''' <summary>
        ''' Lecture de la valeur
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Protected Overridable Function ReadValue() As Object Implements IPARAM.ReadValue
            Try
                _vTargetFunc = TargetFunc.value

                OnReadBegin(System.EventArgs.Empty)

                ReadValue = DoReadValue()

                OnReadEnd(System.EventArgs.Empty)

                ' Both statements after the colon belong to the single-line If. The cache and
                ' OnValueChanged are only touched when the value is new or differs.
                If (_value Is Nothing Or _value <> ReadValue) Then _
                    _value = ReadValue : OnValueChanged(System.EventArgs.Empty)

                _vTargetFunc = TargetFunc.None

            Catch ex As Exception : _vTargetFunc = TargetFunc.None : BaseClass.SetError(ex, True)
            End Try
        End Function
#End Region

#Region "WRITE"
        ''' <summary>
        ''' Ecriture de la valeur minimale et de la valeur maximale
        ''' </summary>
        ''' <param name="value"></param>
        ''' <remarks></remarks>
        Protected Overridable Sub WriteRange(ByVal value As Range) Implements IPARAM.WriteRange
            Try
                ' An unchanged range causes no device traffic and raises no events.
                If _vRange = value Then Exit Sub

                _vTargetFunc = TargetFunc.Range

                OnWriteBegin(System.EventArgs.Empty)

                DoWriteRange(value)

                OnWriteEnd(System.EventArgs.Empty)

                ' The cache is updated only after DoWriteRange returns. If the write throws, the
                ' old range stays and no change event is raised.
                _vRange = value
                OnTotalRangeChanged(System.EventArgs.Empty)

                _vTargetFunc = TargetFunc.None

            Catch ex As Exception : _vTargetFunc = TargetFunc.None : BaseClass.SetError(ex, True)
            End Try
        End Sub

        ''' <summary>
        ''' Ecriture de la valeur
        ''' </summary>
        ''' <param name="value"></param>
        ''' <remarks></remarks>
        Protected Overridable Sub WriteValue(ByVal value As Object) Implements IPARAM.WriteValue
            Try
                ' AndAlso keeps the comparison from running before any value is known, so the
                ' first write always reaches the device.
                If _value IsNot Nothing AndAlso _value = value Then Exit Sub
                _vTargetFunc = TargetFunc.value

                OnWriteBegin(System.EventArgs.Empty)

                DoWriteValue(value)

                OnWriteEnd(System.EventArgs.Empty)

                ' The cache is updated only after DoWriteValue succeeds. A failed write leaves the
                ' previous value and raises no change event.
                _value = value
                OnValueChanged(System.EventArgs.Empty)

                _vTargetFunc = TargetFunc.None

            Catch ex As Exception : _vTargetFunc = TargetFunc.None : BaseClass.SetError(ex, True)
            End Try
        End Sub
#End Region

#Region "DISPOSE"
        Public Overrides Sub Dispose()
            ' A second Dispose does nothing, so OnDisposed is raised at most once.
            If BaseClass.IsDisposed Then Exit Sub

            Try
                ' An error from an OnDisposed handler is reported, and BaseClass.Dispose below
                ' still runs.
                OnDisposed(System.EventArgs.Empty)

            Catch ex As Exception : BaseClass.SetError(ex, True)
            End Try

            _vDeviceImpl = Nothing

            BaseClass.Dispose()
        End Sub
#End Region

#Region "FUNCTIONS"
        Public Overridable ReadOnly Property Available() As Boolean Implements IPARAM.Available
            Get
                ' If DoAvailable throws, the Get falls through after reporting the error and
                ' returns False.
                Try : Return DoAvailable()

                Catch ex As Exception : BaseClass.SetError(ex, True)
                End Try
            End Get
        End Property
#End Region

#End Region

#Region "PROPERTIES"
        Public ReadOnly Property ParamGroup() As ParamGroup Implements IPARAM.ParamGroup
            Get
                Return _vParamGroup
            End Get
        End Property

        Public ReadOnly Property ParamName() As ParamName Implements IPARAM.ParamName
            Get
                Return _vParamName
            End Get
        End Property

        Public ReadOnly Property TargetFunc() As TargetFunc Implements IPARAM.TargetFunc
            Get
                Return _vTargetFunc
            End Get
        End Property

        Public ReadOnly Property DeviceImpl() As IDevice Implements IPARAM.DeviceImpl
            Get
                Return _vDeviceImpl
            End Get
        End Property
#End Region
    End Class
End Namespace
