' Keeps the last error of an object: its time, message, exception and the object that recorded it.
' It also decides whether a new error is announced through the _EError event or thrown. Both
' constructors switch the message box on, so by default SetError records the error, raises _EError
' and then throws ExErrorException. CopyError takes over a recorded error from another IError,
' ClearLastError resets it, and Dispose clears it before the base Dispose runs.
Imports DALDATOR.Framework.Core.EventArgs
Imports DALDATOR.Framework.Core.INTERFACEs

Namespace Classes
<System.Serializable(), System.ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter)), System.Diagnostics.DebuggerDisplay("{ToString}")>
Public Class DALDATORErrorClass
    Inherits DALDATORClassInfo
    Implements IError

#Region "Create MsgBox function"

    Public Shared Shadows Sub ShowMsgBox(ByVal e As ErrorEventArgs)
        ExceptionEx.ShowMsgBox(e)
    End Sub

    Public Shared Shadows Sub ShowMsgBox(ByVal sender As Object, ByVal e As ErrorEventArgs)
        ExceptionEx.ShowMsgBox(sender, e)
    End Sub

#End Region

#Region "Create"

    Protected Friend Sub New(ByVal vInheriting As Boolean)
        MyBase.New(vInheriting)
        EnableErrorMessageBox()
    End Sub

    Protected Friend Sub New(ByVal vToImplementedDerivedClass As IBaseClassEx)
        MyBase.New(vToImplementedDerivedClass)
        EnableErrorMessageBox()
    End Sub

#End Region

#Region "Set"

    ''' <summary>
    ''' A failure in the base setter goes through SetError with its default of throwing, so the
    ''' caller still gets an exception. It is an ExErrorException when the message box switch is on
    ''' and a plain Exception when it is off; SetClassType behaves the same way.
    ''' </summary>
    Public Overrides Sub SetClassName(ByVal vNewClassName As String)
        Try
            MyBase.SetClassName(vNewClassName)
        Catch ex As System.Exception
            SetError(ex)
        End Try
    End Sub

    Protected Friend Overrides Sub SetClassType(ByVal value As System.Type)
        Try
            MyBase.SetClassType(value)
        Catch ex As System.Exception
            SetError(ex)
        End Try
    End Sub

    Protected Friend Overridable Sub SetErrorImpl(value As IError)
    End Sub

    Private Sub IErrorFunction_SetErrorImpl(value As IError) Implements IErrorFunction.SetErrorImpl
        SetErrorImpl(value)
    End Sub

    ''' <summary>
    ''' Builds an ExTestException and passes it to ExceptionEx.Throw rather than throwing it
    ''' directly.
    ''' </summary>
    Public Sub ThrowTestException()
        Dim vExv As System.Exception = New ExTestException()
        ExceptionEx.Throw(vExv)
    End Sub

    ''' <summary>
    ''' Sorts by exception type. Nothing returns at once. ExErrorException, which this method throws
    ''' itself, and InvalidCastException are not recorded; with vThrowException they still produce a
    ''' new ExErrorException carrying the message already stored. ThreadAbortException is rethrown
    ''' unchanged when vThrowException is True and otherwise ignored. Any other exception is
    ''' recorded with Me as source. Example: message "x", default arguments and the switch on record
    ''' "x", raise _EError, then throw ExErrorException("x"); with vThrowException False they only
    ''' record and raise.
    ''' </summary>
    Public Overridable Sub SetError(exception As System.Exception,
                           Optional vThrowException As Boolean = True)
        If (exception Is Nothing) Then Exit Sub
        If (TypeOf (exception) Is ExErrorException) Then

        ElseIf TypeOf (exception) Is System.Threading.ThreadAbortException Then
            If vThrowException Then Throw exception
        ElseIf TypeOf (exception) Is InvalidCastException Then

        Else
            _vErrorDateStamp = Date.Now
            _vErrorMessage = exception.Message
            _vErrorException = exception
            _vSourceError = Me

            If Basics.IsDebugModeRunning Then
            End If

            ' With the switch off, no event is raised and a plain Exception with the message is
            ' thrown whatever vThrowException says, so the final throw is never reached on this
            ' path.
            If ErrorMessageBoxEnabled Then
                OnError(New ErrorEventArgs(Me))
                Debug.WriteError(SourceError, ErrorMessage & " <sender=" & SourceError.ClassName & ">")
            Else
                Debug.WriteError(SourceError, ErrorMessage & " <sender=" & SourceError.ClassName & ">")
                Debug.WriteWarning(SourceError, "ErrorMessageBox is disabled. New Exception(ErrorMessage) will be thrown")
                Throw New System.Exception(_vErrorMessage)
            End If
        End If
        If vThrowException Then
            Throw New ExErrorException(_vErrorMessage)
        End If
    End Sub

    Protected Friend Overridable Sub CopyError(ByVal e As ErrorEventArgs)
        CopyError(e.ErrorImpl)
    End Sub

    Private Sub IErrorFunction_CopyError(ByVal e As ErrorEventArgs) Implements IErrorFunction.CopyError
        CopyError(e)
    End Sub

    ''' <summary>
    ''' Copies all four fields, so IsError follows whether the source held an exception. The debug
    ''' line shows "&lt;source --&gt; this&gt;" by class name, with an empty source name when there
    ''' is none.
    ''' </summary>
    Protected Friend Overridable Sub CopyError(ByVal vError As IError)
        With vError
            _vErrorDateStamp = .ErrorDateStamp
            _vErrorMessage = .ErrorMessage
            _vErrorException = .ErrorException
            _vSourceError = .SourceError
            If Debug.Enabled_BaseClass Then Debug.WriteLine(Me, _
                    "Error copyed <&x1 --> &x2>".Replace("&x2", ClassName). _
                    Replace("&x1", If(.SourceError IsNot Nothing, .SourceError.ClassName, String.Empty)))
        End With
    End Sub

    Private Sub IErrorFunction_CopyError(ByVal vError As IError) Implements IErrorFunction.CopyError
        CopyError(vError)
    End Sub

    ''' <summary>
    ''' After this reset, IsError and IsSourceError both read False.
    ''' </summary>
    Public Overridable Sub ClearLastError()
        _vErrorDateStamp = Date.MinValue
        _vErrorMessage = Nothing
        _vErrorException = Nothing
        _vSourceError = Nothing
        If Debug.Enabled_BaseClass Then Debug.WriteLine(Me, ClassName & ".ClearLastError()")
    End Sub

    Private _vErrorMessageBoxEnabled As Boolean
    ''' <summary>
    ''' Only while Debug.Enabled_BaseClass is set, switching on is logged as a plain line and
    ''' switching off as a warning.
    ''' </summary>
    Public Overridable Sub SetErrorMessageBoxEnabled(ByVal value As Boolean)
        _vErrorMessageBoxEnabled = value
        If Debug.Enabled_BaseClass Then
            If value Then
                Debug.WriteLine(Me, ClassName & "   ErrorMessageBoxEnabled ON")
            Else
                Debug.WriteWarning(Me, ClassName & "   ErrorMessageBoxEnabled off")
            End If
        End If
    End Sub

    Public Overridable Sub EnableErrorMessageBox()
        SetErrorMessageBoxEnabled(True)
    End Sub

    Public Overridable Sub DisableErrorMessageBox()
        SetErrorMessageBoxEnabled(False)
    End Sub

#End Region

#Region "Get"

    Private _vErrorDateStamp As Date

    Public Overridable ReadOnly Property ErrorDateStamp() As Date Implements IError.ErrorDateStamp
        Get
            Return _vErrorDateStamp
        End Get
    End Property

    Private _vErrorException As Exception

    Public Overridable ReadOnly Property ErrorException() As System.Exception Implements IError.ErrorException
        Get
            Return _vErrorException
        End Get
    End Property

    Private _vErrorMessage As String

    Public Overridable ReadOnly Property ErrorMessage() As String Implements IError.ErrorMessage
        Get
            Return _vErrorMessage
        End Get
    End Property

#End Region

#Region "object"

    <System.ComponentModel.Browsable(False)>
    Public Overridable ReadOnly Property ErrorImpl() As IError Implements IErrorFunction.ErrorImpl
        Get
            Return Me
        End Get
    End Property

    Private _vSourceError As IBaseClass

    Public ReadOnly Property SourceError() As IBaseClass Implements IError.SourceError
        Get
            Return _vSourceError
        End Get
    End Property

    ''' <summary>
    ''' Goes through the = operator below. It is True when SourceError is this same object, as after
    ''' SetError records here, and False when SourceError is Nothing.
    ''' </summary>
    Public Overridable ReadOnly Property IsSourceError() As Boolean Implements IError.IsSourceError
        Get
            Return (Me = CType(SourceError, IError))
        End Get
    End Property

    ''' <summary>
    ''' Only the stored exception decides this, so a copied message without an exception does not
    ''' count as an error.
    ''' </summary>
    Public Overridable ReadOnly Property IsError() As Boolean Implements IError.IsError
        Get
            Return (_vErrorException IsNot Nothing)
        End Get
    End Property

    Public Overridable ReadOnly Property ErrorMessageBoxEnabled() As Boolean Implements IError.ErrorMessageBoxEnabled
        Get
            Return _vErrorMessageBoxEnabled
        End Get
    End Property

#End Region

#Region "Event"

#Region "Error"

    Public Shadows Event _EError(ByVal sender As Object, ByVal e As ErrorEventArgs) Implements IErrorEvents._EError

    ''' <summary>
    ''' Raises _EError with Me as sender; SetError calls this only while the message box switch is
    ''' on.
    ''' </summary>
    Protected Friend Overridable Sub OnError(ByVal e As ErrorEventArgs)
        RaiseEvent _EError(Me, e)
    End Sub

    Private Sub IErrorEvents_OnError(ByVal e As ErrorEventArgs) Implements IErrorEvents.OnError
        OnError(e)
    End Sub

#End Region

#End Region

#Region "Destroy"

    ''' <summary>
    ''' Does nothing once disposed; otherwise clears the stored error before the base Dispose runs.
    ''' </summary>
    Public Overrides Sub Dispose()
        If IsDisposed Then
            Exit Sub
        End If
        ClearLastError()
        MyBase.Dispose()
    End Sub

#End Region

#Region "Operator"

    ''' <summary>
    ''' Object.Equals treats two Nothing values as equal and otherwise lets vError1.Equals decide,
    ''' which by default compares references.
    ''' </summary>
    Public Shared Operator =(ByVal vError1 As DALDATORErrorClass,
                             ByVal vError2 As IError) As Boolean
        Return Object.Equals(vError1, vError2)
    End Operator

    Public Shared Operator <>(ByVal vError1 As DALDATORErrorClass,
                              ByVal vError2 As IError) As Boolean
        Return Not (vError1 = vError2)
    End Operator

#End Region

End Class
End Namespace
