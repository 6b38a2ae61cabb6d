' Base for items that each stand for one Window value of a DeviceManagerTabControl and switch its
' ShownWindows flags when clicked. Window.All and Window.None replace the whole set. Any other
' value is treated as a single flag that FunctionChecked tests and FunctionMethod flips. Clicked
' stores the chosen window on the tab control before the base click handling calls FunctionMethod.
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Enums
Imports System.Windows.Forms
Imports DALDATOR.Core.EventArgs
Imports DALDATOR.Core.MyCore

Namespace Classes
Public MustInherit Class ToolMenuItemDeviceManager__TabpageControl__toggel__core
    Inherits ToolMenuItemDeviceManager__TabpageControl__core
    Public MustOverride ReadOnly Property ItemText() As String
    Public MustOverride ReadOnly Property ItemWindow() As DeviceManagerTabControl.Window
    ''' <summary>
    ''' Select Case compares ItemWindow against these two values to pick the whole-set cases.
    ''' </summary>
    Protected _showAll As DeviceManagerTabControl.Window = DeviceManagerTabControl.Window.All
    Protected _showNone As DeviceManagerTabControl.Window = DeviceManagerTabControl.Window.None
    Public Sub New(ByVal tabPageControl As DeviceManagerTabControl)
        MyBase.New(tabPageControl)
    End Sub
    Protected Overrides Sub OnLanguageChanged(ByVal e As DALDATOR.Core.EventArgs.LanguageChangedEventArgs)
        Dim [Text] As String : [Text] = ItemText
        Dim ToolTipText As String = [Text]
        If e.Language IsNot Nothing Then
        End If
        Me.Text = [Text]
        SetToolTipText(ToolTipText)
        MyBase.OnLanguageChanged(e)
    End Sub
    Protected Overrides Sub SetState()
        MyBase.SetState()
    End Sub
    Protected Overrides Sub Clicked(ByVal sender As Object, ByVal e As System.EventArgs)
        TabPageControl._userWantedWindow = ItemWindow()
        MyBase.Clicked(sender, e)
    End Sub
    Public Overrides Function FunctionMethod() As Boolean
        Select Case ItemWindow()
            Case _showAll
                TabPageControl.ShownWindows = _showAll
            Case _showNone
                TabPageControl.ShownWindows = _showNone
            Case Else
                ' Example: ShownWindows is USBs Or Fazit and this item is USBs. The And test gives
                ' USBs, so the item is checked, and Xor leaves only Fazit. If USBs were absent, Or
                ' would add it.
                If FunctionChecked Then
                    If (TabPageControl.ShownWindows And ItemWindow()) = ItemWindow() Then
                        'shown --> hide
                        TabPageControl.ShownWindows = TabPageControl.ShownWindows Xor ItemWindow()
                    End If
                Else
                    'hide --> show
                    TabPageControl.ShownWindows = TabPageControl.ShownWindows Or ItemWindow()
                End If
        End Select
        Return True
    End Function
    Public Overrides ReadOnly Property FunctionChecked() As Boolean
        Get
            Select Case ItemWindow()
                Case _showAll
                    ' All and None count as checked only on exact equality, so a mix of panes
                    ' leaves both unchecked.
                    Return TabPageControl.ShownWindows = _showAll
                Case _showNone
                    Return TabPageControl.ShownWindows = _showNone
                Case Else
                    Return (TabPageControl.ShownWindows And ItemWindow()) = ItemWindow()
            End Select
        End Get
    End Property
    Public Overrides ReadOnly Property FunctionEnabled() As Boolean
        Get
            If TabPageControl Is Nothing Then Return False
            ' The item is disabled while the device manager reports IsBusy. The CType requires the
            ' device manager to implement IT.
            If TabPageControl.DeviceManager IsNot Nothing AndAlso CType(TabPageControl.DeviceManager, IT).IsBusy Then Return False
            Return True
        End Get
    End Property
End Class
End Namespace
