' Provides menu items that toggle one Boolean discover setting each. Each concrete class maps
' SettingValue onto one field of DiscoverSettings under MySettings.DllFormSettings. The base class
' turns a click into negate-and-store, and it derives the check mark from the same property. The
' values pass through Object, so the field is boxed on read and converted back on assignment.
Imports System.ComponentModel
Imports System.Windows.Forms

Namespace DALDATOR.Devices.Forms.MenuStrip
''' <summary>
''' Base for items tied to one discover setting, whatever the parent. The value must convert to
''' Boolean, or CBool throws.
''' </summary>
<ToolboxItem(False)>
Public MustInherit Class DeviceDiscoverMenuStripItemBooleanSetting
    Inherits DeviceToolStripMenuItem

    Public MustOverride Property SettingValue As Object

    Sub New(ByVal parent As Control)
        MyBase.New(parent)

    End Sub

    ''' <summary>
    ''' A click reads the current value, negates it and writes the result back. A stored True
    ''' becomes False, and the next IsChecked read returns False.
    ''' </summary>
    Public Overrides Sub RunFunction()
        ' The Not is late-bound on the stored object.
        Me.SettingValue = Not SettingValue

    End Sub

    Public Overrides ReadOnly Property IsChecked As Boolean
        Get
            ' The value is read from the settings on every query and never cached, so changes made
            ' elsewhere show up here.
            Return CBool(SettingValue)

        End Get
    End Property
End Class
''' <summary>
''' Reads and writes DiscoverSettings.bAutoSelectParameter.
''' </summary>
<ToolboxItem(False)>
Public Class DeviceDiscoverMenuStripItemAutoSelectParameter
    Inherits DeviceDiscoverMenuStripItemBooleanSetting

    Sub New(ByVal parent As Control)
        MyBase.New(parent)
    End Sub


    Public Overrides Property SettingValue As Object
        Get
            Return DALDATOR.MySettings.DllFormSettings.DiscoverSettings.bAutoSelectParameter
        End Get
        Set(value As Object)
            ' The Object coming from RunFunction is converted back to the field's type on this
            ' assignment.
            DALDATOR.MySettings.DllFormSettings.DiscoverSettings.bAutoSelectParameter = value
        End Set
    End Property

    Public Overrides ReadOnly Property MyText As String
        Get
            ' The menu text is the setting's field name exactly as written.
            Return "bAutoSelectParameter"
        End Get
    End Property


End Class
''' <summary>
''' Reads and writes DiscoverSettings.bAutoSelectSourceObject.
''' </summary>
<ToolboxItem(False)>
Public Class DeviceDiscoverMenuStripItemAutoSelectSourceObject
    Inherits DeviceDiscoverMenuStripItemBooleanSetting

    Sub New(ByVal parent As Control)
        MyBase.New(parent)
    End Sub


    Public Overrides Property SettingValue As Object
        Get
            Return DALDATOR.MySettings.DllFormSettings.DiscoverSettings.bAutoSelectSourceObject
        End Get
        Set(value As Object)
            DALDATOR.MySettings.DllFormSettings.DiscoverSettings.bAutoSelectSourceObject = value
        End Set
    End Property

    Public Overrides ReadOnly Property MyText As String
        Get
            Return "bAutoSelectSourceObject"
        End Get
    End Property

End Class
End Namespace
