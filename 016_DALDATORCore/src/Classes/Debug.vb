' Writes tagged debug lines to the console and republishes each one through the shared _EWritten
' event. WriteLine, WriteWarning and WriteError first record the severity in a thread-static field
' and then call DoWriteLine. DoWriteLine reads that field on the same thread to decide whether to
' write, whether to beep and whether to add a sender path. For errors the path comes from
' GetSenderRoot, which follows control parents or ClassParent links and joins the names from the
' top down.
Imports System.ComponentModel
Imports DALDATOR.Core.Classes
Imports DALDATOR.Core.Enums
Imports System.Reflection
Imports DALDATOR.Core.EventArgs

Imports System.Diagnostics
Imports System.Runtime.InteropServices

Namespace Classes

    <TypeConverter(GetType(ExpandableObjectConverter))> _
    <DebuggerDisplay("{ToString}")> _
    Public Class Debug


#Region "_EVENTs"

        Public Delegate Sub OnWrittenDelegate(e As DebugEventArgs)
        ''' <summary>
        ''' Raised after each line that reaches the console, with the unchanged sender; INFO lines
        ''' suppressed by Enabled raise nothing.
        ''' </summary>
        Public Shared Event _EWritten(sender As Object, e As DebugEventArgs)

#End Region

#Region "_COREDebug"

        ''' <summary>
        ''' Public field initialised from the debug-mode check; while it is False, only INFO output
        ''' is suppressed.
        ''' </summary>
        Public Shared Enabled As Boolean = Basics.IsDebugModeRunning
        ''' <summary>
        ''' Thread-static so that threads writing at the same time cannot swap severities between a
        ''' Write call and the DoWriteLine it makes.
        ''' </summary>
        <ThreadStatic> Private Shared _currentMsgType As DebugMsgType

#End Region

#Region "_DebugWrite"

        ''' <summary>
        ''' Only assemblies whose manifest module scope name starts with "DALDATOR" are written,
        ''' as an INFO line carrying the assembly full name.
        ''' </summary>
        Public Shared Sub WriteLine(sender As System.Object, vAssembly As System.Reflection.Assembly)
            Dim vSCOPENAME As String = vAssembly.ManifestModule.ScopeName

            If vSCOPENAME.StartsWith("DALDATOR") Then
                ' Goes through the String overload, so the line is INFO and disappears while
                ' Enabled is False.
                Debug.WriteLine(sender, vAssembly.FullName)
            End If
        End Sub

        Public Shared Sub WriteWarning(sender As Object, value As String)
            _currentMsgType = DebugMsgType.WARNING
            ' Warnings and errors get the long-format time appended, so the timestamp is also part
            ' of the Message that event handlers receive.
            DoWriteLine(sender, " ****** WARNING ****** ", value + " @ " + System.DateTime.Now.ToLongTimeString())
        End Sub

        Public Shared Sub WriteError(sender As Object, value As String)
            _currentMsgType = DebugMsgType.ERROR
            DoWriteLine(sender, " ****** ERROR ****** ", value + " @ " + System.DateTime.Now.ToLongTimeString())
        End Sub

        Public Shared Sub WriteLine(sender As Object, value As String)
            _currentMsgType = DebugMsgType.INFO
            DoWriteLine(sender, " ****** INFO ****** ", value)
        End Sub
#End Region

#Region "_DebugWrite CORE"

        Public Shared Property UniqueSenderType() As System.Type
            Get
                Return Debug._vUniqueSenderType
            End Get
            Set(value As System.Type)
                Debug._vUniqueSenderType = value
            End Set
        End Property
        Private Shared _vUniqueSenderType As Type

        Private Shared Sub DoWriteLine(sender As Object, vSYMBOL As String, value As String)
            ' When disabled, INFO returns here, warnings pass on unchanged, and errors pass on
            ' after a beep that sounds only in debug mode.
            If Not Debug.Enabled Then
                If _currentMsgType = DebugMsgType.INFO Then
                    Exit Sub
                Else
                    If _currentMsgType = DebugMsgType.ERROR Then
                        If Basics.IsDebugModeRunning Then
                            Console.Beep()
                        End If
                    End If
                End If
            End If


            Dim Temp_Sendrootstr As String

            Dim ignorestr = "Ignore"
            Temp_Sendrootstr = Nothing

            ' Only errors carry a sender path; for the other types the string stays Nothing, which
            ' VB concatenation treats as empty.
            If _currentMsgType = DebugMsgType.ERROR Then
                Temp_Sendrootstr = Debug.GetSenderRoot(sender, Temp_Sendrootstr)
                If String.IsNullOrEmpty(Temp_Sendrootstr) Then
                    Temp_Sendrootstr = "Unknown sender"
                End If
                ' The value starts on a new line indented by the symbol's length, so it lines up
                ' under the path; a Control txtName inside pnlMain on frmMain yields "
                ' <frmMain//pnlMain//txtName> ".
                Temp_Sendrootstr = " <" + Temp_Sendrootstr + "> " + vbCrLf + Space(vSYMBOL.Length)
            End If


            Dim valueLine As String
            ' ignorestr is always "Ignore", so the Case Else branch runs for every call that got
            ' past the gate.
            Select Case ignorestr ' Check a string value.
                Case Nothing ' Possible string value.

                Case Else
                    valueLine = vSYMBOL + Temp_Sendrootstr + value

                    Console.WriteLine(valueLine)

                    ' Handlers get the caller's text in Message and the full written line in Line.
                    RaiseEvent _EWritten(sender, New DebugEventArgs(value, valueLine, _currentMsgType))

            End Select

        End Sub

#End Region

#Region "_DebugWrite HELPER"

        ''' <summary>
        ''' This RECURSIVE function looks for parent objects having any name value for the control.<br></br>
        ''' <br><c>vsenderroot = me.name + vsenderroot</c></br>
        ''' Tries to get root Name until topmost parent (form). 0 - form
        ''' </summary>
        ''' <param name="sender">The sender.</param>
        ''' <param name="vSenderRoot">The v sender root.</param>
        ''' <returns></returns>
        Private Shared Function GetSenderRoot(sender As Object, ByRef vSenderRoot As String) As String

            ' The Do ... Loop While False block runs once, so that Exit Do can jump to the single
            ' return; outside debug mode the path is left as passed, so an empty one turns into
            ' "Unknown sender".
            Do
                If Not Basics.IsDebugModeRunning Then Exit Do
                If sender IsNot Nothing Then
                Else
                    Exit Do
                End If

                Dim vResult As String
                ' The type tests run in this order, so an object that is both a Control and an
                ' IBaseClass is named and walked as a Control.
                If TypeOf sender Is System.Windows.Forms.Control Then
                    Dim vSenderCTRL As System.Windows.Forms.Control = DirectCast(sender, System.Windows.Forms.Control)
                    vResult = vSenderCTRL.Name
                ElseIf TypeOf sender Is MethodBase Then
                    Dim senderInfo As MethodBase = DirectCast(sender, MethodBase)
                    vResult = senderInfo.Name
                ElseIf TypeOf sender Is INTERFACEs.IBaseClass Then

                    Dim vSenderCTRL = DirectCast(sender, INTERFACEs.IBaseClass)
                    vResult = vSenderCTRL.ClassName
                ElseIf TypeOf sender Is INTERFACEs.IBaseClassEx Then

                    Dim vSenderCTRL = DirectCast(sender, INTERFACEs.IBaseClassEx)
                    vResult = vSenderCTRL.BaseClass.ClassName
                Else
                    vResult = sender.ToString
                End If

                ' Unnamed levels are kept as "<null>" so the path still shows every step.
                If String.IsNullOrEmpty(vResult) Then
                    vResult = "<null>"
                End If

                If String.IsNullOrEmpty(vSenderRoot) Then
                    vSenderRoot = vResult
                Else
                    vSenderRoot = vResult + "//" + vSenderRoot
                End If

                If TypeOf sender Is System.Windows.Forms.Control Then
                    Dim vSenderCTRL As System.Windows.Forms.Control = DirectCast(sender, System.Windows.Forms.Control)
                    If vSenderCTRL.Parent IsNot Nothing Then

                        ' Each recursive call prepends the parent's name; the walk stops at the
                        ' first level without a parent, at a MethodBase, or at any other type.
                        Return GetSenderRoot(vSenderCTRL.Parent, vSenderRoot)
                    End If
                ElseIf (TypeOf sender Is MethodBase) Then

                    Exit Do
                ElseIf TypeOf sender Is INTERFACEs.IBaseClass Then

                    Dim vSenderCTRL As INTERFACEs.IBaseClass = DirectCast(sender, INTERFACEs.IBaseClass)
                    If vSenderCTRL.ClassParent IsNot Nothing Then

                        Return GetSenderRoot(vSenderCTRL.ClassParent, vSenderRoot)
                    End If
                ElseIf TypeOf sender Is INTERFACEs.IBaseClassEx Then
                    Dim vSenderCTRL As INTERFACEs.IBaseClassEx = DirectCast(sender, INTERFACEs.IBaseClassEx)
                    If vSenderCTRL.BaseClass.ClassParent IsNot Nothing Then

                        Return GetSenderRoot(vSenderCTRL.BaseClass.ClassParent, vSenderRoot)
                    End If
                Else
                    Exit Do
                End If

            Loop While False

            Return vSenderRoot
        End Function


#End Region

    End Class

End Namespace
