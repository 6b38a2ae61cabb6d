' Shared helpers for the Basics class: checking device answers, detecting run mode, mapping enum
' values to display text, exceptions, files, forms, controls, operating system detection and
' process instances. Most members forward their arguments unchanged to FileEx, DirectoryEx,
' ExceptionEx, FormEx, MathEx, KeyboardEx or ObjectEx and return the result. The code that does
' its own work is answer checking, enum text mapping, font fitting, form settings, control setup
' and system detection. SaveToSettings and LoadFormSettings share one key scheme built from the
' form's Name, so a form saved by one is restored by the other. Each text-to-enum lookup renders
' every enum value with its matching forward function and compares, so the two functions must stay
' in step. Every member is Shared except GetDirSize.
Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.InteropServices
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.INTERFACEs

Imports DALDATOR.Core.Structures

Namespace Classes
Partial Public Class Basics
    Inherits Pyrometry.Basics

#Region "Command"

    ''' <summary>
    ''' Classifies a reply as Ok or Err by ORing three own tests with CheckReadAnswer. The
    ''' starts-with tests lower-case both sides, so "OK" and "ok" count alike. Any non-empty reply
    ''' that does not begin with the RESPONSE.no text also passes, so "ok", "OK\r" and "value 12"
    ''' all give Ok.
    ''' </summary>
    Public Shared Function CheckWriteAnswer(vAnswer As String) As CHECKRESULT
        Dim iOkResponse As RESPONSE = RESPONSE.ok
        Dim iNoResponse As RESPONSE = RESPONSE.no

        Dim iOk = If((Not String.IsNullOrEmpty(vAnswer) AndAlso vAnswer.ToLower.StartsWith(iOkResponse.ToString.ToLower)) = True, True, False) '"ok"
        ' True for a non-empty reply that does not start with the RESPONSE.no text, so a bare "no"
        ' makes this False.
        Dim iNo = If((Not String.IsNullOrEmpty(vAnswer) AndAlso Not vAnswer.ToLower.StartsWith(iNoResponse.ToString.ToLower)) = True, True, False) '"no"

        Dim iSuccessHardcodedAnswer = If(iOk AndAlso vAnswer.EndsWith(vbCr), True, False) '"ok\r"

        ' For replies that are empty or start with the RESPONSE.no text, this call is the only
        ' test that can still give Ok.
        Dim iNoAnswer = CheckReadAnswer(vAnswer)

        If iOk Or iNo Or iSuccessHardcodedAnswer Or iNoAnswer Then
            iOkResponse = RESPONSE.None
            Return CHECKRESULT.Ok
        Else
            iOkResponse = RESPONSE.None
            Return CHECKRESULT.Err
        End If
    End Function

#End Region

#Region "Mode"

    ''' <summary>
    ''' Compares the working directory, lower-cased, with a \debug ending. For example ...\bin\Debug
    ''' gives True, while ...\bin\Debug\ with a trailing backslash gives False. A working directory
    ''' changed at run time changes the result.
    ''' </summary>
    Public Shared ReadOnly Property IsDebugModeRunning() As Boolean
        Get
            Return If((Not String.IsNullOrEmpty(CurDir) AndAlso CurDir.ToLower.EndsWith("\debug")) = True, True, False)
        End Get
    End Property

    ''' <summary>
    ''' The comparison is exact and case-sensitive, so this is True only when the current process is
    ''' named devenv.
    ''' </summary>
    Public Shared Function IsDesignMode_() As Boolean
        Return (Diagnostics.Process.GetCurrentProcess.ProcessName = "devenv")
    End Function

#End Region

#Region "PyroDif"

    ''' <summary>
    ''' PyroDifMode.None has an empty Case and falls through to the final Return, so it maps to
    ''' Helper.Constants.NoAnswer. Every other value maps to its enum name.
    ''' </summary>
    Public Shared Function GetPyroDifModeFromEnum(vPyroDifsMode As PyroDifMode) As String
        Try
            Select Case vPyroDifsMode
                Case PyroDifMode.None
                Case Else
                    Return vPyroDifsMode.ToString
            End Select
        Catch ex As Exception
        End Try
        Return Helper.Constants.NoAnswer
    End Function

    ''' <summary>
    ''' Reverse of GetPyroDifModeFromEnum. It renders each enum value with that function and returns
    ''' the first exact, case-sensitive match. Unknown text returns None, and so does the NoAnswer
    ''' text itself.
    ''' </summary>
    Public Shared Function GetPyroDifModeEnum(vPyroDifsMode As String) As PyroDifMode
        For Each iMode As PyroDifMode In [Enum].GetValues(GetType(PyroDifMode))
            If GetPyroDifModeFromEnum(iMode) = vPyroDifsMode Then
                Return iMode
            End If
        Next
        Return PyroDifMode.None
    End Function

    Public Shared Function GetPyroDifAnalogOutputFromEnum(vAnalogOutput As AnalogOutput) As String
        Try
            Select Case vAnalogOutput
                Case AnalogOutput.None
                Case Else
                    ' The "ao_" prefix is removed before underscores become "...", because
                    ' otherwise the prefix would already read "ao..." and would stay. The last two
                    ' Replace calls do the same for text written with spaces. A value named AO_X_Y
                    ' becomes "x...y".
                    Return vAnalogOutput.ToString.ToLower.Replace("ao_", String.Empty).Replace("_", "...").Replace("ao ", String.Empty).Replace(" ", "...")
            End Select
        Catch ex As Exception
        End Try
        Return Helper.Constants.NoAnswer
    End Function

    ''' <summary>
    ''' This compares against the display form, not the enum name, so callers must pass "x...y" in
    ''' lower case. Passing "AO_X_Y" returns None.
    ''' </summary>
    Public Shared Function GetPyroDifAnalogOutputEnum(vPyroDifsMode As String) As AnalogOutput
        For Each iOutput As AnalogOutput In [Enum].GetValues(GetType(AnalogOutput))
            If GetPyroDifAnalogOutputFromEnum(iOutput) = vPyroDifsMode Then
                Return iOutput
            End If
        Next
        Return AnalogOutput.None
    End Function

#End Region

#Region "Exception"

    ''' <summary>
    ''' The exception members below forward their arguments unchanged to ExceptionEx and pass its
    ''' result back.
    ''' </summary>
    Public Shared Function HandleException(sender As Object, ex As Exception) As DialogResult
        Return ExceptionEx.HandleException(sender, ex)
    End Function

    ''' <summary>
    ''' DebuggerNonUserCode marks the wrapper as non-user code, so stepping with Just My Code skips
    ''' this frame.
    ''' </summary>
    <DebuggerNonUserCode()> Public Shared Sub [Throw](vEnumEx As Enums.Ex, Optional vMessage As String = Nothing)
        ExceptionEx.Throw(vEnumEx, vMessage)
    End Sub

    Public Shared Function GetException(ex As Exception) As Exception
        Return ExceptionEx.GetException(ex)
    End Function

    <DebuggerNonUserCode()> Public Shared Sub [Throw](vMessage As String)
        ExceptionEx.Throw(vMessage)
    End Sub

    <DebuggerNonUserCode()> Public Shared Sub [Throw](vMessage As String, vThrowExMode As ThrowExMode)
        ExceptionEx.Throw(vMessage, vThrowExMode)
    End Sub

    ''' <summary>
    ''' Because the parameter is ByRef, ExceptionEx gets the caller's variable itself and can
    ''' replace the exception the caller holds.
    ''' </summary>
    <DebuggerNonUserCode()> Public Shared Sub [Throw](ByRef exception As System.Exception)
        ExceptionEx.Throw(exception)
    End Sub

    <DebuggerNonUserCode()> Public Shared Sub [Throw](ByRef exception As System.Exception, vThrowExMode As ThrowExMode)
        ExceptionEx.Throw(exception, vThrowExMode)
    End Sub

    <DebuggerNonUserCode()> Public Shared Function ThrowMsg(vEnumEx As Enums.Ex, Optional vMessage As String = Nothing) As String
        Return ExceptionEx.ThrowMsg(vEnumEx, vMessage)
    End Function

#End Region

#Region "File"

    ''' <summary>
    ''' The file, directory, zip and protection members forward to FileEx or DirectoryEx with the
    ''' arguments in the same order.
    ''' </summary>
    Public Shared Function GetFilenameShortCut(vFullFileName As String, vMaxCharacterLength As Integer) As String
        Return FileEx.GetFilenameShortCut(vFullFileName, vMaxCharacterLength)
    End Function

    Public Shared Sub StartExplorerByDir(directory As String)
        DirectoryEx.StartExplorerByDir(directory)
    End Sub

    Public Shared Sub StartExplorerByFile(fullFileName As String)
        FileEx.StartExplorerByFile(fullFileName)
    End Sub

    Public Shared Function GetFileExtention(vFile As String) As Enums.FileExtention
        Return FileEx.GetFileExtention(vFile)
    End Function

    Public Shared Function CcDir(directory As String) As String
        Return DirectoryEx.CcDir(directory)
    End Function

    ''' <summary>
    ''' This member is not Shared, so it needs a Basics instance. totalSize is passed ByRef on to
    ''' DirectoryEx.GetDirSize, so that call can update the caller's running total.
    ''' </summary>
    Public Function GetDirSize(dir As String, ByRef totalSize As Long) As Long
        Return DirectoryEx.GetDirSize(dir, totalSize)
    End Function

    Public Shared Sub CheckFile(vFullFilename As String, vAccessMode As IO.FileAccess)
        FileEx.CheckFile(vFullFilename, vAccessMode)
    End Sub

    Public Shared Function GetVisualBasicCommand() As String
        Return FileEx.GetVisualBasicCommand
    End Function

    ''' <summary>
    ''' The name differs from the FileEx member it calls, AppendFileToDirectory, but the arguments
    ''' go through in the same order.
    ''' </summary>
    Public Shared Function AttatchFileToDirectory(vDir As String, vFullFilename As String) As String
        Return FileEx.AppendFileToDirectory(vDir, vFullFilename)
    End Function

    Public Shared Function GetFileNameAsDate() As String
        Return FileEx.GetFileNameAsDate
    End Function

    Public Shared Function GetFileNameAsName(vDir As String, extention As String, Optional vFileNameStartValue As String = "File") As String
        Return FileEx.GetFileNameAsName(vDir, extention, vFileNameStartValue)
    End Function

    Public Shared Function GetFileSize(vFullFilename As String) As String
        Return FileEx.GetFileSize(vFullFilename)

    End Function

    ''' <summary>
    ''' The overload that takes a Long formats a size already known to the caller. The overload
    ''' above takes a file path instead.
    ''' </summary>
    Public Shared Function GetFileSize(vSize As Long) As String
        Return FileEx.GetFileSize(vSize)
    End Function

    Public Shared Sub CheckDir(vDir As String)
        DirectoryEx.CheckDir(vDir)
    End Sub

#End Region

#Region "Zip"

    Public Shared Function UnzipFile(zipFullFilename As String, outputFolder As String) As String()
        Return FileEx.UnzipFile(zipFullFilename, outputFolder)
    End Function

    Public Shared Function ZipFolder(inputFolder As String, zipFullFilename As String) As Boolean
        Return FileEx.ZipFolder(inputFolder, zipFullFilename)
    End Function

#End Region

#Region "Protection"

    Public Shared Function AddFileProtection(file As String) As Boolean
        Return FileEx.AddFileProtection(file)
    End Function

    Public Shared Function RemoveFileProtection(file As String) As Boolean
        Return FileEx.RemoveFileProtection(file)
    End Function

    Public Shared Function IsFileProtected(file As String) As Boolean
        Return FileEx.IsFileProtected(file)
    End Function

    Public Shared Function CopyToTempFile(sourceFile As String) As String
        Return FileEx.CopyToTempFile(sourceFile)
    End Function

    Public Shared Function Compare(file1 As String, file2 As String) As Boolean
        Return FileEx.Compare(file1, file2)
    End Function

#End Region

#Region "Draw"

    ''' <summary>
    ''' Sizes are counted in points from 1. With a 0x0 target the first font, 1 point, is returned,
    ''' because any measured text is larger. Example: for a 100x20 target, if 13 pt measures 90x19
    ''' and 14 pt measures 98x21, the 14 pt font is returned along with 98x21.
    ''' </summary>
    Public Shared Sub CalFont(vText As String, vFontFamilyName As String, vFontStyle As Drawing.FontStyle, vToDrawGraphicSize As Size, ByRef vOutFont As Drawing.Font, ByRef vOutFontGraphicSize As Size)
        Dim iIncrement = 1
        Dim iHorizontalText = vText
        Dim iFont As System.Drawing.Font = Nothing
        Dim iFontGraphicSize As Drawing.Size

        ' Grows the size one point at a time and stops at the first font whose measured text
        ' exceeds the target in either width or height, or at once when the measured text has
        ' no size at all. That font is handed out and the caller
        ' must dispose it. Every smaller font is disposed in the loop.
        Do
            If iFont IsNot Nothing Then
                iFont.Dispose()
            End If
            iFont = New System.Drawing.Font(vFontFamilyName, iIncrement, vFontStyle)

            ' TextRenderer measures with GDI, so the result matches TextRenderer.DrawText.
            ' Graphics.MeasureString can report a different size.
            iFontGraphicSize = System.Windows.Forms.TextRenderer.MeasureText(iHorizontalText, iFont)

            If iFontGraphicSize.Width > vToDrawGraphicSize.Width OrElse iFontGraphicSize.Height > vToDrawGraphicSize.Height OrElse iFontGraphicSize.IsEmpty Then
                vOutFont = iFont
                vOutFontGraphicSize = iFontGraphicSize

                Exit Do
            End If

            iIncrement += 1
        Loop
    End Sub

#End Region

#Region "Form"

    ''' <summary>
    ''' Reads the keys written by SaveToSettings under the form's Name. Each key defaults to the
    ''' sentinel -10000, so a missing key is recognised and the form keeps its designer value. A
    ''' stored value that is not an integer makes CInt throw.
    ''' </summary>
    Public Shared Sub LoadFormSettings(vForm As Form, vBaseSettings As IBaseSettings)
        Dim iFormName = vForm.Name


        'Form Location!
        Dim iStartP_settings = New Point(-10000, -10000)
        Dim iStartP = New Point(CInt(vBaseSettings.Get(iFormName & ".Location.X", CStr(iStartP_settings.X))), CInt(vBaseSettings.Get(iFormName & ".Location.Y", CStr(iStartP_settings.Y))))
        ' Nothing changes when both coordinates are missing or the point equals the current
        ' location. A point with only one stored coordinate, such as (-10000, 50), does not match
        ' the sentinel and is applied as read.
        Select Case iStartP
            Case iStartP_settings, vForm.Location
            Case Else
                ' StartPosition is set to Manual before Location, because with any other start
                ' position the form places itself when shown and the restored location would be
                ' lost.
                vForm.StartPosition = FormStartPosition.Manual
                vForm.Location = iStartP
        End Select

        'Form Size!
        Dim iFormSize_settings = New Size(-10000, -10000)
        Dim iFormSize = New Size(CInt(vBaseSettings.Get(iFormName & ".Size.Width", CStr(iFormSize_settings.Width))), CInt(vBaseSettings.Get(iFormName & ".Size.Height", CStr(iFormSize_settings.Height))))
        Select Case iFormSize
            Case iFormSize_settings, vForm.Size
            Case Else
                vForm.Size = iFormSize
        End Select

        'Load WindowState!
        Dim iWindowState_default = -10000
        ' The sentinel leaves the window state untouched, and a stored Minimized is skipped so the
        ' form is never restored minimized.
        Dim iWindowState = CType(CInt(vBaseSettings.Get(iFormName & ".WindowState", CStr(iWindowState_default))), FormWindowState)
        Select Case iWindowState
            Case iWindowState_default
            Case FormWindowState.Minimized 'Always ignore if it was minimized!
            Case Else
                vForm.WindowState = iWindowState
        End Select
    End Sub

    ''' <summary>
    ''' Writes &lt;Name&gt;.WindowState, &lt;Name&gt;.Location.X/Y and
    ''' &lt;Name&gt;.Size.Width/Height as integer strings, the keys LoadFormSettings reads. As a
    ''' side effect the form is left in Normal state.
    ''' </summary>
    Public Shared Sub SaveToSettings(vForm As Form, vBaseSettings As IBaseSettings)
        Dim iFormName As String = vForm.Name

        ' A minimized form is made Normal first, so only Normal or Maximized is ever stored.
        If vForm.WindowState = FormWindowState.Minimized Then
            vForm.WindowState = FormWindowState.Normal
        End If

        'Save WindowState
        vBaseSettings.Set(iFormName & ".WindowState", CStr(CInt(vForm.WindowState)))
        ' The state is saved before this switch, so the location and size written next are the
        ' restored bounds, not the maximized ones. Switching first would store Normal together
        ' with the restored bounds.
        vForm.WindowState = FormWindowState.Normal
        'Save FormLocation
        vBaseSettings.Set(iFormName & ".Location.X", CStr(vForm.Location.X))
        vBaseSettings.Set(iFormName & ".Location.Y", CStr(vForm.Location.Y))
        'Save FormSize
        vBaseSettings.Set(iFormName & ".Size.Width", CStr(vForm.Size.Width))
        vBaseSettings.Set(iFormName & ".Size.Height", CStr(vForm.Size.Height))
    End Sub

    ''' <summary>
    ''' The window handle is passed on as an Integer.
    ''' </summary>
    Public Shared Function RemoveFormControlBox(hwnd As Integer) As Integer
        Return FormEx.RemoveFormControlBox(hwnd)
    End Function

    Public Shared Function ChangeFormControlBoxEnabled(hwnd As Integer, enabled As Boolean) As Integer
        Return FormEx.ChangeFormControlBoxEnabled(hwnd, enabled)
    End Function

    Public Shared Function GetShortCutKeyString(vShortCutKeys As Keys) As String
        Return KeyboardEx.GetShortCutKeyString(vShortCutKeys)
    End Function

#End Region

#Region "Mathe"

    Public Shared Function GetRad(vGrad As Double) As Double
        Return MathEx.GetRad(vGrad)
    End Function

    Public Shared Function GetGrad(vRad As Double) As Double
        Return MathEx.GetGrad(vRad)
    End Function

#End Region

#Region "ComboBox"

    ''' <summary>
    ''' Every InitComboBox overload clears the items and sets DropDownList, so only listed items can
    ''' be chosen. Each one returns the same box it was given.
    ''' </summary>
    Public Shared Function InitComboBox(ByRef vComboBox As ComboBox) As ComboBox
        vComboBox.Items.Clear()
        vComboBox.DropDownStyle = ComboBoxStyle.DropDownList
        Return vComboBox
    End Function

    Public Shared Function InitComboBox(ByRef vComboBox As ToolStripComboBox) As ToolStripComboBox
        vComboBox.Items.Clear()
        vComboBox.DropDownStyle = ComboBoxStyle.DropDownList
        Return vComboBox
    End Function

    ''' <summary>
    ''' Adds each integer from vRange.Min to vRange.Max inclusive as a string, then selects
    ''' value.ToString. Example: range 1..5 with value 3 lists 1 to 5 and selects "3". A value of 9
    ''' leaves nothing selected, and Min above Max lists nothing.
    ''' </summary>
    Public Shared Function InitComboBox(ByRef vComboBox As ComboBox, vRange As Range, value As Integer) As ComboBox
        vComboBox.Items.Clear()
        For i As Integer = vRange.Min To vRange.Max
            vComboBox.Items.Add(i.ToString)
        Next
        vComboBox.SelectedItem = value.ToString
        vComboBox.DropDownStyle = ComboBoxStyle.DropDownList
        Return vComboBox
    End Function

    Public Shared Function InitComboBox(ByRef vComboBox As ToolStripComboBox, vRange As Range, value As Integer) As ToolStripComboBox
        vComboBox.Items.Clear()
        For i As Integer = vRange.Min To vRange.Max
            vComboBox.Items.Add(i.ToString)
        Next
        vComboBox.SelectedItem = value.ToString
        vComboBox.DropDownStyle = ComboBoxStyle.DropDownList
        Return vComboBox
    End Function

    ''' <summary>
    ''' Selection matches items by Equals, so value must equal an element of vArray or no item is
    ''' selected.
    ''' </summary>
    Public Shared Function InitComboBox(ByRef vComboBox As ComboBox, vArray() As Object, value As Object) As ComboBox
        vComboBox.Items.Clear()
        For Each iItem In vArray
            vComboBox.Items.Add(iItem)
        Next
        vComboBox.SelectedItem = value
        vComboBox.DropDownStyle = ComboBoxStyle.DropDownList
        Return vComboBox
    End Function

    Public Shared Function InitComboBox(ByRef vComboBox As ToolStripComboBox, vArray() As Object, value As Object) As ToolStripComboBox
        vComboBox.Items.Clear()
        For Each iItem In vArray
            vComboBox.Items.Add(iItem)
        Next
        vComboBox.SelectedItem = value
        vComboBox.DropDownStyle = ComboBoxStyle.DropDownList
        Return vComboBox
    End Function

    ''' <summary>
    ''' The cast succeeds only when the sequence is an array at run time. Another IEnumerable, such
    ''' as a List, throws InvalidCastException after the box has already been cleared.
    ''' </summary>
    Public Shared Function InitComboBox(ByRef vComboBox As ComboBox, vEnumerableObject As Generic.IEnumerable(Of Object), value As Object) As ComboBox
        vComboBox.Items.Clear()
        vComboBox.Items.AddRange(CType(vEnumerableObject, Object()))

        vComboBox.SelectedItem = value
        vComboBox.DropDownStyle = ComboBoxStyle.DropDownList
        Return vComboBox
    End Function

    Public Shared Function InitComboBox(ByRef vComboBox As ToolStripComboBox, vEnumerableObject As Generic.IEnumerable(Of Object), value As Object) As ToolStripComboBox
        vComboBox.Items.Clear()
        vComboBox.Items.AddRange(CType(vEnumerableObject, Object()))
        vComboBox.SelectedItem = value
        vComboBox.DropDownStyle = ComboBoxStyle.DropDownList
        Return vComboBox
    End Function

    ''' <summary>
    ''' Lists the enum's member names as strings and selects the first, which is the name with the
    ''' lowest value because GetNames sorts by underlying value. A type that is not an enum makes
    ''' GetNames throw ArgumentException, and an enum with no members leaves the box empty.
    ''' </summary>
    Public Shared Function InitComboBox(ByRef vComboBox As ComboBox, vEnumType As Type) As ComboBox
        vComboBox.Items.Clear()
        vComboBox.DropDownStyle = ComboBoxStyle.DropDownList

        Dim values = [Enum].GetNames(vEnumType)
        If values Is Nothing Then
            Return vComboBox
        End If

        If values.Length = 0 Then
            Return vComboBox
        End If

        vComboBox.Items.AddRange(values)
        vComboBox.SelectedItem = values(0)
        Return vComboBox
    End Function

    ''' <summary>
    ''' Same steps as the ComboBox overload above, applied to a ToolStripComboBox.
    ''' </summary>
    Public Shared Function InitComboBox(ByRef vComboBox As ToolStripComboBox, vEnumType As Type) As ToolStripComboBox
        vComboBox.Items.Clear()
        vComboBox.DropDownStyle = ComboBoxStyle.DropDownList

        Dim values = [Enum].GetNames(vEnumType)
        If values Is Nothing Then
            Return vComboBox
        End If

        If values.Length = 0 Then
            Return vComboBox
        End If

        vComboBox.Items.AddRange(values)
        vComboBox.SelectedItem = values(0)
        Return vComboBox
    End Function

#End Region

#Region "ProgressBar"

    ''' <summary>
    ''' Unpacks the Range into the bounds used by the overload below.
    ''' </summary>
    Public Shared Function InitProgressBar(ByRef vProgressBar As ProgressBar, value As Integer, vRange As Range) As ProgressBar
        Return InitProgressBar(vProgressBar, value, vRange.Min, vRange.Max)
    End Function

    ''' <summary>
    ''' Bounds given in reverse order are swapped, so 10 and 0 become Minimum 0 and Maximum 10.
    ''' value must lie within the resulting bounds, because ProgressBar.Value throws
    ''' ArgumentOutOfRangeException otherwise.
    ''' </summary>
    Public Shared Function InitProgressBar(ByRef vProgressBar As ProgressBar, value As Integer, vMinimim As Integer, vMaximim As Integer) As ProgressBar
        With vProgressBar
            Dim isChanged As Boolean
            If vMaximim < vMinimim Then
                isChanged = True
                Dim _exchangeVar = vMaximim
                vMaximim = vMinimim
                vMinimim = _exchangeVar
            End If

            .Maximum = vMaximim
            .Minimum = vMinimim

            .Value = value
        End With
        Return vProgressBar
    End Function

#End Region

#Region "ToolTip"

    ''' <summary>
    ''' A Nothing argument is replaced by a new ToolTip, which reaches the caller through ByRef. An
    ''' existing ToolTip has all its texts removed. Both get ShowAlways, so tips appear while the
    ''' form is inactive, and an AutoPopDelay of 30000 ms, so each tip stays 30 seconds.
    ''' </summary>
    Public Shared Function InitToolTip(ByRef value As ToolTip) As ToolTip
        If value Is Nothing Then
            value = New ToolTip
        Else
            value.RemoveAll()

        End If

        value.ShowAlways = True
        value.AutoPopDelay = 30000
        Return value
    End Function

    Public Shared Function CreateToolTip() As ToolTip
        Return CreateToolTip(Nothing)
    End Function

    ''' <summary>
    ''' With a container the ToolTip is added to it and disposed along with it. Without one the
    ''' caller owns its disposal.
    ''' </summary>
    Public Shared Function CreateToolTip(cont As System.ComponentModel.IContainer) As Windows.Forms.ToolTip
        Dim toolT As Windows.Forms.ToolTip
        If cont Is Nothing Then
            toolT = New ToolTip()
        Else
            toolT = New ToolTip(cont)
        End If

        toolT.ShowAlways = True
        toolT.AutoPopDelay = 30000
        Return toolT
    End Function

#End Region

    ''' <summary>
    ''' vTrackBarDouble is typed Object, so SetDefaultValues is resolved late, at run time. An
    ''' object without that member raises MissingMemberException. The arguments go in as outer max,
    ''' outer min, inner max, inner min.
    ''' </summary>
    Public Shared Function InitTrackBarDouble(ByRef vTrackBarDouble As Object, vInnerRange As Range, vRange As Range) As Object
        Return vTrackBarDouble.SetDefaultValues(vRange.Max, vRange.Min, vInnerRange.Max, vInnerRange.Min)
    End Function

#Region "Trackbar"

    Public Shared Function InitTrackBar(ByRef vTrackbar As TrackBar, value As Integer, vRange As Range) As TrackBar
        Return InitTrackBar(vTrackbar, value, vRange.Min, vRange.Max)
    End Function

    ''' <summary>
    ''' The setters are ordered so that Value stays inside the bounds while they move, because
    ''' TrackBar.Value throws when outside. Only the last branch checks value; the first two require
    ''' value to lie within vMinimum..vMaximim.
    ''' </summary>
    Public Shared Function InitTrackBar(vTrackbar As TrackBar, value As Integer, vMinimum As Integer, vMaximim As Integer) As TrackBar
        With vTrackbar
            ' Example: a bar at 0..10 set to 5..20 with value 7. Maximum goes to 20, Value is
            ' parked at 20, Minimum goes to 5, then Value becomes 7.
            If vMaximim > .Maximum Then
                .Maximum = vMaximim
                .Value = .Maximum
                .Minimum = vMinimum
                .Value = value
            ElseIf vMinimum < .Minimum Then
                .Minimum = vMinimum
                .Value = .Minimum
                .Maximum = vMaximim
                .Value = value
            Else
                .Maximum = vMaximim
                .Minimum = vMinimum

                Dim iRange As New Structures.Range(.Minimum, .Maximum)
                ' A value outside the new bounds falls back to the minimum, so range 0..10 with
                ' value 15 sets 0.
                If iRange.Contains(value) Then
                    .Value = value
                Else
                    .Value = vMinimum
                End If
            End If
            .Refresh()
        End With
        Return vTrackbar
    End Function

#End Region

#Region "System"

    ''' <summary>
    ''' Reads PROCESSOR_ARCHITECTURE from the machine-level environment. AMD64 and ARM64 give x64,
    ''' and x86 gives x86. A missing variable, or text containing neither 86 nor 64, keeps the x86
    ''' default.
    ''' </summary>
    Public Shared Function GetOperationSystemBitType() As OperationSystemBitType
        Dim iOS$ = Environment.GetEnvironmentVariable("PROCESSOR_ARCHITECTURE", EnvironmentVariableTarget.Machine)
        Dim iBit_os = OperationSystemBitType.x86


        If Not String.IsNullOrEmpty(iOS) Then
            If iOS.IndexOf("86") > -1 Then
                iBit_os = OperationSystemBitType.x86
            ElseIf iOS.IndexOf("x86") > -1 Then
                iBit_os = OperationSystemBitType.x86
            ElseIf iOS.IndexOf("64") > -1 Then
                iBit_os = OperationSystemBitType.x64
            End If
        End If

        Return iBit_os
    End Function

    ''' <summary>
    ''' For Win32Windows, minor versions 0, 10 and 90 map to 95, 98 and ME, and any other minor
    ''' returns Unkwn. For NT, majors 3 and 4 map whatever the minor is.
    ''' </summary>
    Public Shared Function GetOperationSystemType() As OperationSystemType
        Select Case Environment.OSVersion.Platform
            Case PlatformID.Win32S
                Return OperationSystemType.Win31
            Case PlatformID.Win32Windows
                Select Case Environment.OSVersion.Version.Minor
                    Case 0
                        Return OperationSystemType.Win95
                    Case 10
                        Return OperationSystemType.Win98
                    Case 90
                        Return OperationSystemType.WinME
                End Select
            ' NT versions the number tables do not match, such as 5.3, 6.2 or 10.0, drop out of
            ' the inner Select blocks to the OS name test below.
            Case PlatformID.Win32NT
                Select Case Environment.OSVersion.Version.Major
                    Case 3
                        Return OperationSystemType.NT351
                    Case 4
                        Return OperationSystemType.NT_40
                    Case 5
                        Select Case Environment.OSVersion.Version.Minor
                            Case 0
                                Return OperationSystemType.W2000
                            Case 1
                                Return OperationSystemType.WinXP
                            Case 2
                                Return OperationSystemType.W2003
                        End Select
                    Case 6
                        Select Case Environment.OSVersion.Version.Minor
                            Case 0
                                Return OperationSystemType.Vista
                            Case 1
                                Return OperationSystemType.Wind7
                            Case Else
                        End Select
                End Select
                ' The full name is searched for "10" before "8", so a name containing both maps to
                ' win10. A name with neither falls through to Unkwn.
                Dim os = My.Computer.Info.OSFullName
                If os Is Nothing Then
                    os = String.Empty
                End If

                If os.Contains("10") Then
                    Return OperationSystemType.win10
                ElseIf os.Contains("8") Then
                    Return OperationSystemType.win8
                End If
            Case PlatformID.WinCE
                Return OperationSystemType.WinCE
        End Select
        Return OperationSystemType.Unkwn
    End Function


#End Region

#Region "Object"

    ''' <summary>
    ''' obj is passed ByRef, so ObjectEx receives the caller's variable and can set it to Nothing.
    ''' </summary>
    Public Shared Function Dispose(ByRef obj As Object) As Boolean
        Return ObjectEx.Dispose(obj)
    End Function

    Public Shared Function Dispose(ByRef obj As Object, andReturnNull As Boolean) As Boolean
        Return ObjectEx.Dispose(obj, andReturnNull)
    End Function

#End Region

#Region "Handle"

    ''' <summary>
    ''' Counts every process with this module's name, the current one included. A result of 1 means
    ''' no other instance is running, and 2 means one more copy is.
    ''' </summary>
    Public Shared Function GetInstanceCount() As Integer
        Return GetInstancies.Length
    End Function

    ''' <summary>
    ''' Matches by name only, so a process started from any folder with the same file name is
    ''' counted.
    ''' </summary>
    Public Shared Function GetInstancies() As Diagnostics.Process()
        Return Diagnostics.Process.GetProcessesByName(GetInstanceName)
    End Function

    ''' <summary>
    ''' ModuleName is the executable's file name, such as App.exe. It is cut to App because
    ''' GetProcessesByName expects the name without its extension.
    ''' </summary>
    Public Shared Function GetInstanceName() As String
        Dim iName As String, iFilename As String
        iName = Diagnostics.Process.GetCurrentProcess.MainModule.ModuleName
        iFilename = Path.GetFileNameWithoutExtension(iName)

        Return (iFilename)
    End Function

#End Region

End Class
End Namespace
