' Centralizes raising, classifying and displaying exceptions through shared members. The Throw
' overloads build text with ThrowMsg, which ShowErrNumberByThrowing switches to a bare error
' number, or they show a critical box before throwing, according to ThrowExMode flags.
' HandleException passes an exception through the handlers Def, LUT, ROI, ThermoStream and
' FileManager in that order and stops at the first result other than None; otherwise it shows a
' critical box with the exception wrapped as inner. The ShowMsgBox overloads hand sender and
' source text down through two shared fields, which the next overload reads and then clears, so
' they expect one message at a time.
Imports System.Diagnostics
Imports System.Windows.Forms
Imports DALDATOR.Core.INTERFACEs

Namespace Classes
    ''' <summary>
    ''' Handles the generation / manipulation / handeling of Exceptions.
    ''' </summary>
    Public Class ExceptionEx

#Region "Properties"

        ''' <summary>
        ''' Backing field shared by every caller in the process; ThrowMsg reads it directly.
        ''' </summary>
        Private Shared _vShowErrNumberByThrowing As Boolean
#End Region


        ''' <summary>
        ''' If set to <see cref="True"/>, then <seealso cref="ThrowException"/> 
        ''' ignores <paramref name="vMessage"/>parameter. 
        ''' Instead <paramref name="vMessage"/> returns a actual string with error number from <see cref="Enums"/>
        ''' </summary>
        Public Shared Property ShowErrNumberByThrowing() As Boolean
            Get
                Return _vShowErrNumberByThrowing
            End Get
            Set(value As Boolean)
                _vShowErrNumberByThrowing = value

            End Set
        End Property

#Region "Throw"
        ''' <summary>
        ''' Throws a <see cref="System.Exception"/> and puts an informative text into the message
        ''' </summary>
        ''' <param name="vMessage">Something
        ''' If <see cref="ShowErrNumberByThrowing"/> is set to <see cref="True"/> then
        ''' <paramref name="vMessage"/> is ignored and returns instead the actual error number itself.
        ''' </param>
        <DebuggerNonUserCodeAttribute()>
        Public Shared Sub [Throw](ByVal vEnumEx As Enums.Ex, Optional vMessage As String = Nothing)
            ' Throws an ArgumentException whatever vEnumEx is, with text from ThrowMsg. For
            ' example, Enums.Ex.ObjectDisposed with "Grabber" gives "Object is Disposed: Grabber"
            ' when ShowErrNumberByThrowing is False.
            Throw New ArgumentException(ThrowMsg(vEnumEx, vMessage))
        End Sub

        ''' <summary>
        ''' Follows InnerException links recursively and returns the innermost exception. For A
        ''' wrapping B wrapping C it returns C; an exception without an inner exception returns
        ''' itself, and Nothing returns Nothing.
        ''' </summary>
        Public Shared Function GetException(ByVal ex As Exception) As Exception
            If ex Is Nothing Then
                Return ex
            ElseIf ex.InnerException Is Nothing Then
                Return ex
            Else
                Return GetException(ex.InnerException)
            End If
        End Function

        <DebuggerNonUserCodeAttribute()>
        Public Shared Sub [Throw](ByVal vMessage As String)
            ' The default mode throws without showing a message box.
            [Throw](vMessage, Enums.ThrowExMode.ThrowException)
        End Sub

        <DebuggerNonUserCodeAttribute()>
        Public Shared Sub [Throw](ByVal vMessage As String, ByVal vThrowExMode As Enums.ThrowExMode)
            ' A null or empty message does nothing at all: no box is shown and nothing is thrown.
            If String.IsNullOrEmpty(vMessage) Then
            Else
                ' The mode is a flag set tested bitwise. A mode holding both ShowMsgBox and
                ' ThrowException shows the critical box first and then throws a plain Exception
                ' with the same text.
                If vThrowExMode And Enums.ThrowExMode.ShowMsgBox Then
                    MsgBox(vMessage, MsgBoxStyle.Critical)
                End If
                If vThrowExMode And Enums.ThrowExMode.ThrowException Then
                    Throw New Exception(vMessage)
                End If
            End If
        End Sub

        <DebuggerNonUserCodeAttribute()>
        Public Shared Sub [Throw](ByRef exception As Exception)
            ' The default mode rethrows without showing a message box.
            [Throw](exception, Enums.ThrowExMode.ThrowException)
        End Sub

        <DebuggerNonUserCodeAttribute()>
        Public Shared Sub [Throw](ByRef exception As Exception, ByVal vThrowExMode As Enums.ThrowExMode)
            ' A Nothing exception is ignored. Otherwise the box shows the full ToString text
            ' before the same instance is thrown, if ThrowException is among the flags.
            If exception Is Nothing Then
            Else
                If vThrowExMode And Enums.ThrowExMode.ShowMsgBox Then
                    MsgBox(exception.ToString(), MsgBoxStyle.Critical)
                End If
                If vThrowExMode And Enums.ThrowExMode.ThrowException Then
                    Throw exception
                End If
            End If
        End Sub

        <DebuggerNonUserCodeAttribute()>
        Public Shared Function ThrowMsg(ByVal vEnumEx As Enums.Ex, Optional vMessage As String = Nothing) As String
            Dim str As String

            ' With the switch on, vMessage is dropped and the text is "Error " followed by the
            ' value of vEnumEx.
            If _vShowErrNumberByThrowing Then
                str = "Error " & vEnumEx
            Else
                Select Case vEnumEx
                    Case Enums.Ex.NoIDIsSet
                        str = "Please determine the type of device by setting it's value"
                    Case Enums.Ex.IgnoreSaveHandle
                        str = "Please set ""vIgnoreSaveHandle = False"""
                    Case Enums.Ex.Nothing
                        str = "Value is empty"
                    Case Enums.Ex.ObjectNotInitialized
                        str = "Object is not initialized"
                    Case Enums.Ex.ObjectNotPresented
                        str = "Object is not presented"
                    Case Enums.Ex.MinMaxEqually
                        str = "Min=Max!"
                    Case Enums.Ex.VALUE_Not_Readed
                        str = "Please load value"
                    Case Enums.Ex.ObjectDisposed
                        str = "Object is Disposed"
                    Case Enums.Ex.ObjectNotRunning
                        str = "Object is not running"
                    Case Enums.Ex.ParentNotSet
                        str = "Object has no parent"
                    Case Enums.Ex.InCompatible
                        str = "This parameter is incompatible with this used device"
                    ' Any value not listed above falls back to the generic programming-error text.
                    Case Else
                        str = "Err programming"
                End Select
                ' The caller's detail is appended after a colon only when it is non-empty, e.g.
                ' "Min=Max!: range 0..0".
                If Not String.IsNullOrEmpty(vMessage) Then
                    str = str & ": " & vMessage
                End If
            End If

            Return str
        End Function
#End Region

#Region "GetException"

        ''' <summary>
        ''' Retrieves <see cref="Exception"/> and gets the message to show to user.
        ''' </summary>
        Friend Shared Function HandleException_Def(sender As Object, ex As Exception) As DialogResult


            ' Returns OK when the exception was dealt with here, by a console line or a box, and
            ' None to let HandleException try the next handler. A Nothing exception counts as
            ' handled.
            If ex Is Nothing Then

                Return DialogResult.OK

            ElseIf TypeOf ex Is OutOfMemoryException Then

                ' The original exception is replaced by a new one carrying the shared OutOfMemory
                ' text, so the box shows that text rather than the runtime's message.
                ShowCriticalException(New OutOfMemoryException(Helper.Messages.OutOfMemory))
                Return DialogResult.OK

            ElseIf TypeOf ex Is ObjectDisposedException Then

                ' A disposed-object error is handled quietly only when the sender is a Control
                ' that no longer has a Parent. Any other sender falls to the end and returns None.
                If TypeOf sender Is Control AndAlso
                        Not sender Is Nothing AndAlso
                        CType(sender, Control).Parent Is Nothing Then
                    Console.WriteLine(ex.Message.Replace(vbCrLf, " "))
                    Return DialogResult.OK
                End If

            ElseIf TypeOf ex Is ArgumentException AndAlso
                    ex.Source = "System.Drawing" Then

                ' Argument errors raised by System.Drawing are only logged, with their full text.
                Console.WriteLine(ex.ToString)
                Return DialogResult.OK

            ElseIf TypeOf ex Is InvalidOperationException Then

                Console.WriteLine(ex.ToString)
                Return DialogResult.OK

            ElseIf TypeOf ex Is System.InvalidOperationException Then

                Console.WriteLine(ex.ToString)
                Return DialogResult.OK

            ElseIf TypeOf ex Is Threading.ThreadAbortException Then

                ' A thread abort logs only its message, without the stack trace.
                Console.WriteLine(ex.Message)
                Return DialogResult.OK

            ElseIf TypeOf ex Is ObjectDisposedException Then

                Console.WriteLine(ex.ToString)
                Return DialogResult.OK

            ElseIf TypeOf ex Is ExInvokeException Then

                ' ex is a local copy, so unwrapping to the innermost exception affects only this
                ' test. When the innermost exception is not an InvalidOperationException the
                ' result is None, and later handlers still receive the wrapper.
                ex = GetException(ex)
                If TypeOf ex Is InvalidOperationException Then
                    Console.WriteLine(ex.ToString)
                    Return DialogResult.OK
                End If

            ElseIf TypeOf ex Is ExConsoleException Then

                If Not ex Is Nothing Then
                    ' Only the message of the exception returned by Basics.GetException is
                    ' written, and the exception counts as handled.
                    Console.WriteLine(Basics.GetException(ex).Message)
                    Return DialogResult.OK
                End If

            ElseIf TypeOf ex Is ExExclamationException Then

                If Not ex Is Nothing Then
                    ' The box has only an OK button, so its Ok result (value 1) converts to
                    ' DialogResult.OK and ends the chain.
                    Return ShowExclamationException(ex)
                End If

            ElseIf Not ex Is Nothing AndAlso
                    ex.Source = "System.Drawing" Then
                If TypeOf ex Is InvalidOperationException Then
                    Console.WriteLine(ex.ToString)
                    Return DialogResult.OK
                End If

            ElseIf Not ex Is Nothing AndAlso
                    ex.Source = "mscorlib" Then
                ' The project has information from mscorlib 
                If TypeOf ex Is IO.DriveNotFoundException Then
                    ' Do nothing 
                ElseIf TypeOf ex Is System.InvalidOperationException Then
                    Console.WriteLine(ex.ToString)
                    Return DialogResult.OK
                End If
            End If

            ' Every case not returned above, including a DriveNotFoundException from mscorlib,
            ' reports None so that HandleException keeps searching.
            Return DialogResult.None

        End Function

        ''' <summary>
        ''' File open, save, empty and format exceptions are each shown in a critical box and the
        ''' pressed button is returned; anything else gives None.
        ''' </summary>
        Friend Shared Function HandleException_FileManager(sender As Object, ex As Exception) As DialogResult

            If TypeOf ex Is ExFileOpenException Then
                Return ShowCriticalException(ex)
            ElseIf TypeOf ex Is ExFileSaveException Then
                Return ShowCriticalException(ex)
            ElseIf TypeOf ex Is ExFileEmptyException Then
                Return ShowCriticalException(ex)
            ElseIf TypeOf ex Is ExFileFormatException Then
                Return ShowCriticalException(ex)
            Else
                Return DialogResult.None

            End If
        End Function

        ''' <summary>
        ''' Claims only a missing lookup table, which is shown as critical.
        ''' </summary>
        Friend Shared Function HandleException_LUT(sender As Object, ex As Exception) As DialogResult
            If TypeOf ex Is ExNullLutException Then
                Return ShowCriticalException(ex)
            Else
                Return DialogResult.None
            End If
        End Function

        ''' <summary>
        ''' Claims only an unselected ROI, which is shown as critical.
        ''' </summary>
        Friend Shared Function HandleException_ROI(sender As Object, ex As Exception) As DialogResult
            If TypeOf ex Is ExRoiNotSelected Then
                Return ShowCriticalException(ex)
            Else
                Return DialogResult.None
            End If
        End Function

        ''' <summary>
        ''' A failed ROI file open is a warning, a failed LUT load is critical, and a cancel is
        ''' claimed as OK without any box.
        ''' </summary>
        Friend Shared Function HandleException_ThermoStream(sender As Object, ex As Exception) As DialogResult
            If TypeOf ex Is ExThermoReaderRoiFileOpenException Then
                Return ShowExclamationException(ex)
            ElseIf TypeOf ex Is ExThermoReaderLUTLoadException Then
                Return ShowCriticalException(ex)
            ElseIf TypeOf ex Is ExThermoReaderCancelException Then
                Return DialogResult.OK
            Else
                Return DialogResult.None
            End If
        End Function

        ''' <summary>
        ''' Tries the handlers in a fixed order, Def first, and returns the first result other than
        ''' None. An exception claimed by an earlier handler never reaches a later one.
        ''' </summary>
        Public Shared Function HandleException(sender As Object, ex As Exception) As DialogResult
            Dim rv As DialogResult = DialogResult.None


            rv = HandleException_Def(sender, ex)
            If rv <> DialogResult.None Then Return rv

            rv = HandleException_LUT(sender, ex)
            If rv <> DialogResult.None Then Return rv

            rv = HandleException_ROI(sender, ex)
            If rv <> DialogResult.None Then Return rv

            rv = HandleException_ThermoStream(sender, ex)
            If rv <> DialogResult.None Then Return rv

            rv = HandleException_FileManager(sender, ex)
            If rv <> DialogResult.None Then Return rv

            ' If we didn't catch it, at least give a dump...
            ex = New Exception(String.Format("{0}", ex.Message), ex)
            ' The original goes along as inner exception, so its reason and location are shown.
            ShowCriticalException(ex)

            ' None is returned even after the fallback box, so callers see None exactly when no
            ' handler claimed the exception. ex cannot be Nothing here, because
            ' HandleException_Def already returns OK for it.
            Return DialogResult.None

        End Function

#End Region

        ''' <summary>
        ''' The three Show helpers share the GetExceptionMessage text and the Basics.GetTitle
        ''' caption. They differ only in icon and return the button the user pressed.
        ''' </summary>
        Friend Shared Function ShowCriticalException(ex As Exception) As MsgBoxResult
            Return MsgBox(GetExceptionMessage(ex), MsgBoxStyle.Critical, Basics.GetTitle())
        End Function

        Friend Shared Function ShowExclamationException(ex As Exception) As MsgBoxResult
            Return MsgBox(GetExceptionMessage(ex), MsgBoxStyle.Exclamation, Basics.GetTitle())
        End Function

        Friend Shared Function ShowInformationException(ex As Exception) As MsgBoxResult
            Return MsgBox(GetExceptionMessage(ex), MsgBoxStyle.Information, Basics.GetTitle())
        End Function

        Friend Shared Function GetExceptionMessage(ex As Exception) As String
            Dim innerExceptionMessage As String
            Dim StackTraceDetails As String

            ' Nothing gives an empty string rather than an error.
            If ex Is Nothing Then Return ""

            innerExceptionMessage = ""

            ' 2. Exception with source file information.
            Dim innerException As Exception = Basics.GetException(ex)
            ' The reason line is added only when Basics.GetException returns a different, non-null
            ' exception, e.g. "Load failed", a blank line, the Reason text, then ": File missing".
            If Not innerException Is ex Then
                If Not innerException Is Nothing Then
                    innerExceptionMessage = String.Concat(vbNewLine & vbNewLine, Helper.Messages.Reason, ": ", innerException.Message)
                End If
            End If

            ' 3. Stack dump information too.
            Dim exceptionToTrace As Exception
            StackTraceDetails = ""
            ' The stack frame is taken from the returned inner exception when there is one,
            ' otherwise from ex itself.
            If innerException Is Nothing Then
                exceptionToTrace = ex
            Else
                exceptionToTrace = innerException
            End If

            ' Location details are added only for index and null-reference errors. They use the
            ' first frame of that exception's own trace, including file information.
            If TypeOf exceptionToTrace Is IndexOutOfRangeException OrElse
                TypeOf exceptionToTrace Is NullReferenceException Then

                ' Show first stack frame.
                Dim stackFrame As StackFrame = (New StackTrace(exceptionToTrace, True)).GetFrame(0)
                ' GetFileName returns Nothing when no debug symbols are available, so its ToString
                ' throws. The catch then leaves the details empty instead of failing the whole
                ' message.
                Try
                    StackTraceDetails = String.Format("{0}{0} at" &
                                                    "{1} {0}{0}line: {2} {0}{0}in {3}",
                                                    vbNewLine, stackFrame.GetMethod().ToString,
                                                    stackFrame.GetFileLineNumber().ToString(),
                                                    stackFrame.GetFileName().ToString)
                Catch exx As Exception
                    StackTraceDetails = Nothing
                End Try
                stackFrame = Nothing
            End If

            ' Joins the message, the reason and the location; a Nothing part formats as empty
            ' text.
            Return String.Format("{0}{1}{2}",
                               ex.Message, innerExceptionMessage, StackTraceDetails)

        End Function

#Region "ShowMsgBox"

        ''' <summary>
        ''' Handles the message box
        ''' </summary>
        Public Shared Sub ShowMsgBox(ByVal sender As Object, ByVal e As EventArgs.ErrorEventArgs)
            ' The sender description is kept in a shared field for the next overload and is
            ' cleared once the box has been shown.
            If Not sender Is Nothing Then
                If TypeOf sender Is Form Then
                    _vSenderName = sender.Name
                End If
            End If

            ' A base class found for the sender takes precedence and is described by its
            ' ClassName; otherwise a Control is described by its Name.
            Dim bc As IBaseClass = Basics.GetBaseClass(sender)
            If bc IsNot Nothing Then
                _vSenderName = "Sender=" & bc.ClassName & "; "
            ElseIf TypeOf sender Is Control Then
                _vSenderName = "Sender=" & CType(sender, Control).Name & "; "
            End If

            ShowMsgBox(e)

            _vSenderName = Nothing
        End Sub
        Private Shared _vSenderName As String

        ''' <summary>
        ''' Handles the message box 
        ''' </summary>
        Public Shared Sub ShowMsgBox(ByVal e As EventArgs.ErrorEventArgs)

            ' The header is cleared first, so text from an earlier call is never reused.
            HelperSharedSourceBaseToString = Nothing
            ' The source header is built only while debug mode is running and the error has a
            ' source, e.g. "<Sender=MainForm; Source=Loader>" followed by two line breaks.
            If Basics.IsNotNullOrEmpty(e.SourceError) AndAlso Basics.IsDebugModeRunning Then
                HelperSharedSourceBaseToString =
                    "<" & _vSenderName & "Source=" & e.SourceError.ClassName & ">" & vbCrLf & vbCrLf

            End If

            ShowMsgBox(e.ErrorException)

        End Sub
        Private Shared HelperSharedSourceBaseToString As String

        Public Shared Sub ShowMsgBox(ByVal ex As System.Exception)
            ' Without a header, a plain critical MsgBox is used. With one, the header becomes the
            ' MessageBox caption, and it is then cleared so that a later direct call starts
            ' without it.
            If String.IsNullOrEmpty(HelperSharedSourceBaseToString) Then
                MsgBox(GetMsgBoxMessage(ex), MsgBoxStyle.Critical)
            Else
                MessageBox.Show(GetMsgBoxMessage(ex), HelperSharedSourceBaseToString, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            HelperSharedSourceBaseToString = Nothing
        End Sub

        ''' <summary>
        ''' ex must not be Nothing, since its Message is read directly. Outside debug mode the text
        ''' is the message plus the inner chain; in debug mode, labeled sections add the full
        ''' ToString.
        ''' </summary>
        Public Shared Function GetMsgBoxMessage(ByVal ex As System.Exception) As String
            Dim ret As String
            Dim innerMsg As String

            innerMsg = GetInnerExceptionMessage(ex)
            ' GetInnerExceptionMessage already starts with a line break, so this extra one leaves
            ' a blank line between the message and the first inner entry.
            If Not String.IsNullOrEmpty(innerMsg) Then innerMsg = vbNewLine & innerMsg
            ret = Nothing
            If Not Basics.IsDebugModeRunning Then
                ret = ex.Message & innerMsg
            Else
                ret = "e.Message" & vbNewLine & "=======" & vbNewLine & vbNewLine & ex.Message & innerMsg &
                    vbNewLine & vbNewLine & vbNewLine &
                    "______________________________________________" & vbNewLine & vbNewLine & vbNewLine &
                    "e.Exception.ToString" & vbNewLine & "=============" & vbNewLine & vbNewLine &
                    ex.ToString
            End If
            Return ret
        End Function

        ''' <summary>
        ''' Adds one line break, a dash and the message for each inner level. For A wrapping B
        ''' wrapping C the result is a line break, "- B message", a line break, "- C message".
        ''' Without any inner exception it returns vCollectedString, which is Nothing by default.
        ''' </summary>
        Public Shared Function GetInnerExceptionMessage(ByVal ex As System.Exception, Optional vCollectedString As String = Nothing) As String
            If ex Is Nothing OrElse ex.InnerException Is Nothing Then
                Return vCollectedString
            Else
                vCollectedString = String.Concat(vCollectedString, vbNewLine, "- ", ex.InnerException.Message)
                Return GetInnerExceptionMessage(ex.InnerException, vCollectedString)
            End If
        End Function

#End Region

    End Class

End Namespace
