' Routes exceptions to message boxes or to the console, and builds the text those boxes show.
' HandleException tries a fixed chain of handler functions. The first result other than None ends
' the chain, and an exception that no handler claims is wrapped and shown as critical. The
' ShowMsgBox overloads pass sender and source details to each other through the shared fields
' _vSenderName and HelperSharedSourceBaseToString, so each overload sets them before the inner
' call and clears them after it. The Throw overloads and ThrowMsg turn an enum code or a message
' into an exception, a critical box, or both, depending on the flag bits of ThrowExMode.
Imports DALDATOR.Framework.Core.EventArgs
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.Helper

Namespace Classes

Public Class ExceptionEx

#Region "Vars"
    ''' <summary>
    ''' When True, ThrowMsg returns only "Error " followed by the enum's numeric value instead of
    ''' the English text.
    ''' </summary>
    Private Shared _vShowErrNumberByThrowing As Boolean
    ''' <summary>
    ''' Set by ShowMsgBox(sender, e), read by ShowMsgBox(e) when it builds the caption, then reset
    ''' to Nothing.
    ''' </summary>
    Private Shared _vSenderName As String
    ''' <summary>
    ''' Built by ShowMsgBox(e) and used by ShowMsgBox(ex). A non-empty value switches the display to
    ''' MessageBox.Show with this value as caption.
    ''' </summary>
    Private Shared HelperSharedSourceBaseToString As String
#End Region


#Region "Functions"



    ''' <summary>
    ''' HandleException_Def runs first, so the broad types it claims, such as
    ''' InvalidOperationException, never reach the narrower LUT, ROI, ThermoStream or file handlers.
    ''' </summary>
    Public Shared Function HandleException(sender As Object, ex As System.Exception) As System.Windows.Forms.DialogResult

        Dim dlgResult = Windows.Forms.DialogResult.None

        'Default Handle
        dlgResult = HandleException_Def(sender, ex)
        ' DialogResult's default value is 0, which is None, so both tests reject None. Any other
        ' result, such as OK from a console-only case, stops the chain.
        If Not dlgResult = DialogResult.None AndAlso dlgResult <> Nothing Then
            Return dlgResult
        End If

        'LUT Manager
        dlgResult = HandleException_LUT(sender, ex)
        If Not dlgResult = DialogResult.None AndAlso dlgResult <> Nothing Then
            Return dlgResult
        End If

        'ROI
        dlgResult = HandleException_ROI(sender, ex)
        If Not dlgResult = DialogResult.None AndAlso dlgResult <> Nothing Then
            Return dlgResult
        End If

        'ThermoStream
        dlgResult = HandleException_ThermoStream(sender, ex)
        If Not dlgResult = DialogResult.None AndAlso dlgResult <> Nothing Then
            Return dlgResult
        End If

        'FileManager
        dlgResult = HandleException_FileManager(sender, ex)
        If Not dlgResult = DialogResult.None AndAlso dlgResult <> Nothing Then
            Return dlgResult
        End If

        'Critical no Handle
        ex = New Exception(String.Format("{0}", ex.Message), ex)
        ShowCriticalException(ex)
        ' Returns None even though a box was shown, which is the same value the handlers use for
        ' an exception they did not claim.
        Return DialogResult.None

    End Function

    ''' <summary>
    ''' The three Show*Exception functions differ only in the box icon, and all use
    ''' Basics.GetTitle() as caption. Handlers return the MsgBoxResult as a DialogResult, which
    ''' matches by numeric value (OK is 1 in both).
    ''' </summary>
    Friend Shared Function ShowCriticalException(ByVal ex As Exception) As MsgBoxResult
        Return MsgBox(GetExceptionMessage(ex), MsgBoxStyle.Critical, Basics.GetTitle())
    End Function

    Friend Shared Function ShowExclamationException(ByVal ex As Exception) As MsgBoxResult
        Return MsgBox(GetExceptionMessage(ex), MsgBoxStyle.Exclamation, Basics.GetTitle())
    End Function

    Friend Shared Function ShowInformationException(ByVal ex As Exception) As MsgBoxResult
        Return MsgBox(GetExceptionMessage(ex), MsgBoxStyle.Information, Basics.GetTitle())
    End Function

    ''' <summary>
    ''' Builds the box text in three parts: the top message; then a "Reason" line holding the
    ''' message of the exception from Basics.GetException, added only when that is a different
    ''' exception; then stack location details, added only for index-out-of-range and null-reference
    ''' errors.
    ''' </summary>
    Friend Shared Function GetExceptionMessage(ex As Exception) As String

        If ex Is Nothing Then Return ""

        Dim vInnerExceptionStr = ""

        Dim vInnerEx = Basics.GetException(ex)

        If Not vInnerEx Is ex Then
            If Not vInnerEx Is Nothing AndAlso Not vInnerEx Is ex Then vInnerExceptionStr = vbNewLine & vbNewLine & Messages.Reason & ": " & vInnerEx.Message
        End If

        Dim vInfoStr = ""

        ' Falls back to ex itself when Basics.GetException returns Nothing.
        Dim vTriggerEx As Exception = If(vInnerEx Is Nothing, ex, vInnerEx)

        If TypeOf vTriggerEx Is IndexOutOfRangeException OrElse
           TypeOf vTriggerEx Is NullReferenceException Then

            ' Passing True asks for file and line information, which needs debug symbols. Frame 0
            ' is the method where the exception was thrown.
            Dim st As StackTrace = New StackTrace(vTriggerEx, True)

            Dim sf As StackFrame = st.GetFrame(0)
            ' Without symbols GetFileName returns Nothing, and a trace with no frames gives a
            ' Nothing frame. In both cases the Catch drops the location block rather than failing
            ' the whole message.
            Try
                vInfoStr = String.Format("{0}{0} at{1} {0}{0}line: {2} {0}{0}in {3}", vbNewLine, sf.GetMethod().ToString(), sf.GetFileLineNumber().ToString(), sf.GetFileName().ToString())
            Catch ex1 As Exception
                vInfoStr = Nothing
            End Try
            sf = Nothing
        End If

        ' A Nothing vInfoStr formats as empty text. Example: "Load failed" whose inner exception
        ' says "File missing" gives "Load failed", a blank line, then the Messages.Reason label,
        ' ": " and "File missing".
        Return String.Format("{0}{1}{2}", ex.Message, vInnerExceptionStr, vInfoStr)
    End Function


#End Region

#Region "Properties"

    Public Shared Property ShowErrNumberByThrowing() As Boolean
        Get
            Return _vShowErrNumberByThrowing
        End Get
        Set(ByVal value As Boolean)
            _vShowErrNumberByThrowing = value
        End Set
    End Property

#End Region


    ''' <summary>
    ''' Always throws an ArgumentException whose text comes from ThrowMsg. DebuggerNonUserCode makes
    ''' the debugger treat these helpers as external code.
    ''' </summary>
    <Diagnostics.DebuggerNonUserCode()>
    Public Shared Sub [Throw](vEnumEx As Enums.Ex, Optional vMessage As String = Nothing)
        Dim ex = New ArgumentException(ThrowMsg(vEnumEx, vMessage))
        Throw ex
    End Sub

    ''' <summary>
    ''' Follows InnerException recursively. Returns the innermost exception, ex itself when it has
    ''' no inner exception, and Nothing for Nothing. Example: A wrapping B wrapping C returns C.
    ''' </summary>
    Public Shared Function GetException(ex As Exception) As Exception

        If ex Is Nothing Then
            Return ex
        End If

        If ex.InnerException Is Nothing Then
            Return ex
        End If

        Return GetException(ex.InnerException)

    End Function

    <Diagnostics.DebuggerNonUserCode()>
    Public Shared Sub [Throw](vMessage As String)
        [Throw](vMessage, Enums.ThrowExMode.ThrowException)
    End Sub

    <Diagnostics.DebuggerNonUserCode()>
    Public Shared Sub [Throw](vMessage As String, vThrowExMode As Enums.ThrowExMode)

        ' A null or empty message does nothing at all: no box and no exception.
        If String.IsNullOrEmpty(vMessage) Then Return

        ' ThrowExMode is tested as bit flags. With both bits set, the box is shown first and then
        ' the exception is thrown; with neither bit set, nothing happens.
        If (vThrowExMode And Enums.ThrowExMode.ShowMsgBox) <> 0 Then
            MsgBox(vMessage, MsgBoxStyle.Critical)
        End If

        If (vThrowExMode And Enums.ThrowExMode.ThrowException) <> 0 Then
            Throw New Exception(vMessage)
        End If

    End Sub

    <Diagnostics.DebuggerNonUserCode()>
    Public Shared Sub [Throw](ByRef exception As Exception)
        [Throw](exception, Enums.ThrowExMode.ThrowException)
    End Sub

    <Diagnostics.DebuggerNonUserCode()>
    Public Shared Sub [Throw](ByRef exception As Exception, vThrowExMode As Enums.ThrowExMode)

        If exception Is Nothing Then Return

        If (vThrowExMode And Enums.ThrowExMode.ShowMsgBox) <> 0 Then
            MsgBox(exception.ToString, MsgBoxStyle.Critical)
        End If

        If (vThrowExMode And Enums.ThrowExMode.ThrowException) <> 0 Then
            ' Throwing an existing exception object this way restarts its stack trace at this
            ' line.
            Throw exception
        End If

    End Sub


    ''' <summary>
    ''' With a message, the function calls itself once without it and appends ": " and the message.
    ''' Example: (Ex.ObjectDisposed, "Camera") gives "Object is Disposed: Camera", or "Error " plus
    ''' the code number followed by ": Camera" when ShowErrNumberByThrowing is True.
    ''' </summary>
    <Diagnostics.DebuggerNonUserCode()>
    Public Shared Function ThrowMsg(vEnumEx As Enums.Ex, Optional vMessage As String = Nothing) As String
        If Not String.IsNullOrEmpty(vMessage) Then Return ThrowMsg(vEnumEx) & ": " & vMessage
        If _vShowErrNumberByThrowing Then
            Return "Error " & CInt(vEnumEx)
        Else
            Dim str As String
            Select Case vEnumEx
                Case Enums.Ex.NoIDIsSet
                    str = "Please determine the type of device by setting it's value"

                Case Enums.Ex.IgnoreSaveHandle
                    str = "Please set ""vIgnoreSaveHandle = False"""

                Case Enums.Ex.[Nothing]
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

                ' Any enum value without its own case gets the generic text.
                Case Else
                    str = "Err programming"
            End Select
            If Not String.IsNullOrEmpty(vMessage) Then
                str = str & ": " & vMessage
            End If
            Return str
        End If
    End Function

    ''' <summary>
    ''' A Form sender first sets the bare form name. A non-null Basics.GetBaseClass result, or a
    ''' Control sender, then replaces it with "Sender=name; ". Because Form derives from Control, a
    ''' Form ends up with the prefixed form.
    ''' </summary>
    Public Shared Sub ShowMsgBox(ByVal sender As Object, ByVal e As ErrorEventArgs)

        If sender IsNot Nothing AndAlso TypeOf (sender) Is Windows.Forms.Form Then
            _vSenderName = sender.Name
        End If

        ' Control
        Dim mDALDATORBaseClass = Basics.GetBaseClass(sender)

        If Not mDALDATORBaseClass Is Nothing Then
            _vSenderName = "Sender=" & mDALDATORBaseClass.ClassName & "; "
        ElseIf TypeOf sender Is Windows.Forms.Control Then
            _vSenderName = "Sender=" & DirectCast(sender, Windows.Forms.Control).Name & "; "
        End If

        ShowMsgBox(e)
        ' Cleared after the call, so a later ShowMsgBox(e) without a sender does not reuse this
        ' name.
        _vSenderName = Nothing

    End Sub

    Public Shared Sub ShowMsgBox(ByVal e As ErrorEventArgs)

        ' Reset first, so a caption left over from an earlier call is never reused.
        HelperSharedSourceBaseToString = Nothing

        ' The caption is built only while Basics.IsDebugModeRunning is True and e.SourceError
        ' passes Basics.IsNotNullOrEmpty. Otherwise the plain MsgBox path is taken.
        If Basics.IsNotNullOrEmpty(e.SourceError) AndAlso Basics.IsDebugModeRunning Then
            ' Example: with sender text "Sender=MainForm; " and source class "Reader", the caption
            ' is "<Sender=MainForm; Source=Reader>" followed by two line breaks.
            HelperSharedSourceBaseToString = "<" & _vSenderName & "Source=" & e.SourceError.ClassName & ">" & vbNewLine & vbNewLine
        End If
        ShowMsgBox(e.ErrorException)

    End Sub

    ''' <summary>
    ''' Uses MsgBox without a caption when HelperSharedSourceBaseToString is empty, and
    ''' MessageBox.Show with that caption otherwise. The field is cleared either way, so each
    ''' caption serves exactly one box.
    ''' </summary>
    Public Shared Sub ShowMsgBox(ByVal ex As Exception)
        If String.IsNullOrEmpty(HelperSharedSourceBaseToString) Then
            MsgBox(ExceptionEx.GetMsgBoxMessage(ex), MsgBoxStyle.Critical)
        Else
            MessageBox.Show(ExceptionEx.GetMsgBoxMessage(ex), HelperSharedSourceBaseToString, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
        End If
        HelperSharedSourceBaseToString = Nothing

    End Sub

    ''' <summary>
    ''' Outside debug mode, returns the message plus the chain of inner messages. In debug mode,
    ''' wraps the same text in labeled sections and appends ex.ToString with the full stack trace.
    ''' ex must not be Nothing, because ex.Message is read.
    ''' </summary>
    Public Shared Function GetMsgBoxMessage(ex As Exception) As String

        Dim vInnerException = GetInnerExceptionMessage(ex)
        ' This break plus the leading break of each entry puts a blank line between the top
        ' message and the first "- " entry.
        If Not String.IsNullOrEmpty(vInnerException) Then vInnerException = vbNewLine & vInnerException

        Dim vMessage As String = Nothing

        If Not Basics.IsDebugModeRunning Then
            vMessage = ex.Message & vInnerException
        Else
            vMessage =
                       "e.Message" & vbNewLine &
                       "=======" & vbNewLine & vbNewLine &
                       ex.Message & vInnerException & vbNewLine & vbNewLine & vbNewLine &
                       "______________________________________________" & vbNewLine & vbNewLine & vbNewLine &
                       "e.Exception.ToString" & vbNewLine &
                       "=============" & vbNewLine & vbNewLine &
                       ex.ToString
        End If
        Return vMessage


    End Function


    ''' <summary>
    ''' Walks the InnerException chain, adding a line break and "- message" for each level. Returns
    ''' vCollectedString unchanged (Nothing on the first call) once there is no further inner
    ''' exception. Example: A wrapping B wrapping C yields a break, "- B", a break, "- C".
    ''' </summary>
    Public Shared Function GetInnerExceptionMessage(ex As Exception, Optional vCollectedString As String = Nothing) As String
        If ex Is Nothing OrElse ex.InnerException Is Nothing Then Return vCollectedString
        vCollectedString &= vbNewLine & "- " & ex.InnerException.Message
        Return GetInnerExceptionMessage(ex.InnerException, vCollectedString)
    End Function


    ''' <summary>
    ''' Each of the four file exception types gets the critical box. Only the exception passed in is
    ''' tested, not its inner exceptions. Anything else returns None, so HandleException moves on to
    ''' its fallback.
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
        End If

        Return Windows.Forms.DialogResult.None

    End Function

    ''' <summary>
    ''' Returns OK when the exception was consumed, either silently or after a box, and None to let
    ''' the next handler try. A Nothing exception counts as handled.
    ''' </summary>
    Friend Shared Function HandleException_Def(sender As Object, ex As Exception) As DialogResult


        If ex Is Nothing Then
            Return Windows.Forms.DialogResult.OK
        End If

        If TypeOf ex Is OutOfMemoryException Then
            ' A new exception carrying the Messages.OutOfMemory text is shown in place of the
            ' thrown one.
            ShowCriticalException(New OutOfMemoryException(Messages.OutOfMemory))
            Return Windows.Forms.DialogResult.OK
        End If

        ' Swallowed and printed on one console line only when the sender is a Control with no
        ' Parent. Any other ObjectDisposedException returns None here and continues down the
        ' chain.
        If TypeOf ex Is ObjectDisposedException Then
            If TypeOf sender Is Control Then
                If DirectCast(sender, Control).Parent Is Nothing Then
                    Console.WriteLine(ex.Message.Replace(vbNewLine, " "))
                    Return Windows.Forms.DialogResult.OK
                End If
            End If
            Return Windows.Forms.DialogResult.None
        End If

        ' An ArgumentException raised from System.Drawing is only logged to the console and counts
        ' as handled.
        If TypeOf ex Is ArgumentException AndAlso ex.Source = "System.Drawing" Then
            Console.WriteLine(ex.ToString())
            Return Windows.Forms.DialogResult.OK
        End If

        If TypeOf ex Is InvalidOperationException Then

            Console.WriteLine(ex.ToString())
            Return Windows.Forms.DialogResult.OK

        End If

        If TypeOf ex Is InvalidOperationException Then

            Console.WriteLine(ex.ToString())
            Return Windows.Forms.DialogResult.OK

        End If

        ' The abort message goes to the console and the exception is reported as handled.
        If TypeOf ex Is System.Threading.ThreadAbortException Then
            Console.WriteLine(ex.Message)
            Return Windows.Forms.DialogResult.OK
        End If

        If TypeOf ex Is ObjectDisposedException Then
            Console.WriteLine(ex.ToString())
            Return Windows.Forms.DialogResult.OK
        End If


        If TypeOf ex Is ExInvokeException Then

            ' For ExInvokeException, the innermost exception decides, and only an
            ' InvalidOperationException at the bottom is consumed. The reassignment is local, so
            ' the later handlers still receive the wrapper.
            ex = GetException(ex)

            If TypeOf ex Is InvalidOperationException Then
                Console.WriteLine(ex.ToString())
                Return Windows.Forms.DialogResult.OK
            End If
        ElseIf TypeOf ex Is ExConsoleException Then
            If Not ex Is Nothing Then
                ' ExConsoleException prints the message from Basics.GetException and is consumed
                ' without a box.
                Console.WriteLine(Basics.GetException(ex).Message)
                Return Windows.Forms.DialogResult.OK
            End If

        ElseIf TypeOf ex Is ExExclamationException Then
            If Not ex Is Nothing Then
                ' Shown with the exclamation icon; the box result ends the chain.
                Return ShowExclamationException(ex)
            End If
        Else
            If Not ex Is Nothing AndAlso ex.Source = "System.Drawing" Then

                Dim vCancel As Boolean = False
                If TypeOf ex Is InvalidOperationException Then
                    Console.WriteLine(ex.ToString())
                    Return Windows.Forms.DialogResult.OK
                End If

            ElseIf Not ex Is Nothing AndAlso ex.Source = "mscorlib" Then

                ' A DriveNotFoundException from mscorlib falls through to None and so reaches the
                ' later handlers.
                If TypeOf ex Is System.IO.DriveNotFoundException Then

                ElseIf TypeOf ex Is InvalidOperationException Then

                    Console.WriteLine(ex.ToString())
                    Return Windows.Forms.DialogResult.OK

                End If

            End If

        End If

        Return Windows.Forms.DialogResult.None

    End Function

    ''' <summary>
    ''' Claims only ExNullLutException, with a critical box.
    ''' </summary>
    Friend Shared Function HandleException_LUT(sender As Object, ex As Exception) As DialogResult

        If TypeOf ex Is ExNullLutException Then
            Return ShowCriticalException(ex)
        End If

        Return Windows.Forms.DialogResult.None

    End Function

    ''' <summary>
    ''' Claims only ExRoiNotSelected, with a critical box.
    ''' </summary>
    Friend Shared Function HandleException_ROI(sender As Object, ex As Exception) As DialogResult

        If TypeOf ex Is ExRoiNotSelected Then
            Return ShowCriticalException(ex)
        End If

        Return Windows.Forms.DialogResult.None

    End Function

    ''' <summary>
    ''' A ROI file open error gets an exclamation box and a LUT load error a critical box. A cancel
    ''' is consumed as OK without any box, so a user cancel shows nothing.
    ''' </summary>
    Friend Shared Function HandleException_ThermoStream(sender As Object, ex As Exception) As DialogResult

        If TypeOf ex Is ExThermoReaderRoiFileOpenException Then
            Return ShowExclamationException(ex)
        ElseIf TypeOf ex Is ExThermoReaderLUTLoadException Then
            Return ShowCriticalException(ex)
        ElseIf TypeOf ex Is ExThermoReaderCancelException Then
            Return DialogResult.OK
        End If

        Return Windows.Forms.DialogResult.None

    End Function


End Class


End Namespace
