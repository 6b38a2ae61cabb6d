' A device manager dialog set up for driver-installer mode. The constructor loads languages, sets
' the window title and switches the operating mode. Any failure there shows the error and ends the
' application. Languages come from a Languages folder next to the executable and are wrapped in a
' menu item appended to the device manager's menu strip. Selecting a language passes it to the
' device manager and rebuilds the title.
Imports System.IO
Imports System
Imports System.Resources
Imports System.IO.File
Imports DALDATOR.Core.EventArgs
Imports DALDATOR.Core.Interfaces
Imports DALDATOR.Core.Enums
Public Class drvInstallerDialog
  Inherits DeviceManagerDialog

  Public Sub New()
    MyBase.New
    Try
      ctrLanguageManager()
      Me.setStateText()
      Me.DeviceManager.OpMode = Enums.DeviceManagerOpMode.drvInstaller
    Catch ex As Exception
      MsgBox(ex.ToString, MsgBoxStyle.Critical)
      End
    End Try
  End Sub

  Private Sub setStateText()
    Dim Title As String = My.Application.Info.ProductName
    Dim state As String = "Beta"
    state = String.Empty
    If Me.DeviceManager.Language Is Nothing Then
      Me.Text = String.Format("{0}   {1} {2}", Title, My.Application.Info.Version.ToString, state)
      Exit Sub
    End If
    ' Without a language the untranslated product name is used. Otherwise Language.Get receives
    ' the product name along with the drvInstaller key.
    Me.Text = String.Format("{0}   {1} {2}",
    Me.DeviceManager.Language.Get(Enums.TranslateDeviceManager.drvInstaller, Title),
                            My.Application.Info.Version.ToString, state)
  End Sub

#Region "MenuSprach"

  Friend WithEvents _languageManager As INTERFACEs.ILanguageManager
  Private WithEvents _menu__LanguageManager As ToolMenuItemLanguageManager

  Sub ctrLanguageManager()
    Try
      ' Resolved against the program folder, so the languages found do not depend on where the
      ' tool is started.
      Dim tLanguagesPath As String = DirectoryEx.CcDir(My.Application.Info.DirectoryPath) & "Languages"
      ' If the folder is missing, no exception occurs and _languageManager stays Nothing when the
      ' menu item is built.
      If Directory.Exists(tLanguagesPath) Then
        _languageManager = New LanguageManager(tLanguagesPath)
        If _languageManager.Languages.Count > 0 Then
          _languageManager.SelectLanguageByThreadCulture()
        End If
      End If
    Catch ex As Exception
      ' After a failure, an empty LanguageManager takes its place, so the menu item still gets an
      ' object.
      _languageManager = New LanguageManager
      MsgBox("Languages can't be loaded from \Languages directory" & vbCrLf & vbCrLf & ex.Message, MsgBoxStyle.Critical)
    Finally
      ' Finally runs on every path, so the language menu item is always created and added.
      _menu__LanguageManager = New ToolMenuItemDeviceManager__lng(Me.DeviceManager, _languageManager)
      _deviceManagerControl._menuStrip.Items.Add(_menu__LanguageManager)
    End Try
  End Sub
  Private Sub _menu__LanguageManager_TextChanged(sender As Object, e As System.EventArgs) Handles _menu__LanguageManager.TextChanged
    ' The handler is detached before assigning Text, so the assignment does not re-enter this
    ' method. This pins the caption to "Language" whatever text the item sets.
    RemoveHandler Me._menu__LanguageManager.TextChanged, AddressOf _menu__LanguageManager_TextChanged
    Me._menu__LanguageManager.Text = "Language"
    AddHandler Me._menu__LanguageManager.TextChanged, AddressOf _menu__LanguageManager_TextChanged
  End Sub
  Private Sub _LanguageManager__SelectedLanguageChanged(sender As Object, e As LanguageChangedEventArgs) Handles _languageManager._SelectedLanguageChanged
    Me.DeviceManager.SetLanguage(e.Language)
    setStateText()
  End Sub

#End Region

End Class
