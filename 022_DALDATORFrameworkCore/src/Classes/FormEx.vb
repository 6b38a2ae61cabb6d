' Wraps user32 system-menu calls so that a form's Close command can be removed or greyed out,
' given its window handle. It also forwards saved window location, size, bounds and state to and
' from a ToolFormRestoreData object. Each menu method first fetches the window's current system
' menu and then acts on the SC_CLOSE command. Each settings method throws ExNullParamException
' when no ToolFormRestoreData is given, and otherwise delegates to it.
Namespace Classes
Public Class FormEx

    ''' <summary>
    ''' iPOSITION has the same value as SC_CLOSE and iFLAGS is zero, matching the arguments
    ''' RemoveFormControlBox passes to RemoveMenu.
    ''' </summary>
    Public Const iPOSITION As Long = &HF060
    Public Const iFLAGS As Long = 0

    Private Const MF_ENABLED = &H0
    Private Const MF_DISABLED = &H2
    Private Const SC_CLOSE = &HF060

    Public Declare Function GetSystemMenu Lib "user32" (
        ByVal hwnd As Integer,
        ByVal bRevert As Integer) As Integer

    Public Declare Function RemoveMenu Lib "user32" (
        ByVal hMenu As Integer,
        ByVal nPosition As Integer,
        ByVal wFlags As Integer) As Integer

    Private Declare Function EnableMenuItem Lib "user32" (
        ByVal hMenu As IntPtr,
        ByVal wIDEnableItem As Integer,
        ByVal wEnable As Integer) As Integer


    ''' <summary>
    ''' Passing 0 as bRevert returns the window's current system menu for changing, not a reset
    ''' copy. Flags 0 make RemoveMenu treat SC_CLOSE as a command identifier rather than a position.
    ''' The result is nonzero when the item was removed.
    ''' </summary>
    Public Shared Function RemoveFormControlBox(hwnd As Integer) As Integer
        Dim hMenu As Integer
        hMenu = GetSystemMenu(hwnd, 0)
        Return RemoveMenu(hMenu, SC_CLOSE, 0)
    End Function

    ''' <summary>
    ''' EnableMenuItem returns the item's previous state, or -1 when the menu has no Close command,
    ''' for instance after RemoveFormControlBox has taken it out.
    ''' </summary>
    Public Shared Function ChangeFormControlBoxEnabled(hwnd As Integer, enabled As Boolean) As Integer
        Dim hMenu As IntPtr
        Dim wEnable As Integer

        hMenu = GetSystemMenu(hwnd, 0)
        If enabled Then
            wEnable = MF_ENABLED
        Else
            wEnable = MF_DISABLED
        End If

        Return EnableMenuItem(hMenu, SC_CLOSE, wEnable)
    End Function

    Public Shared Sub LoadFromSettings(toolFormRestoreData As ToolFormRestoreData, MySettings_formLocation As Point, MySettings_formSize As Size, MySettings_formWindowState As FormWindowState)
        If toolFormRestoreData Is Nothing Then Throw New ExNullParamException("toolFormRestoreData")

        toolFormRestoreData.LoadFromSettings(MySettings_formLocation, MySettings_formSize, MySettings_formWindowState)
    End Sub

    Public Shared Sub LoadFromSettings(toolFormRestoreData As ToolFormRestoreData, MySettings_formBounds As Rectangle, MySettings_formWindowState As FormWindowState)
        If toolFormRestoreData Is Nothing Then Throw New ExNullParamException("toolFormRestoreData")

        toolFormRestoreData.LoadFromSettings(MySettings_formBounds, MySettings_formWindowState)
    End Sub

    Public Shared Sub SaveToSettings(toolFormRestoreData As ToolFormRestoreData, ByRef MySettings_formLocation As Point, ByRef MySettings_formSize As Size, ByRef MySettings_formWindowState As FormWindowState)
        If toolFormRestoreData Is Nothing Then Throw New ExNullParamException("toolFormRestoreData")

        toolFormRestoreData.SaveToSettings(MySettings_formLocation, MySettings_formSize, MySettings_formWindowState)
    End Sub
End Class
End Namespace
