' Tracks a frame grabber's state as a set of flags, and each flag setter also records a matching
' status message. The AbleTo properties combine those flags to say which grabber operations are
' allowed right now. The constructor resets every flag through its setter while the instance is
' still marked new, so those messages are stored but not written to debug output. Found and
' running read False whenever the inherited IsError is set. The equality operators compare only
' the found, initialized, running and disposed states.
Namespace Classes
<DebuggerNonUserCode()> _
Public Class GrabberStatusFlags
    Inherits DALDATORBaseClassEx

    ''' <summary>
    ''' Stays True until the constructor finishes, which keeps the constructor's own flag resets out
    ''' of debug output.
    ''' </summary>
    Private _vIsNewInstance As Boolean = True
    Private _vIsInitialized As Boolean
    Private _vIsFound As Boolean
    Private _vIsAccessible As Boolean
    Private _vIsRunning As Boolean
    Private _vStatusMessage As String
    Private _vEventSource As String

    Private _vIsCompatibile As Boolean

    Public Sub New()
        MyBase.New(True)
        IsDisposed = False
        IsRunning = False
        IsInitialized = False
        IsAccessible = False
        IsFound = False
        ' From here on SetStatusMessage writes to debug output. The stored message at this point
        ' is "No grabber found", from the IsFound reset just above, so ToString returns that on a
        ' fresh instance.
        _vIsNewInstance = False
    End Sub

    Public Overrides Function ToString() As String
        Return _vStatusMessage
    End Function

    Public Sub SetStatusMessage(vStatusMessage As String)
        _vStatusMessage = vStatusMessage
        If _vIsNewInstance Then
        Else
            ' Uses the category overload of Debug.WriteLine, so the object's ToString, which is
            ' this same message, is written under the message as its category.
            Debug.WriteLine(Me, _vStatusMessage)
        End If
    End Sub

    Public Property EventSource As String
        Get
            Return _vEventSource
        End Get
        Set(value As String)
            _vEventSource = value
        End Set
    End Property

    Public Property Message As String
        Get
            Return _vStatusMessage
        End Get
        Set(value As String)
            ' Unlike the flag setters, assigning the message here writes nothing to debug output.
            _vStatusMessage = value
        End Set
    End Property

    Public Property IsInitialized As Boolean
        Get
            Return _vIsInitialized
        End Get
        Set(value As Boolean)
            _vIsInitialized = value
            If value Then
                SetStatusMessage("Grabber is initialized")
            Else
                SetStatusMessage("Error initializing")
            End If
        End Set
    End Property


    Public Property IsCompatibile() As Boolean
        Get
            Return _vIsCompatibile
        End Get
        Set(ByVal value As Boolean)
            _vIsCompatibile = value
            If value Then
                SetStatusMessage("Grabber is compatibile")
            Else
                SetStatusMessage("Error compatibility")
            End If
        End Set
    End Property

    Public Property IsFound As Boolean
        Get
            ' Reads False while IsError is set, even if the stored flag is True. AbleToUnplug
            ' reads the raw field instead, so it ignores this mask.
            Return _vIsFound AndAlso Not IsError
        End Get
        Set(value As Boolean)
            _vIsFound = value
            If value Then
                SetStatusMessage("Grabber found")
            Else
                SetStatusMessage("No grabber found")
            End If
        End Set
    End Property


    Public Property IsRunning As Boolean
        Get
            ' Also masked by IsError. With the error set, both IsFound and IsRunning read False,
            ' so AbleToRun and AbleToStop are both False.
            Return _vIsRunning AndAlso Not IsError
        End Get
        Set(value As Boolean)
            _vIsRunning = value
            If value Then
                SetStatusMessage("Grabber is running")
            Else
                SetStatusMessage("Grabber is stopped")
            End If
        End Set
    End Property

    Public Property IsAccessible() As Boolean
        Get
            Return _vIsAccessible
        End Get
        Set(ByVal value As Boolean)
            _vIsAccessible = value
            If value Then
                SetStatusMessage("Grabber is accessible")
            Else
                SetStatusMessage("Error accessibility")
            End If
        End Set
    End Property


    ''' <summary>
    ''' The getter reports the base class's disposed state. Assigning only records the created or
    ''' disposed message and does not change that state.
    ''' </summary>
    Public Shadows Property IsDisposed As Boolean
        Get
            Return MyBase.IsDisposed
        End Get
        Set(value As Boolean)
            If value Then
                SetStatusMessage("Grabber instance is disposed")
            Else
                SetStatusMessage("Grabber instance is created")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Needs a live, found and initialized grabber that is not already running. AbleToStop below
    ''' differs only by requiring it to be running.
    ''' </summary>
    Public ReadOnly Property AbleToRun As Boolean
        Get
            Return Not IsDisposed AndAlso IsFound AndAlso IsInitialized AndAlso Not IsRunning
        End Get
    End Property

    Public ReadOnly Property AbleToStop As Boolean
        Get
            Return Not IsDisposed AndAlso IsFound AndAlso IsInitialized AndAlso IsRunning
        End Get
    End Property

    Public ReadOnly Property AbleToUnplug As Boolean
        Get
            ' Uses the raw found field, so unplugging stays allowed while IsError is set.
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
            Return Not IsDisposed AndAlso IsFound AndAlso IsInitialized
        End Get
    End Property

    Public ReadOnly Property AbleToGetSize As Boolean
        Get
            Return Not IsDisposed AndAlso IsFound AndAlso IsInitialized
        End Get
    End Property

    ''' <summary>
    ''' This and AbleToDiscover need only an undisposed instance, and AbleToGetDevice is always
    ''' True.
    ''' </summary>
    Public ReadOnly Property AbleToGetCompatibilityID As Boolean
        Get
            Return Not IsDisposed
        End Get
    End Property

    Public ReadOnly Property AbleToDiscover As Boolean
        Get
            Return Not IsDisposed
        End Get
    End Property
    Public ReadOnly Property AbleToGetDevice As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Two Nothing operands are equal, and exactly one Nothing operand is unequal. Otherwise only
    ''' IsFound, IsInitialized, IsRunning and IsDisposed are compared; message, EventSource,
    ''' accessibility and compatibility are ignored. Because IsFound and IsRunning go through
    ''' IsError, two errored instances match on those whatever their stored flags.
    ''' </summary>
    Public Shared Operator =(Obj1 As GrabberStatusFlags, Obj2 As GrabberStatusFlags) As Boolean
        If Obj1 Is Nothing AndAlso Obj2 Is Nothing Then
            Return True
        ElseIf Obj1 IsNot Nothing AndAlso Obj2 Is Nothing Then
            Return False
        ElseIf Obj1 Is Nothing AndAlso Obj2 IsNot Nothing Then
            Return False
        Else
            Return Obj1.IsFound = Obj2.IsFound And _
            Obj1.IsInitialized = Obj2.IsInitialized And _
            Obj1.IsRunning = Obj2.IsRunning And _
            Obj1.IsDisposed = Obj2.IsDisposed
        End If
    End Operator

    ''' <summary>
    ''' Returns the opposite of = for every pair of operands, including the Nothing cases.
    ''' </summary>
    Public Shared Operator <>(Obj1 As GrabberStatusFlags, Obj2 As GrabberStatusFlags) As Boolean
        If Obj1 Is Nothing AndAlso Obj2 Is Nothing Then
            Return False
        ElseIf Obj1 IsNot Nothing AndAlso Obj2 Is Nothing Then
            Return True
        ElseIf Obj1 Is Nothing AndAlso Obj2 IsNot Nothing Then
            Return True
        Else
            Return Not (Obj1.IsFound = Obj2.IsFound) Or _
            Not (Obj1.IsInitialized = Obj2.IsInitialized) Or _
            Not (Obj1.IsRunning = Obj2.IsRunning) Or _
            Not (Obj1.IsDisposed = Obj2.IsDisposed)
        End If
    End Operator


End Class
End Namespace
