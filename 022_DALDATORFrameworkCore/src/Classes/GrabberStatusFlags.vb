' Tracks the lifecycle flags of a grabber and turns each change into a readable status. Every flag
' setter calls SetStatusMessage, which keeps the text for ToString and Message and writes it to
' debug output once construction has finished. The Able properties combine the flags into guards
' for each operation. The getters of IsFound and IsRunning are also masked by the inherited
' IsError. The equality operators compare only the found, initialized, running and disposed flags.
Namespace Classes

    <DebuggerNonUserCodeAttribute()>
    Public Class GrabberStatusFlags
        Inherits DALDATORBaseClassEx

        ''' <summary>
        ''' Each setter call here produces a status message, but _vIsNewInstance is still True from
        ''' its initializer, so nothing reaches debug output. IsFound runs last, which leaves "No
        ''' grabber found" as the message. The flag is cleared only at the end, so later changes are
        ''' logged.
        ''' </summary>
        Sub New()
            MyBase.New(True)
            IsDisposed = False
            IsRunning = False
            IsInitialized = False
            IsAccessible = False
            IsFound = False
            _vIsNewInstance = False
        End Sub

        Public Overrides Function ToString() As String
            Return _vStatusMessage
        End Function

        ''' <summary>
        ''' The message is always stored; only the debug write is held back during construction.
        ''' </summary>
        Public Sub SetStatusMessage(ByVal vStatusMessage As String)
            _vStatusMessage = vStatusMessage
            If _vIsNewInstance Then Exit Sub
            Debug.WriteLine(Me, _vStatusMessage)
        End Sub

        Public Property EventSource As String
            Get
                Return _vEventSource
            End Get
            Set(ByVal value As String)
                _vEventSource = value
            End Set
        End Property

        ''' <summary>
        ''' Setting Message directly replaces the status text without any debug write.
        ''' </summary>
        Public Property Message As String
            Get
                Return _vStatusMessage
            End Get
            Set(ByVal value As String)
                _vStatusMessage = value
            End Set
        End Property

        Public Property IsInitialized As Boolean
            Set(ByVal value As Boolean)
                _vIsInitialized = value
                If value Then
                    SetStatusMessage("Grabber is initialized")
                Else
                    SetStatusMessage("Error initializing")
                End If
            End Set
            Get
                Return _vIsInitialized
            End Get
        End Property

        ''' <summary>
        ''' Not set by the constructor, and not read by any Able guard or by the equality operators.
        ''' </summary>
        Public Property IsCompatibile As Boolean
            Set(ByVal value As Boolean)
                _vIsCompatibile = value
                If value Then
                    SetStatusMessage("Grabber is compatibile")
                Else
                    SetStatusMessage("Error compatibility")
                End If
            End Set
            Get
                Return _vIsCompatibile
            End Get
        End Property

        Public Property IsFound As Boolean
            Set(ByVal value As Boolean)
                _vIsFound = value
                If value Then
                    SetStatusMessage("Grabber found")
                Else
                    SetStatusMessage("No grabber found")
                End If
            End Set
            Get
                ' Reads False whenever the base reports an error, even if the grabber was found,
                ' which in turn blocks every Able check built on IsFound.
                Return _vIsFound AndAlso Not IsError
            End Get
        End Property

        Public Property IsRunning As Boolean
            Set(ByVal value As Boolean)
                _vIsRunning = value
                If value Then
                    SetStatusMessage("Grabber is running")
                Else
                    SetStatusMessage("Grabber is stopped")
                End If
            End Set
            Get
                ' Masked by IsError like IsFound, so an error makes a running grabber read as
                ' stopped and makes AbleToStop False.
                Return _vIsRunning AndAlso Not IsError
            End Get
        End Property

        Public Property IsAccessible As Boolean
            Set(ByVal value As Boolean)
                _vIsAccessible = value
                If value Then
                    SetStatusMessage("Grabber is accessible")
                Else
                    SetStatusMessage("Error accessibility")
                End If
            End Set
            Get
                Return _vIsAccessible
            End Get
        End Property

        Public Property IsDisposed As Boolean
            Set(ByVal value As Boolean)
                ' Only the message changes here; the value is not stored, and the getter reads the
                ' base class's IsDisposed.
                If value Then
                    SetStatusMessage("Grabber instance is disposed")
                Else
                    SetStatusMessage("Grabber instance is created")
                End If
            End Set
            Get
                Return MyBase.IsDisposed
            End Get
        End Property
#Region "CanDO"

        Public ReadOnly Property AbleToRun As Boolean
            Get
                ' Example: found and initialized but already running gives False; after IsRunning
                ' is set False it gives True.
                Return Not IsDisposed AndAlso
                        IsFound AndAlso IsInitialized AndAlso Not IsRunning
            End Get
        End Property
        Public ReadOnly Property AbleToStop As Boolean
            Get
                Return Not IsDisposed AndAlso
                        IsFound AndAlso IsInitialized AndAlso IsRunning
            End Get
        End Property
        Public ReadOnly Property AbleToUnplug As Boolean
            Get
                ' Uses the raw found flag rather than IsFound, so an error does not prevent
                ' unplugging.
                Return Not IsDisposed AndAlso _vIsFound
            End Get
        End Property
        Public ReadOnly Property AbleToInitialize As Boolean
            Get
                Return Not IsDisposed AndAlso IsFound
            End Get
        End Property
        Public ReadOnly Property AbleToLost As Boolean
            Get
                Return Not IsDisposed AndAlso IsFound
            End Get
        End Property
        Public ReadOnly Property AbleToGetName As Boolean
            Get
                Return Not IsDisposed AndAlso IsFound
            End Get
        End Property
        Public ReadOnly Property AbleToGetFrame As Boolean
            Get
                Return Not IsDisposed AndAlso
                        IsFound AndAlso IsInitialized
            End Get
        End Property
        Public ReadOnly Property AbleToGetSize As Boolean
            Get
                Return Not IsDisposed AndAlso
                        IsFound AndAlso IsInitialized
            End Get
        End Property

        Public ReadOnly Property AbleToGetCompatibilityID As Boolean
            Get
                Return Not IsDisposed
            End Get
        End Property

        ReadOnly Property AbleToDiscover As Boolean
            Get
                Return Not IsDisposed
            End Get
        End Property

        Public ReadOnly Property AbleToGetDevice As Boolean
            Get
                ' Always True, independent of every flag.
                Return True
            End Get
        End Property

#End Region

        ''' <summary>
        ''' Two Nothing values are equal and a single Nothing is not. Otherwise IsAccessible,
        ''' IsCompatibile, the message and the event source are ignored. The masked getters are the
        ''' ones compared, so an error state on one side can make its flags differ.
        ''' </summary>
        Public Shared Operator =(ByVal Obj1 As GrabberStatusFlags, ByVal Obj2 As GrabberStatusFlags) As Boolean
            If Obj1 Is Nothing AndAlso Obj2 Is Nothing Then
                Return True
            ElseIf Obj1 IsNot Nothing AndAlso Obj2 Is Nothing Then
                Return False
            ElseIf Obj1 Is Nothing AndAlso Obj2 IsNot Nothing Then
                Return False
            Else
                Return Obj1.IsFound = Obj2.IsFound And
                Obj1.IsInitialized = Obj2.IsInitialized And
                Obj1.IsRunning = Obj2.IsRunning And
                Obj1.IsDisposed = Obj2.IsDisposed
            End If
        End Operator

        ''' <summary>
        ''' Exact negation of the = operator, case by case.
        ''' </summary>
        Public Shared Operator <>(ByVal Obj1 As GrabberStatusFlags, ByVal Obj2 As GrabberStatusFlags) As Boolean
            If Obj1 Is Nothing AndAlso Obj2 Is Nothing Then
                Return False
            ElseIf Obj1 IsNot Nothing AndAlso Obj2 Is Nothing Then
                Return True
            ElseIf Obj1 Is Nothing AndAlso Obj2 IsNot Nothing Then
                Return True
            Else
                Return Obj1.IsFound <> Obj2.IsFound Or
                Obj1.IsInitialized <> Obj2.IsInitialized Or
                Obj1.IsRunning <> Obj2.IsRunning Or
                Obj1.IsDisposed <> Obj2.IsDisposed

            End If
        End Operator

        ''' <summary>
        ''' Starts True so that construction-time messages skip debug output; the constructor clears
        ''' it.
        ''' </summary>
        Private _vIsNewInstance As Boolean = True
        Private _vIsInitialized As Boolean
        Private _vIsFound As Boolean
        Private _vIsAccessible As Boolean
        Private _vIsRunning As Boolean
        Private _vStatusMessage As String
        Private _vEventSource As String
        Private _vIsCompatibile As Boolean

    End Class

End Namespace
