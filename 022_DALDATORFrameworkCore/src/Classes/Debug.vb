' Static console logger with info, warning and error levels. Each public writer records a
' per-thread message type and then calls DoWriteLine. DoWriteLine filters by Enabled, formats the
' text, writes it to the console and raises _EWritten. For errors, GetSenderRoot names the sender
' by walking up its parent chain. The result is put in front of the message.
Imports System.Windows.Forms
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.Enums

Namespace Classes

    <System.ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter)), System.Diagnostics.DebuggerDisplay("{ToString}")> Public Class Debug

        Public Shared Enabled As Boolean = IsDebugModeRunning
        Public Shared Enabled_BaseClass_DisplayBaseTYPE As Boolean = False
        ''' <summary>
        ''' "And False" makes this False whatever IsDebugModeRunning is. The same holds for TopMost.
        ''' </summary>
        Public Shared DebugIdle As Boolean = IsDebugModeRunning And False
        Public Shared TopMost As Boolean = IsDebugModeRunning And False

        Public Shared Enabled_BaseClass As Boolean
        Public Shared Enabled_BaseSettings As Boolean = True
        Public Shared Enabled_BaseUI As Boolean
        Public Shared Enabled_BaseUI_GuiUpdateTimer As Boolean
        Public Shared Enabled_DigitalDisplay As Boolean
        Public Shared Enabled_TestApp As Boolean = True
        Public Shared Enabled_Threading As Boolean

        ''' <summary>
        ''' ThreadStatic keeps the type set by one thread's writer from being read by another
        ''' thread's DoWriteLine between the set and the use.
        ''' </summary>
        <ThreadStatic> Private Shared _currentMsgType As DebugMsgType
        Private Shared _vUniqueSenderType As Type

#Region " Delegate "
        Public Delegate Sub OnWrittenDelegate(ByVal e As EventArgs.DebugEventArgs)
#End Region

#Region " Event "
        Public Shared Event _EWritten(ByVal sender As Object, ByVal e As EventArgs.DebugEventArgs)
#End Region

#Region " Methodes "

        ''' <summary>
        ''' vAssembly must not be Nothing. Its scope name is read without a check.
        ''' </summary>
        Public Shared Sub WriteLine(ByVal sender As Object, ByVal vAssembly As System.Reflection.Assembly)
            Dim vAssemblyName As String = vAssembly.ManifestModule.ScopeName
            ' Only assemblies whose manifest module scope name starts with "DALDATOR" are logged,
            ' by full name.
            If vAssemblyName.StartsWith("DALDATOR") Then
                WriteLine(sender, vAssembly.FullName)
            End If
        End Sub

        Public Shared Sub WriteWarning(ByVal sender As Object, ByVal value As String)
            _currentMsgType = DebugMsgType.WARNING
            ' Warnings and errors end with " @ " and the local long time. Info messages carry no
            ' time.
            DoWriteLine(sender, " ****** WARNING ****** ", value & " @ " & Now.ToLongTimeString)
        End Sub

        Public Shared Sub WriteError(ByVal sender As Object, ByVal value As String)
            _currentMsgType = DebugMsgType.ERROR
            DoWriteLine(sender, " ****** ERROR ****** ", value & " @ " & Now.ToLongTimeString)
        End Sub

        Public Shared Sub WriteLine(ByVal sender As Object, ByVal value As String)
            _currentMsgType = DebugMsgType.INFO
            DoWriteLine(sender, " ****** INFO ****** ", value)
        End Sub

        Public Shared Property UniqueSenderType() As Type
            Get
                Return _vUniqueSenderType
            End Get
            Set(ByVal value As Type)
                _vUniqueSenderType = value

            End Set
        End Property

        Private Shared Sub DoWriteLine(ByVal sender As Object, ByVal vSYMBOL As String, ByVal value As String)
            ' When logging is disabled, only INFO messages are dropped. Warnings and errors still
            ' print, and errors also beep when debug mode is running.
            If Enabled = False Then
                If _currentMsgType = DebugMsgType.INFO Then Return
                If _currentMsgType = DebugMsgType.ERROR Then
                    If IsDebugModeRunning = True Then
                        Console.Beep()
                    End If
                End If
            End If
            ' Always "Ignore", so the Case Else branch below runs for every message that gets this
            ' far.
            Dim vSenderTypeName As String = "Ignore"

            Dim vSenderRoot As String = Nothing
            If _currentMsgType = DebugMsgType.ERROR Then
                vSenderRoot = GetSenderRoot(sender, vSenderRoot)
                If String.IsNullOrEmpty(vSenderRoot) = True Then
                    vSenderRoot = "Unknown sender"
                End If
                ' Puts the sender path on its own line, then indents by the symbol's length. The "
                ' ****** ERROR ****** " symbol has 21 characters, so the message starts under its
                ' first column plus 21.
                vSenderRoot = " <" & vSenderRoot & "> " & vbNewLine & Space(vSYMBOL.Length)
            End If

            Select Case vSenderTypeName
                Case Nothing
                Case Else
                    Dim AllInfo As String = vSYMBOL & vSenderRoot & value

                    Console.WriteLine(AllInfo)
                    ' Handlers get the raw value and the full formatted text. They run
                    ' synchronously on the logging thread.
                    RaiseEvent _EWritten(sender, New EventArgs.DebugEventArgs(value, AllInfo, _currentMsgType))
            End Select

        End Sub

        ''' <summary>
        ''' Builds a path from the innermost sender outward by putting each name in front with "//"
        ''' and recursing to the parent. For example, control "btnOk" in "pnl" in form "frm" yields
        ''' "btnOk", then "pnl//btnOk", then "frm//pnl//btnOk". Outside debug mode, or for a Nothing
        ''' sender, the incoming path comes back unchanged.
        ''' </summary>
        Private Shared Function GetSenderRoot(ByVal sender As Object, ByRef vSenderRoot As String) As String
            If IsDebugModeRunning = False Then
                Return vSenderRoot
            End If


            If sender Is Nothing = True Then
                Return vSenderRoot
            End If

            Dim vS As String

            ' The checks run in order, so an object that is both a Control and an IBaseClass is
            ' named and walked as a Control.
            If TypeOf sender Is System.Windows.Forms.Control Then
                vS = DirectCast(sender, Control).Name
            Else
                If TypeOf sender Is System.Reflection.MethodBase Then
                    vS = DirectCast(sender, System.Reflection.MethodBase).Name
                Else
                    If TypeOf sender Is IBaseClass Then
                        vS = DirectCast(sender, IBaseClass).ClassName
                    Else
                        If TypeOf sender Is IBaseClassEx Then
                            vS = DirectCast(sender, IBaseClassEx).BaseClass.ClassName
                        Else
                            vS = sender.ToString
                        End If
                    End If
                End If
            End If

            ' An empty name still takes a place in the path as "<null>".
            If String.IsNullOrEmpty(vS) Then
                vS = "<null>"
            End If

            If String.IsNullOrEmpty(vSenderRoot) Then
                vSenderRoot = vS
            Else
                vSenderRoot = vS & "//" & vSenderRoot
            End If

            If TypeOf sender Is System.Windows.Forms.Control Then
                If DirectCast(sender, Control).Parent Is Nothing = False Then
                    Return GetSenderRoot(DirectCast(sender, Control).Parent, vSenderRoot)
                End If
            Else
                ' A MethodBase sender ends the walk, since no parent is followed for it.
                If TypeOf sender Is System.Reflection.MethodBase Then

                Else
                    If TypeOf sender Is IBaseClass Then
                        If DirectCast(sender, IBaseClass).ClassParent Is Nothing = False Then
                            Return GetSenderRoot(DirectCast(sender, IBaseClass).ClassParent, vSenderRoot)
                        End If
                    Else
                        If TypeOf sender Is IBaseClassEx Then
                            If DirectCast(sender, IBaseClassEx).BaseClass.ClassParent Is Nothing = False Then
                                Return GetSenderRoot(DirectCast(sender, IBaseClassEx).BaseClass.ClassParent, vSenderRoot)
                            End If
                        Else
                        End If
                    End If
                End If
            End If

            Return vSenderRoot

        End Function
#End Region

    End Class


End Namespace
