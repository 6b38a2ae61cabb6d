' Abstract base for ports: derived COM and TCP classes supply opening, closing, writing, reading
' and request/response sending, and this class holds the shared state and helpers. Runtime type
' tests against IComPort, ITcpPort and DaldatorTcpPort drive the IsCOM/IsTCP flags, the To...
' conversion properties, the ToString text and the read-timeout scaling. Derived classes can use
' the protected Throw helpers and CheckReadExceptions, detect changed values with SetNewSetting,
' and raise _Lost, _SettingsChanged and _DataReceived through the protected On methods. Dispose
' closes the port and clears Tag.
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.EventArgs

Namespace Classes
    <Diagnostics.DebuggerDisplay("{ToString}")>
    Partial Public MustInherit Class PORT
        Implements DALDATOR.Core.INTERFACEs.IPORT

        Public Sub New()
            MyBase.New
        End Sub

        Public MustOverride Sub Open() Implements INTERFACEs.IPORT.Open

        Public MustOverride Sub Close() Implements INTERFACEs.IPORT.Close

        Public MustOverride Sub Write(str As String) Implements INTERFACEs.IPORT.Write

        Public MustOverride Sub Write(byteArray As Byte()) Implements INTERFACEs.IPORT.Write

        Public MustOverride Sub Write(charArray As Char()) Implements INTERFACEs.IPORT.Write

        Public MustOverride Function ReadTo(str As String, timeout As Integer) As String Implements INTERFACEs.IPORT.ReadTo

        Public MustOverride Function SendRequest(str As String, readTo As String, timeout As Integer) As PortResponse Implements INTERFACEs.IPORT.SendRequest

        Public MustOverride Function SendRequest(byteArray() As Byte, readTo As String, timeout As Integer) As PortResponse Implements INTERFACEs.IPORT.SendRequest

        Public MustOverride Function SendRequest(charArray() As Char, readTo As String, timeout As Integer) As PortResponse Implements INTERFACEs.IPORT.SendRequest

        ''' <summary>
        ''' Equals sends every non-Nothing argument here, so each derived class decides what makes
        ''' two ports equal.
        ''' </summary>
        Public MustOverride Function doEquals(obj As Object) As Boolean

        Public MustOverride Function ReadExisting(timeout As Integer) As String Implements INTERFACEs.IPORT.ReadExisting

        ''' <summary>
        ''' CheckReadExceptions treats a Nothing value here the same as a closed port.
        ''' </summary>
        Public MustOverride ReadOnly Property CommObject As Object
        Public MustOverride ReadOnly Property IsOpen As Boolean Implements IPORT.IsOpen
        Public MustOverride ReadOnly Property BytesToRead As Integer
        Public MustOverride ReadOnly Property AvailablePorts As PortCollection Implements IPORT.AvailablePorts
        Public MustOverride ReadOnly Property DisplayText As String Implements IPORT.DisplayText

        ''' <summary>
        ''' IsCOM is tested before IsTCP_DALDATOR, so a type that matches both reports as COM.
        ''' </summary>
        Public Overrides Function ToString() As String
            If Me.IsOpen Then
                If IsCOM Then Return "COM, Opened"
                If IsTCP_DALDATOR Then Return "TCP, Opened"
            Else
                If IsCOM Then Return "COM, Closed"
                If IsTCP_DALDATOR Then Return "TCP, Closed"
            End If
            ' A port that is neither an IComPort nor a DaldatorTcpPort, such as another ITcpPort,
            ' falls through to the default type-name text.
            Return MyBase.ToString
        End Function


        ''' <summary>
        ''' Set by Dispose(Boolean) on every call, even when disposing is False.
        ''' </summary>
        Private _isDisposed As Boolean
        Protected _portCollection As New PortCollection
        Public Event _Lost As INTERFACEs.IPORT._LostEventHandler Implements INTERFACEs.IPORT._Lost
        ''' <summary>
        ''' An override that does not call this base method stops _Lost from being raised.
        ''' </summary>
        Protected Overridable Sub OnLost(e As System.EventArgs)
            RaiseEvent _Lost(Me, e)
        End Sub
        ReadOnly Property IsDisposed As Boolean Implements IDisposableEx.IsDisposed
            Get
                Return _isDisposed
            End Get
        End Property
        ''' <summary>
        ''' Close and the Tag reset run only on the first call, and only when disposing is True. A
        ''' first call with False marks the object disposed without closing it, so a later Dispose()
        ''' no longer closes the port.
        ''' </summary>
        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not Me._isDisposed Then

                If disposing Then
                    Me.Close()
                    Me.Tag = Nothing
                End If

            End If

            Me._isDisposed = True
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Ne changez pas ce code. Placez le code de nettoyage dans Dispose(ByVal disposing As Boolean).
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

        ''' <summary>
        ''' Uses Object.Equals, so two Nothing values count as equal and boxed values compare by
        ''' value. It returns True only when curValue was replaced. For example, a current 9600 and
        ''' a new 9600 return False and leave the value untouched.
        ''' </summary>
        Protected Function SetNewSetting(Byref curValue As Object, newValue As Object) As Boolean
            If Object.Equals(curValue, newValue) Then Return False
            curValue = newValue
            Return True
        End Function
        ''' <summary>
        ''' Throws the parameterless TimeoutException when msg is Nothing so the default message is
        ''' kept. Any other string, empty ones included, becomes the message.
        ''' </summary>
        Protected Sub ThrowTimeoutException(Optional msg As String = Nothing)
            If msg Is Nothing Then Throw New TimeoutException
            Throw New TimeoutException(msg)
        End Sub
        Protected Sub ThrowInvalidReadTimeoutException()
            ' The inner ArgumentException exists only to reuse its default message. The parameter
            ' name is always ReadTimeout, whichever argument was at fault.
            Throw New ArgumentException(New ArgumentException().Message, "ReadTimeout")
        End Sub
        ''' <summary>
        ''' Same Nothing-versus-message pattern as ThrowTimeoutException, here and in the two
        ''' helpers below.
        ''' </summary>
        Protected Sub ThrowPortOpenedException(Optional msg As String = Nothing)
            If msg Is Nothing Then Throw New ExPortOpenedException
            Throw New ExPortOpenedException(msg)
        End Sub
        Protected Sub ThrowPortClosedException(Optional msg As String = Nothing)
            If msg Is Nothing Then Throw New ExPortClosedException
            Throw New ExPortClosedException(msg)
        End Sub
        Protected Sub ThroPortBurstBadReadLengthException(Optional msg As String = Nothing)
            If msg Is Nothing Then Throw New ExPortBurstBadReadLengthException
            Throw New ExPortBurstBadReadLengthException(msg)
        End Sub
        ''' <summary>
        ''' The closed-port check comes first: a closed port with timeout 0 throws
        ''' ExPortClosedException, not the timeout error. An open port with a timeout of 1 or more
        ''' passes without throwing.
        ''' </summary>
        Protected Sub CheckReadExceptions(timeout As Integer)
            If Me.CommObject Is Nothing OrElse Not Me.IsOpen Then
                ThrowPortClosedException()
            ElseIf timeout <= 0 Then
                ThrowInvalidReadTimeoutException()
            End If
        End Sub

        ''' <summary>
        ''' Nothing is never equal. Every other value, including one of an unrelated type, is left
        ''' to doEquals.
        ''' </summary>
        Public Overrides Function Equals(obj As Object) As Boolean
            If obj Is Nothing Then Return False
            Return doEquals(obj)
        End Function

        ''' <summary>
        ''' Picks a base value from the baud rate and from whether upp is "ve" or "ms", then the
        ''' Finally block scales it and sets the result. Rates with no Case of their own get the
        ''' Bd115200 values. The upp comparison is case-sensitive, so "MS" takes the other branch.
        ''' </summary>
        Protected Overridable Function GetReadTimeoutForThisUsedBaudrate_upp(bd As Baudrate, upp As String) As Integer
            Dim rest As Integer
            Try
                ' Each branch leaves through Exit Function with the return value still unset, so
                ' the value returned is the one the Finally block writes.
                Select Case bd
                    Case Baudrate.Bd1200
                        If upp = "ve" OrElse upp = "ms" Then
                            rest = 160
                            Exit Function
                        Else
                            rest = 708
                            Exit Function
                        End If
                    Case Baudrate.Bd2400
                        If upp = "ve" OrElse upp = "ms" Then
                            rest = 80
                            Exit Function
                        Else
                            rest = 425
                            Exit Function
                        End If
                    Case Baudrate.Bd4800
                        If upp = "ve" OrElse upp = "ms" Then
                            rest = 40
                            Exit Function
                        Else
                            rest = 255
                            Exit Function
                        End If
                    Case Baudrate.Bd9600
                        If upp = "ve" OrElse upp = "ms" Then
                            rest = 21
                            Exit Function
                        Else
                            rest = 153
                            Exit Function
                        End If
                    Case Baudrate.Bd19200
                        If upp = "ve" OrElse upp = "ms" Then
                            rest = 11
                            Exit Function
                        Else
                            rest = 153
                            Exit Function
                        End If
                    Case Baudrate.Bd38400
                        If upp = "ve" OrElse upp = "ms" Then
                            rest = 6
                            Exit Function
                        Else
                            rest = 55
                            Exit Function
                        End If
                    Case Baudrate.Bd57600
                        If upp = "ve" OrElse upp = "ms" Then
                            rest = 4
                            Exit Function
                        Else
                            rest = 33
                            Exit Function
                        End If
                    Case Baudrate.Bd115200
                        If upp = "ve" OrElse upp = "ms" Then
                            rest = 3
                            Exit Function
                        Else
                            rest = 5
                            Exit Function
                        End If
                    Case Else
                        If upp = "ve" OrElse upp = "ms" Then
                            rest = 3
                            Exit Function
                        Else
                            rest = 5
                            Exit Function
                        End If
                End Select

            Finally
                ' Only "ve" and "ms" are scaled. For example, BR9600 with "ms" gives 21, doubled
                ' to 42, plus 30 on a DaldatorTcpPort, so 72. With another upp, BR9600 returns 153
                ' unchanged.
                If upp = "ms" OrElse upp = "ve" Then
                    rest *= 2
                    If IsTCP_DALDATOR Then
                        rest += 30
                    End If
                End If
                ' Assigning to the function name inside Finally overrides the unset return left by
                ' Exit Function. Without this line every call would return 0.
                GetReadTimeoutForThisUsedBaudrate_upp = rest

            End Try

        End Function
        ''' <summary>
        ''' For example, Bd1200 gives 160, doubled to 320, or 350 on a DaldatorTcpPort.
        ''' </summary>
        Public Overridable Function GetReadTimeoutForUsedThisBaudrate_ve(bd As Baudrate) As Integer
            Return GetReadTimeoutForThisUsedBaudrate_upp(bd, "ve")
        End Function
        ''' <summary>
        ''' Same values as the "ve" shortcut, since both codes share every branch. For example,
        ''' Bd115200 gives 3 doubled to 6, or 36 on a DaldatorTcpPort.
        ''' </summary>
        Public Overridable Function GetReadTimeoutForThisUsedBaudrate_ms(bd As Baudrate) As Integer
            Return GetReadTimeoutForThisUsedBaudrate_upp(bd, "ms")
        End Function


        Public Event _SettingsChanged As INTERFACEs.IPORT._SettingsChangedEventHandler Implements INTERFACEs.IPORT._SettingsChanged
        Protected Overridable Sub OnSettingsChanged(e As System.EventArgs)
            RaiseEvent _SettingsChanged(Me, e)
        End Sub
        ''' <summary>
        ''' Cleared by Dispose(True) after Close.
        ''' </summary>
        Public Property Tag As Object
        Public Property Node As Object Implements IPORT.Node
        Public Property Device As DALDATOR.Core.INTERFACEs.IDevice Implements IPORT.Device
        Public Property Devices As New DeviceCollection Implements IPORT.Devices
        ''' <summary>
        ''' Computed from the runtime type on each read rather than stored, so it depends only on
        ''' which interfaces the derived class implements.
        ''' </summary>
        ReadOnly Property IsCOM As Boolean Implements IPORT.IsCOM
            Get
                Return (TypeOf Me Is IComPort)
            End Get
        End Property
        ReadOnly Property IsTCP As Boolean Implements IPORT.IsTCP
            Get
                Return (TypeOf Me Is ITcpPort)
            End Get
        End Property
        Public ReadOnly Property IsTCP_DALDATOR As Boolean Implements IPORT.IsTCP_DALDATOR
            Get
                Return (TypeOf Me Is DaldatorTcpPort)
            End Get
        End Property
        ''' <summary>
        ''' Like ToTCP_DALDATOR, this conversion fails at run time unless IsCOM is True. ToTCP
        ''' likewise needs IsTCP.
        ''' </summary>
        Public ReadOnly Property ToCOM As IComPort Implements IPORT.ToCOM
            Get
                Return Me
            End Get
        End Property
        Public ReadOnly Property ToTCP As ITcpPort Implements IPORT.ToTCP
            Get
                Return Me
            End Get
        End Property
        ''' <summary>
        ''' Check IsTCP_DALDATOR first, or the conversion fails at run time.
        ''' </summary>
        Public ReadOnly Property ToTCP_DALDATOR As DaldatorTcpPort Implements IPORT.ToTCP_DALDATOR
            Get
                Return Me
            End Get
        End Property
        ''' <summary>
        ''' Friend, so code in the same assembly can replace the template without going through the
        ''' property. The setter also accepts Nothing.
        ''' </summary>
        Friend _treeNodeTemplate As New DiscoverTreeNode
        Public Property TreeNodeTemplate As DiscoverTreeNode Implements IPORT.TreeNodeTemplate
            Get
                Return _treeNodeTemplate
            End Get
            Set(value As DiscoverTreeNode)
                _treeNodeTemplate = value
            End Set
        End Property


        Public Property ParamDevice As IDevice Implements IPORT.ParamDevice
        Protected _bBurst As Boolean
        ''' <summary>
        ''' The base version throws for every call. Only a derived override makes burst reads
        ''' usable.
        ''' </summary>
        Public Overridable Function ReadBurst(bufferSize As Integer, readTo As String, timeout As Integer) As String Implements INTERFACEs.IPORT.ReadBurst
            Throw New NotImplementedException("no burst object is defined for this kind of ports")
        End Function

        Public Event _DataReceived As INTERFACEs.IPORT._DataReceivedEventHandler Implements INTERFACEs.IPORT._DataReceived
        ''' <summary>
        ''' Overrides that skip this base call suppress _DataReceived entirely.
        ''' </summary>
        Protected Overridable Sub OnDataReceived(e As DALDATOR.Core.EventArgs.PortDataReceivedEventArgs)
            raisDataReceived(e)

        End Sub
        ''' <summary>
        ''' Raises _DataReceived only when RaisOnDataReceived is True.
        ''' </summary>
        Private Sub raisDataReceived(e As PortDataReceivedEventArgs)
            If Me.RaisOnDataReceived Then RaiseEvent _DataReceived(Me, e)
        End Sub
        ''' <summary>
        ''' False by default, so _DataReceived subscribers receive nothing until a caller sets this
        ''' to True.
        ''' </summary>
        Public Property RaisOnDataReceived As Boolean

    End Class
End Namespace
