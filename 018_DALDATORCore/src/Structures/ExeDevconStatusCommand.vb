' Works out from devcon status output whether a USB device part is present, enabled or ignored,
' and reads its problem code. The device constructor runs the command, hands the text to the
' string constructor and copies its four fields. A missing devcon or an unsuccessful run leaves
' every field False or 0. Parsing first looks for a problem code, which alone decides the state
' when it is nonzero; otherwise keywords in the text decide it.
Namespace Structures

    <Diagnostics.DebuggerDisplay("{ToString}")>
    Partial Public Structure ExeDevconStatusCommand

#Region "Values"

        Private _presented As Boolean
        Private _enabled As Boolean
        Private _ignored As Boolean
        Private _errorCode As Integer

#End Region
        Overrides Function ToString() As String
            ' Arguments are placed by index, so Ignored prints second although it is passed last,
            ' and Enabled prints as Activated. Example: Presented=True, Ignored=False,
            ' Activated=True, ErrorCode=0.
            Return String.Format("Presented={0}, Ignored={3}, Activated={1}, ErrorCode={2}", Presented, Enabled, ErrorCode, Ignored)
        End Function


#Region "Devcon"

        Sub New(usb As INTERFACEs.IUSB)
            Me.New(usb, "")
        End Sub

        ''' <summary>
        ''' Runs devcon status for the device part and reads its output; without devcon the
        ''' status stays at its defaults (not presented).
        ''' </summary>
        Sub New(usb As INTERFACEs.IUSB, sPART As String)
            If usb Is Nothing OrElse usb.DeviceManager Is Nothing OrElse usb.DeviceManager.Devcon Is Nothing Then Exit Sub
            Dim response As ExeResponse = usb.DeviceManager.Devcon.RunCommand(usb, Enums.ExeDevconCommand.Status, sPART)
            If Not response.IsSuccess Then Exit Sub
            Dim parsed As New ExeDevconStatusCommand(response.StandardOutputReadToEnd)
            _presented = parsed._presented : _enabled = parsed._enabled : _ignored = parsed._ignored : _errorCode = parsed._errorCode
        End Sub

        Sub New(s As String)
            If String.IsNullOrEmpty(s) Then Exit Sub

            ' Upper-casing once makes every keyword test below case-insensitive.
            s = s.ToUpper
            If s.Contains("problem".ToUpper) Then

                Try
                    For Each si As String In s.Split(vbCrLf)
                        If si.Contains("problem".ToUpper) AndAlso si.Contains(":") Then
                            ' Takes the text after the first colon and drops the periods, so
                            ' PROBLEM: 22. gives 22. A failed parse moves on to later lines, and
                            ' any exception is swallowed with the code left as it was.
                            Dim sr As String = si.Split(":")(1).Replace(".", "")
                            If Integer.TryParse(Trim(sr), _errorCode) Then Exit For
                        End If
                    Next
                Catch
                End Try
            End If

            ' Code 45 yields not present, and 22 yields present but disabled. Any other nonzero
            ' code counts as present and enabled, and Ignored stays False in all three cases.
            If _errorCode = 45 Then
                _presented = False : _enabled = False
            ElseIf _errorCode = 22 Then

                _presented = True : _enabled = False
                'devcon status =|> Reports that the device is disabled in the c running state.
            ElseIf _errorCode <> 0 Then

                _presented = True : _enabled = True
                'devcon status =|> Reports that an unknown error has occurred in the device or driver for the device.


            Else


                ' Only in this no-code branch does STOPPED mark the device as ignored, independent
                ' of the checks below.
                _ignored = s.Contains("stopped".ToUpper)


                ' Order matters: IS RUNNING is tested before DISABLED, so running text wins.
                ' DISABLED alone gives present but not enabled.
                _enabled = s.Contains("is running".ToUpper)
                If _enabled Then _presented = True : Exit Sub

                If s.Contains("disabled".ToUpper) Then
                    _presented = True : Exit Sub
                End If

                If s.Contains("NO MATCHING DEVICES FOUND".ToUpper) Then
                    _presented = False : Exit Sub
                End If

                If s.Contains("not present".ToUpper) Then
                    _presented = False : Exit Sub
                End If

                ' Any other text, like the two cases above, ends as not present.
                _presented = False
            End If
        End Sub


        ReadOnly Property Presented As Boolean
            Get
                Return _presented
            End Get
        End Property


        ReadOnly Property Enabled As Boolean
            Get
                Return _enabled
            End Get
        End Property

        ReadOnly Property Ignored As Boolean
            Get
                Return _ignored
            End Get
        End Property

        ReadOnly Property ErrorCode As Integer
            Get
                Return _errorCode
            End Get
        End Property

#End Region


    End Structure

End Namespace
