Imports System.Windows.Forms


Namespace Classes

    Public Class FormEx

#Region "Imports user32"

        ''' <summary>
        ''' Public copies of the values used below: the close command id and a flags value of zero.
        ''' </summary>
        Public Const iPOSITION As Long = &HF060&
        Public Const iFLAGS As Long = &H0&
        Const MF_ENABLED As Integer = &H0
        Const MF_DISABLED As Integer = &H2
        Const SC_CLOSE = &HF060

        ''' <summary>
        ''' Passing 0 for bRevert returns the window's own menu, so changes made to it show on that
        ''' window.
        ''' </summary>
        Declare Function GetSystemMenu Lib "user32" (ByVal hwnd As Integer, ByVal bRevert As Integer) As Integer
        Declare Function RemoveMenu Lib "user32" (ByVal hMenu As Integer, ByVal nPosition As Integer, ByVal wFlags As Integer) As Integer
        Private Declare Function EnableMenuItem Lib "user32" (ByVal hMenu As IntPtr, ByVal wIDEnableItem As Integer, ByVal wEnable As Integer) As Integer

        ''' <summary>
        ''' Removes the Close item from the system menu, which also takes away the title-bar X.
        ''' Returns RemoveMenu's result, where zero means it failed.
        ''' </summary>
        Public Shared Function RemoveFormControlBox(hwnd As Integer) As Integer
            Dim hMenu As Integer = GetSystemMenu(hwnd, 0)
            ' Flags 0 make SC_CLOSE a command id rather than a menu position, so this works
            ' whatever the item's index is.
            RemoveFormControlBox = RemoveMenu(hMenu, SC_CLOSE, 0)
        End Function

        ''' <summary>
        ''' Passing False disables the Close item and the X button, and True enables them again.
        ''' Returns the item's previous state, or -1 if the item does not exist.
        ''' </summary>
        Public Shared Function ChangeFormControlBoxEnabled(hwnd As Integer, enabled As Boolean) As Integer
            Dim hMenu As IntPtr = GetSystemMenu(hwnd, 0)
            ' MF_DISABLED is used without the grayed flag, so the item keeps its normal look while
            ' it does not respond.
            Dim int_Enabled = If(enabled, MF_ENABLED, MF_DISABLED)
            ChangeFormControlBoxEnabled = EnableMenuItem(hMenu, SC_CLOSE, int_Enabled)
        End Function

#End Region

        ''' <summary>
        ''' Loads the user form state from the specified user settings.
        ''' </summary>
        ''' <param name="toolFormRestoreData"></param>
        ''' <param name="MySettings_formLocation">The setting that contains the form location in the last saved normal state.</param>
        ''' <param name="MySettings_formSize">The setting that contains the form size in the last saved normal state.</param>
        ''' <param name="MySettings_formWindowState">The setting that contains the last saved state of the form.</param>
        Public Shared Sub LoadFromSettings(ByVal toolFormRestoreData As ToolFormRestoreData,
                                           ByVal MySettings_formLocation As Point, ByVal MySettings_formSize As Size, ByVal MySettings_formWindowState As FormWindowState)
            ' The argument is checked here so that a missing restore object shows up as a named
            ' parameter error.
            If toolFormRestoreData Is Nothing Then
                Throw New ExNullParamException("toolFormRestoreData")
            End If

            toolFormRestoreData.LoadFromSettings(MySettings_formLocation, MySettings_formSize, MySettings_formWindowState)
        End Sub

        ''' <summary>
        ''' Loads the user form state from the specified user settings.
        ''' </summary>
        ''' <param name="toolFormRestoreData"></param>
        ''' <param name="MySettings_formBounds">The setting that contains the bounds of the form in its last saved state.</param>
        ''' <param name="MySettings_formWindowState">The setting that contains the last saved state of the form.</param>
        Public Shared Sub LoadFromSettings(ByVal toolFormRestoreData As ToolFormRestoreData,
                                           ByVal MySettings_formBounds As Rectangle, ByVal MySettings_formWindowState As FormWindowState)
            If toolFormRestoreData Is Nothing Then
                Throw New ExNullParamException("toolFormRestoreData")
            End If

            toolFormRestoreData.LoadFromSettings(MySettings_formBounds, MySettings_formWindowState)
        End Sub

        ''' <summary>
        ''' Saves the user form state to the specified user settings.
        ''' </summary>
        ''' <param name="toolFormRestoreData"></param>
        ''' <param name="MySettings_formLocation">The setting that stores the form location in a normal state.</param>
        ''' <param name="MySettings_formSize">The setting that stores the form size in a normal state.</param>
        ''' <param name="MySettings_formWindowState">The setting that stores the form state.</param>
        Public Shared Sub SaveToSettings(ByVal toolFormRestoreData As ToolFormRestoreData, ByRef MySettings_formLocation As Point, ByRef MySettings_formSize As Size, ByRef MySettings_formWindowState As FormWindowState)
            If toolFormRestoreData Is Nothing Then
                Throw New ExNullParamException("toolFormRestoreData")
            End If

            toolFormRestoreData.SaveToSettings(MySettings_formLocation, MySettings_formSize, MySettings_formWindowState)
        End Sub


        ''' <summary>
        ''' Returns the first open form that is both visible and has a window handle, so Invoke can
        ''' be called on it. Returns Nothing when no form qualifies.
        ''' </summary>
        Public ReadOnly Shared Property InvokableForm As Form
            Get
                If Application.OpenForms.Count > 0 Then
                    For Each _form As Form In Application.OpenForms
                        If _form.Visible AndAlso _form.IsHandleCreated Then Return _form
                    Next
                End If
                Return Nothing
            End Get
        End Property

    End Class

End Namespace
