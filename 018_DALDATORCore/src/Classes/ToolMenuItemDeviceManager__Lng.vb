' Language menu entry for the device manager, built on the language manager menu item. Both
' constructors store the device manager and raise the language change once, so the caption is set
' immediately.
Option Strict On
Option Explicit On

Namespace Classes
Public Class ToolMenuItemDeviceManager__lng
  Inherits ToolMenuItemLanguageManager


#Region "Con-/Destructors"

  Private _deviceManager As INTERFACEs.IDeviceManager
  Sub New(ByVal deviceManager As INTERFACEs.IDeviceManager, ByVal languageManager As INTERFACEs.ILanguageManager)
    MyBase.New(languageManager)
    _deviceManager = deviceManager
    PerformLanguageChanged()
  End Sub
  Sub New(ByVal deviceManager As INTERFACEs.IDeviceManager, ByVal languageManager As INTERFACEs.ILanguageManager, ByVal menuLangaugeEdit As ToolMenuItemLanguageEdit)
    MyBase.New(languageManager, menuLangaugeEdit)
    _deviceManager = deviceManager
    PerformLanguageChanged()
  End Sub


  ''' <summary>
  ''' The base is disposed before the device manager reference is dropped.
  ''' </summary>
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    MyBase.Dispose(disposing)
    _deviceManager = Nothing
  End Sub
#End Region


  ''' <summary>
  ''' The caption is always the fixed text "Language" and the tool tip is cleared; the event's
  ''' language is not consulted.
  ''' </summary>
  Protected Overrides Sub OnLanguageChanged(ByVal e As EventArgs.LanguageChangedEventArgs)
    MyBase.OnLanguageChanged(e)


    Dim _Language As String = "Language"
    Dim _ToolTipText As String = Nothing


    Text = _Language
    SetToolTipText(_ToolTipText)
  End Sub


  ''' <summary>
  ''' Forwards to the base unchanged in both directions.
  ''' </summary>
  Public Overrides Property Enabled() As Boolean
    Get
      Return MyBase.Enabled
    End Get
    Set(ByVal value As Boolean)
      MyBase.Enabled = value
    End Set
  End Property

End Class
End Namespace
