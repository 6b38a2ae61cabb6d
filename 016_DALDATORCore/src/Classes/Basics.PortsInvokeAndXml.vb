' Shared helpers on Basics that format a remaining-time estimate, pass registry and string calls
' through to RegistryEx and StringEx, probe serial ports, and convert baud-rate, address and
' port-name enums to and from their text. A second group tests whether a WinForms sender needs
' Invoke and queues delegate calls until a control's handle exists. The 4-argument Invokable
' stores (sender, e, delegate, sync) in the shared ListOfEvents and hooks HandleCreated and
' Disposed once per control Name. HandleCreated then replays and removes that Name's entries, and
' Disposed unhooks both handlers. Option Strict Off is needed because that path reads Parent,
' Name, Invoke and BeginInvoke late-bound on Object.
Option Strict Off
Option Explicit On

Imports System.Collections.Generic
Imports System.Diagnostics
Imports System.IO
Imports System.IO.Ports
Imports System.Management
Imports DALDATOR.Core.Classes.WindowsNT
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.EventArgs
Imports System.Windows.Forms
Imports System.Xml
Imports System.Xml.Serialization

Namespace Classes

    Partial Public Class Basics
        Inherits DALDATOR.Core.Classes.Pyrometry.Basics

        ''' <summary>
        ''' Remaining bytes divided by the rate gives seconds, and multiplying by 10^7 gives
        ''' TimeSpan ticks of 100 ns. For example, total 10000, received 4000 and rate 1000 give 6
        ''' s, which is 60,000,000 ticks and formats as "6 sec". A zero rate skips the division and
        ''' yields an empty span, so "0ms".
        ''' </summary>
        Public Shared Function EstimatedTimeToString(totalBytesToReceive As Long, bytesReceived As Long, rate As Integer) As String
            Dim span As TimeSpan
            If rate <> 0 Then
                span = New TimeSpan(CLng((totalBytesToReceive - bytesReceived) / rate * 10000000.0))
                Return EstimatedTimeToString(span)
            Else
                Return EstimatedTimeToString(New TimeSpan)
            End If
        End Function

        ''' <summary>
        ''' Each branch shows the two largest units, taken from the span's components. Spans under one
        ''' second, and negative spans, give "0ms".
        ''' </summary>
        Public Shared Function EstimatedTimeToString(span As TimeSpan) As String
            ' For example, 1 day 5 h 30 min gives "1 day 5 hrs", and 90 s has TotalMinutes 1.5, so
            ' it gives "1 min 30 sec".
            If span.TotalDays >= 1 Then
                Return String.Format("{0} day {1} hrs", span.Days.ToString("0"), span.Hours.ToString("0"))
            ElseIf span.TotalHours >= 1 Then
                Return String.Format("{0} hrs {1} min", span.Hours.ToString("0"), span.Minutes.ToString("0"))
            ElseIf span.TotalMinutes >= 1 Then
                Return String.Format("{0} min {1} sec", span.Minutes.ToString("0"), span.Seconds.ToString("0"))
            ElseIf span.TotalSeconds >= 1 Then
                Return String.Format("{0} sec", span.Seconds.ToString("0"))
            End If
            Return "0ms"
        End Function

        ''' <summary>
        ''' This method and the registry members below pass their arguments unchanged to RegistryEx
        ''' and add no checks of their own.
        ''' </summary>
        Public Shared Sub CreateFileROOT(ByVal vFileExtention As String, ByVal vDescription As String, ByVal vStartAppPath As String, ByVal vFileIconPath As String)
            RegistryEx.CreateFileROOT(vFileExtention, vDescription, vStartAppPath, vFileIconPath)
        End Sub

        Public Shared Sub CreateFileRootDescription(ByVal vFileExtention As String, ByVal vDescription As String)
            RegistryEx.CreateFileRootDescription(vFileExtention, vDescription)
        End Sub

        Public Shared Sub CreateFileRootStartApp(ByVal vFileExtention As String, ByVal vDescription As String, ByVal vStartAppPath As String)
            RegistryEx.CreateFileRootStartApp(vFileExtention, vDescription, vStartAppPath)
        End Sub

        Public Shared Sub CreateFileRootIcon(ByVal vFileExtention As String, ByVal vDescription As String, ByVal vFileIconPath As String)
            RegistryEx.CreateFileRootIcon(vFileExtention, vDescription, vFileIconPath)
        End Sub

        Public Shared Sub DeleteFileROOT(ByVal vFileExtention As String, ByVal vDescription As String, ByVal vStartAppPath As String, ByVal vFileIconPath As String)
            RegistryEx.DeleteFileROOT(vFileExtention, vDescription, vStartAppPath, vFileIconPath)
        End Sub

        Public Shared Sub DeleteFileRootDescription(ByVal vFileExtention As String, ByVal vDescription As String)
            RegistryEx.DeleteFileRootDescription(vFileExtention, vDescription)
        End Sub

        Public Shared Sub DeleteFileRootStartApp(ByVal vDescription As String)
            Call RegistryEx.DeleteFileRootStartApp(vDescription)
        End Sub

        Public Shared Sub DeleteFileRootIcon(ByVal vDescription As String)
            RegistryEx.DeleteFileRootIcon(vDescription)
        End Sub

        Public Shared Sub RefreshScreen()
            RegistryEx.RefreshScreen()
        End Sub


        '==========================================================
        '================  StringEx ===============================
        Public Shared Function GetCommaString() As Char
            ' This member and the string members below return StringEx's result unchanged.
            Return StringEx.GetCommaString
        End Function

        ''' <summary>
        ''' The Obsolete attribute makes the compiler warn callers and points them to
        ''' StringEx.InsertZeroToString.
        ''' </summary>
        <Obsolete("veraltet, verwende stattdessen StringEx.InsertZeroToString()")> _
        Public Shared Function FormatString(vString As String, vZeroCount As Integer) As String
            Return StringEx.FormatString(vString, vZeroCount)
        End Function

        Public Shared Function InsertZeroToString(ByVal inputString As String, ByVal vReturnLength As Integer) As String
            Return StringEx.InsertZeroToString(inputString, vReturnLength)
        End Function

        Public Shared Function AddSpaceToString(ByVal inputString As String, ByVal vReturnLength As Integer) As String
            Return StringEx.AddSpaceToString(inputString, vReturnLength)
        End Function

        Public Shared Function ccComma(inputString As String) As String
            Return StringEx.ccComma(inputString)
        End Function
        '==========================================================

        Public Shared Function GetNextAvailableCOMPORT() As String
            ' Tries each name from My.Computer.Ports.SerialPortNames by opening and closing it,
            ' and returns the first one that opens. Each failed open is swallowed. If no port
            ' opens, the SerialPort default name is returned, and "COM1" stays only if creating
            ' the SerialPort itself throws. The port is closed again before returning.
            Dim vCurrentCOMPort As String
            vCurrentCOMPort = "COM1"
            Try
                Using serial = New SerialPort()
                    vCurrentCOMPort = serial.PortName
                    For Each vPortName As String In My.Computer.Ports.SerialPortNames
                        Try
                            serial.PortName = vPortName
                            serial.Open()
                            serial.Close()
                            vCurrentCOMPort = serial.PortName
                            Exit For
                        Catch ex As Exception
                        End Try
                    Next
                End Using
            Catch ex As Exception

            End Try
            Return vCurrentCOMPort
        End Function

        ''' <summary>
        ''' The member name is lowercased, "bd" is removed and the rest is parsed, so Bd9600 becomes
        ''' "9600" and then 9600. BdNONE, and any name whose remainder is not numeric (CInt throws),
        ''' return BdNONE's underlying value.
        ''' </summary>
        Public Shared Function GetBaudrateFromEnum(vBaudrate As Enums.Baudrate) As Integer
            Try
                If vBaudrate = DALDATOR.Core.Enums.Baudrate.BdNONE Then
                    Return CInt(DALDATOR.Core.Enums.Baudrate.BdNONE)
                End If
                Return CInt(CType(vBaudrate, System.Enum).ToString.ToLower.Replace("bd", Nothing))
            Catch ex As Exception
                Return CInt(DALDATOR.Core.Enums.Baudrate.BdNONE)
            End Try
        End Function

        ''' <summary>
        ''' The member name is lowercased and "add" is removed, so a member Add5 gives "5". AddNONE
        ''' and any failure give "-1".
        ''' </summary>
        Public Shared Function GetAddressFromEnum(vAddress As Enums.Address) As String
            Try
                If vAddress = DALDATOR.Core.Enums.Address.AddNONE Then
                    Return (-1.ToString)
                Else
                    Return CType(vAddress, System.Enum).ToString.ToLower.Replace("add", Nothing)
                End If
            Catch ex As Exception
                Return (-1.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Returns the member name unchanged, and NONE gives "-1", the same marker GetPortNameEnum
        ''' maps back to NONE.
        ''' </summary>
        Public Shared Function GetPortNameFromEnum(vPortName As DALDATOR.Core.Enums.PortName) As String
            Try
                If vPortName = DALDATOR.Core.Enums.PortName.NONE Then
                    Return (-1.ToString)
                Else
                    Return CType(vPortName, System.Enum).ToString
                End If
            Catch ex As Exception
                Return (-1.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Reverse lookup that scans every member and returns the first whose GetBaudrateFromEnum
        ''' value equals the input, for example 9600 gives Bd9600. No match gives BdNONE.
        ''' </summary>
        Public Shared Function GetBaudrateEnum(vBaudrate As Integer) As DALDATOR.Core.Enums.Baudrate
            For Each value As DALDATOR.Core.Enums.Baudrate In [Enum].GetValues(GetType(DALDATOR.Core.Enums.Baudrate))
                If GetBaudrateFromEnum(value) = vBaudrate Then
                    Return value
                End If
            Next
            Return Enums.Baudrate.BdNONE
        End Function

        ''' <summary>
        ''' Compares the input with each member's GetAddressFromEnum text, so "-1" matches AddNONE.
        ''' Unknown text also gives AddNONE.
        ''' </summary>
        Public Shared Function GetAddressEnum(vAddress As String) As DALDATOR.Core.Enums.Address
            For Each value As DALDATOR.Core.Enums.Address In [Enum].GetValues(GetType(DALDATOR.Core.Enums.Address))
                If GetAddressFromEnum(value) = vAddress Then
                    Return value
                End If
            Next
            Return Enums.Address.AddNONE
        End Function

        ''' <summary>
        ''' Same scan over PortName. Input that matches no member name gives NONE.
        ''' </summary>
        Public Shared Function GetPortNameEnum(vPortName As String) As DALDATOR.Core.Enums.PortName
            For Each value As DALDATOR.Core.Enums.PortName In [Enum].GetValues(GetType(DALDATOR.Core.Enums.PortName))
                If GetPortNameFromEnum(value) = vPortName Then
                    Return value
                End If
            Next
            Return Enums.PortName.NONE
        End Function

        ''' <summary>
        ''' Counts the zeros directly after the first "." and stops at the first other character,
        ''' then returns 10 to that power. "0.000" gives 1000, "#.0#" gives 10, and a format without
        ''' "." gives 1.
        ''' </summary>
        Public Shared Function GetFactorFromFormat(vFormat As String) As Integer
            Dim vCount As Integer = 0
            Dim vIndex As Integer
            vIndex = vFormat.IndexOf(".")
            If vIndex > -1 Then
                ' The loop starts on the dot itself, which the first branch passes over without
                ' counting.
                For i As Integer = vIndex To vFormat.Length - 1
                    If vFormat(i) = "." Then
                        vCount = vCount
                    ElseIf vFormat(i) = "0" Then
                        vCount += 1
                    Else
                        Exit For
                    End If
                Next
            End If
            Return CInt(10 ^ vCount)
        End Function

        Public Shared Function GetWaitTime(ByVal vBaudrate As Integer) As Integer
            ' The integer is cast straight to the enum's underlying value, not looked up through
            ' GetBaudrateEnum. A value that matches no member falls to Case Else and returns 0.
            Return GetWaitTime(CType(vBaudrate, DALDATOR.Core.Enums.Baudrate))
        End Function

        Public Shared Function GetWaitTime(ByVal vBaudrate As DALDATOR.Core.Enums.Baudrate) As Integer

            Dim vWaitTime As Integer
            ' Higher listed rates get smaller values. Bd115200 and above all share 5, BdNONE gets
            ' 7, and any value not listed gets 0.
            Select Case vBaudrate
                Case Enums.Baudrate.Bd1200
                    vWaitTime = 708
                Case Enums.Baudrate.Bd2400
                    vWaitTime = 425
                Case Enums.Baudrate.Bd4800
                    vWaitTime = 255
                Case Enums.Baudrate.Bd9600
                    vWaitTime = 153
                Case Enums.Baudrate.Bd19200
                    vWaitTime = 92
                Case Enums.Baudrate.Bd38400
                    vWaitTime = 55
                Case Enums.Baudrate.Bd57600
                    vWaitTime = 33
                Case Enums.Baudrate.BdNONE
                    vWaitTime = 7
                Case Enums.Baudrate.Bd115200
                    vWaitTime = 5
                Case Enums.Baudrate.Bd230400
                    vWaitTime = 5
                Case Enums.Baudrate.Bd460800
                    vWaitTime = 5
                Case Enums.Baudrate.Bd921600
                    vWaitTime = 5
                Case Enums.Baudrate.Bd1000000
                    vWaitTime = 5
                Case Enums.Baudrate.Bd1500000
                    vWaitTime = 5
                Case Enums.Baudrate.Bd2250000
                    vWaitTime = 5
                Case Enums.Baudrate.Bd4500000
                    vWaitTime = 5
                Case Else
                    vWaitTime = 0
            End Select
            Return vWaitTime
        End Function

        Public Shared Function Invokable(sender As [Object]) As Boolean
            If sender Is Nothing Then
                Return False
            End If
            ' Form is tested before Control because a Form is also a Control, and the Control
            ' branch would judge it by its Parent, which a top-level form lacks.
            Dim frm As Form = TryCast(sender, Form)
            If frm IsNot Nothing Then
                Return (Not frm.IsDisposed AndAlso frm.InvokeRequired)
            End If
            Dim ctrl As Control = TryCast(sender, Control)
            ' A plain control is judged by its Parent, so a control without a parent returns False
            ' even if its own handle needs Invoke.
            If ctrl IsNot Nothing Then
                Return (Not ctrl.IsDisposed AndAlso ctrl.Parent IsNot Nothing AndAlso Not ctrl.Parent.IsDisposed AndAlso ctrl.Parent.InvokeRequired)
            End If
            Dim MItem As ToolStripMenuItem = TryCast(sender, ToolStripMenuItem)
            ' ToolStripMenuItem is not a Control, so this branch is reached and judges the item by
            ' the parent of its owning ToolStrip. Any other type returns False.
            If MItem IsNot Nothing Then
                Return (Not MItem.IsDisposed AndAlso MItem.Owner IsNot Nothing AndAlso MItem.Owner.Parent IsNot Nothing AndAlso Not MItem.Owner.Parent.IsDisposed AndAlso MItem.Owner.Parent.InvokeRequired)
            End If
            Return False
        End Function


        ''' <summary>
        ''' Asks the object itself (Control) or the menu item's owning ToolStrip for InvokeRequired,
        ''' with no IsDisposed checks. A menu item without an Owner throws ExNullParamException
        ''' instead of returning False as Invokable does.
        ''' </summary>
        Public Shared Function InvokableBase(sender As [Object]) As Boolean
            If sender Is Nothing Then
                Return False
            End If

            If TypeOf sender Is Control Then
                Return DirectCast(sender, Control).InvokeRequired
            ElseIf TypeOf sender Is ToolStripMenuItem Then
                Dim mnu As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)
                Dim sp As ToolStrip = mnu.Owner
                If sp Is Nothing Then
                    Throw New ExNullParamException(String.Format("{0} Owner", mnu.Name))
                End If
                If TypeOf sp Is ContextMenuStrip Then
                    Return DirectCast(sp, ContextMenuStrip).InvokeRequired
                ElseIf TypeOf sp Is ToolStripDropDownMenu Then
                    Return DirectCast(sp, ToolStripDropDownMenu).InvokeRequired
                Else
                    Return sp.InvokeRequired
                End If
            End If
            Return False
        End Function

        ''' <summary>
        ''' The sender must be a Control, because AddHandle casts it with DirectCast. While it has
        ''' no Parent, the call is queued for replay on HandleCreated and False is returned, so the
        ''' caller must not invoke it now. Once a Parent exists, the result is the same as
        ''' Invokable(sender).
        ''' </summary>
        Public Shared Function Invokable(sender As [Object], e As [Object], [Delegate] As [Delegate], sync As Boolean) As Boolean
            If ListOfEvents Is Nothing Then ListOfEvents = New List(Of DALDATOREventDelegateArgs)

            If sender.Parent Is Nothing Then
                ' AddHandle runs before the entry is added, because it skips hooking when an entry
                ' with the same Name already exists. The first entry for a Name therefore attaches
                ' the handlers, and later entries do not attach them again.
                AddHandle(sender)
                ListOfEvents.Add(New DALDATOREventDelegateArgs(sender, e, [Delegate], sync))
                Return False
            Else
                Return Invokable(sender)
            End If

        End Function

        Private Shared Sub InvokeEvents(sender As Object)
            ' Replay needs a live parent with a created handle. If that is missing, the queued
            ' entries stay in ListOfEvents for a later HandleCreated.
            If sender.Parent Is Nothing Then
                Exit Sub
            End If
            If sender.Parent.IsDisposed Then
                Exit Sub
            End If
            If sender.Parent.IsHandleCreated = False Then
                Exit Sub
            End If
Retry:
            ' Entries are matched by sender Name. The sync flag selects Invoke, which waits, or
            ' BeginInvoke, which returns at once. Each replayed entry is disposed and removed, and
            ' the scan restarts at Retry because removing from the list ends the For Each
            ' enumeration.
            For Each value As DALDATOREventDelegateArgs In ListOfEvents
                If value.sender.Name = sender.Name Then
                    If value.sync Then
                        sender.Invoke(value.Delegate, value.e)
                    Else
                        sender.BeginInvoke(value.Delegate, value.e)
                    End If
                    value.Dispose()
                    ListOfEvents.Remove(value)
                    GoTo Retry
                End If
            Next
        End Sub

        Private Shared Sub sender_HandleCreated(sender As Object, e As System.EventArgs)
            InvokeEvents(sender)
        End Sub

        Private Shared Sub sender_Disposed(sender As Object, e As System.EventArgs)
            ' Only the event handlers are removed here, and queued entries for this sender stay in
            ' ListOfEvents.
            RemoveHandle(sender)
        End Sub

        Private Shared Sub AddHandle(sender As Object)
            For Each value As DALDATOREventDelegateArgs In ListOfEvents
                If value.sender.Name = sender.Name Then
                    Exit Sub
                End If
            Next

            AddHandler DirectCast(sender, Control).HandleCreated, AddressOf sender_HandleCreated
            AddHandler DirectCast(sender, System.Windows.Forms.Control).Disposed, AddressOf sender_Disposed
            ' The debug text uses the control's Name when GetControl returns one, and otherwise
            ' the literal "sender". Replace swaps every "sender", including the one inside the
            ' handler name.
            Dim Ctrl As Control = GetControl(sender)
            Dim senderName = "sender"
            If Ctrl IsNot Nothing Then senderName = Ctrl.Name
            Debug.WriteLine(sender, "AddHandler sender.HandleCreated, AddressOf DALDATOR.Core.Classes.Basics.sender_HandleCreated".Replace("sender", senderName))
            Debug.WriteLine(sender, "AddHandler sender.Disposed, AddressOf DALDATOR.Core.Classes.Basics.sender_Disposed".Replace("sender", senderName))
        End Sub

        Private Shared Sub RemoveHandle(sender As Object)
            ' Mirrors AddHandle so a disposed control no longer calls back into these shared
            ' handlers.
            RemoveHandler DirectCast(sender, Control).HandleCreated, AddressOf sender_HandleCreated
            RemoveHandler DirectCast(sender, Control).Disposed, AddressOf sender_Disposed
            Dim Ctrl As Control = GetControl(sender)
            Dim senderName = "sender"
            If Ctrl IsNot Nothing Then senderName = Ctrl.Name
            Debug.WriteLine(sender, "RemoveHandler sender.HandleCreated, AddressOf DALDATOR.Core.Classes.Basics.sender_HandleCreated".Replace("sender", senderName))
            Debug.WriteLine(sender, "RemoveHandler sender.Disposed, AddressOf DALDATOR.Core.Classes.Basics.sender_Disposed".Replace("sender", senderName))
        End Sub


        ''' <summary>
        ''' Serializes the runtime type of vObj as indented UTF-8 after CheckFile checks write
        ''' access. A Nothing vObj fails at GetType and is caught like any other error. The writer
        ''' is closed in a separate Try, and the first failure (from writing, or otherwise from
        ''' closing) is handed to ExceptionEx.Throw.
        ''' </summary>
        Public Shared Sub XmlSerialize(vXmlPath As String, vObj As [Object])
            Dim myx As XmlTextWriter = Nothing
            Dim vThrowEx As Exception = Nothing
            Try
                CheckFile(vXmlPath, FileAccess.Write)
                myx = New XmlTextWriter(vXmlPath, New System.Text.UTF8Encoding())
                myx.Formatting = Formatting.Indented
                Dim ser As New XmlSerializer(vObj.[GetType]())
                ser.Serialize(myx, vObj)
            Catch ex As Exception
                vThrowEx = ex
            End Try
            Try
                If Not myx Is Nothing Then
                    myx.Close()
                End If
            Catch vEx As Exception
                ' A close error is kept only when serializing succeeded, so the original failure
                ' is never masked.
                If vThrowEx Is Nothing Then vThrowEx = vEx
            End Try
            ExceptionEx.Throw(vThrowEx)
        End Sub

        ''' <summary>
        ''' Same capture, close and rethrow pattern as XmlSerialize, but for reading. The caller
        ''' casts the returned object to vType. If opening the FileStream throws, myx stays Nothing
        ''' and the close step is skipped.
        ''' </summary>
        Public Shared Function XmlDeserialize(vXmlPath As String, vType As Type) As Object
            Dim vobj As [Object] = Nothing
            Dim myx As XmlTextReader = Nothing
            Dim vThrowEx As Exception = Nothing
            Try
                CheckFile(vXmlPath, FileAccess.Read)
                Dim ser As New XmlSerializer(vType)
                Dim fs As FileStream = New FileStream(vXmlPath, FileMode.Open, FileAccess.Read)
                myx = New XmlTextReader(fs)
                ' With no resolver, external DTDs and entities referenced by the file are not
                ' fetched while reading.
                myx.XmlResolver = Nothing
                vobj = ser.Deserialize(myx)
            Catch ex As Exception
                vThrowEx = ex
            End Try
            Try
                If Not myx Is Nothing Then
                    myx.Close()
                End If
            Catch vEx As Exception
                If vThrowEx Is Nothing Then vThrowEx = vEx
            End Try
            ExceptionEx.Throw(vThrowEx)
            Return vobj
        End Function

    End Class

End Namespace
