' Builds a menu item whose drop-down lists one checkable child for each value of the enum type
' T_enum, and binds the choice to one enum property of a settings object. The public constructor
' creates the parent item: it marks itself with the sentinel -1 and adds one child per enum value
' through the second constructor. Each child stores its own value and the same property name. When
' the drop-down opens, the parent and then every child copy the current ToolSettings into a
' private field, and the bound property is read and written through that copy. Clicking a child
' writes its value; clicking the parent writes nothing.
Imports System.ComponentModel
Imports System.Windows.Forms
Imports DALDATOR.API.Parameter

Namespace DALDATOR.Devices.Forms.MenuStrip
<ToolboxItem(False)>
Public Class DeviceMenuStripItemEnum(Of T_ToolSettings, T_enum)
    Inherits DeviceToolStripMenuItemSettingType(Of T_ToolSettings)

    ''' <summary>
    ''' Holds -1 on the parent item, which RunFunction, MyText and IsChecked test for, and an enum
    ''' value on each child.
    ''' </summary>
    Private _enumValue As T_enum
    ''' <summary>
    ''' Copy of ToolSettings taken in UpdatePresentation; ToolSettingsPropertyValue reads and writes
    ''' through it.
    ''' </summary>
    Private _toolSettingsValue As T_ToolSettings

    Private Property Helper_Enum As Object
        Get
            Return _enumValue
        End Get
        Set(value As Object)
            _enumValue = value
        End Set
    End Property
    Private ReadOnly Property Helper_EnumType As Type
        Get
            Return _enumValue.GetType
        End Get
    End Property
    ''' <summary>
    ''' Shadows the base member so this class works on its own Object-typed copy; it is Nothing
    ''' until UpdatePresentation has run.
    ''' </summary>
    Private Shadows Property MySettings As Object
        Get
            Return _toolSettingsValue
        End Get
        Set(value As Object)
            _toolSettingsValue = value
        End Set
    End Property

    ''' <summary>
    ''' mainitemtext names the settings property and is passed to every child, so all of them bind
    ''' to the same property.
    ''' </summary>
    Public Sub New(ByVal parent As Control, ByVal mainitemtext As String)
        MyBase.New(parent)
        Helper_Enum = -1
        _mainitemtext = mainitemtext

        ' Adds one child per value returned by Enum.GetValues, in the order it returns them.
        For Each e As T_enum In [Enum].GetValues(Helper_EnumType)
            Me.DropDownItems.Add(New DeviceMenuStripItemEnum(Of T_ToolSettings, T_enum)(parent, e, mainitemtext))
        Next
    End Sub
    Public Overrides Sub UpdatePresentation()
        ' Refreshes the copy before the base update, so IsChecked and MyText see the current
        ' settings.
        Me.MySettings = Me.ToolSettings
        MyBase.UpdatePresentation()
    End Sub

    Friend _mainitemtext As String
    ''' <summary>
    ''' Adds no drop-down items, so every child is a leaf.
    ''' </summary>
    Sub New(ByVal parent As Control, ByVal T As T_enum, ByVal subitemtext As String)
        MyBase.New(parent)
        _enumValue = T
        _mainitemtext = subitemtext
    End Sub
    Protected Overrides Sub OnDropDownOpened(e As EventArgs)
        MyBase.OnDropDownOpened(e)
        Me.UpdatePresentation()
        ' Each drop-down item is cast to this type, so only children of this type may be added to
        ' the drop-down.
        For Each i As DeviceMenuStripItemEnum(Of T_ToolSettings, T_enum) In Me.DropDownItems
            i.UpdatePresentation()
        Next
    End Sub
    Overrides Sub RunFunction()
        ' The parent item only opens its drop-down, so nothing is written for the sentinel.
        If Helper_Enum = -1 Then

        Else
            ToolSettingsPropertyValue = Helper_Enum
        End If
    End Sub

    Public Overrides ReadOnly Property IsVisible As Boolean
        Get
            If Not MyBase.IsVisible Then Return False


            Return True
        End Get
    End Property
    Public Overrides ReadOnly Property IsEnabled As Boolean
        Get
            If Not MyBase.IsEnabled Then Return False

            Return True
        End Get
    End Property
    Public Overrides ReadOnly Property IsChecked As Boolean
        Get
            ' A child is checked exactly when its own value equals the current property value.
            Return Helper_Enum = ToolSettingsPropertyValue
        End Get
    End Property

    Public Overridable Property ToolSettingsPropertyValue As T_enum
        Get
            ' Dispatches on the property name given at construction. Because MySettings is Object,
            ' the property is resolved at run time on whichever settings object was copied in.
            Select Case _mainitemtext
                Case "ShowOption" 'Device Parameter List
                    Return MySettings.ShowOption
                Case "PresentedParameterProperty" 'Parameter
                    Return MySettings.PresentedParameterProperty
                Case "InsertControlMode"
                    Return MySettings.InsertControlMode

                ' Unknown names read as Nothing but throw NotImplementedException on write, so a
                ' new bound property needs a case in both the getter and the setter.
                Case Else

                    Return Nothing
            End Select

        End Get
        Set(value As T_enum)
            Select Case _mainitemtext
                Case "ShowOption" 'Device Parameter List
                    MySettings.ShowOption = value
                Case "PresentedParameterProperty" 'Parameter
                    MySettings.PresentedParameterProperty = value
                Case "InsertControlMode"
                    MySettings.InsertControlMode = value
                Case Else
                    Throw New NotImplementedException

            End Select
        End Set
    End Property

    Public Overrides ReadOnly Property MyText As String
        Get
            ' Example: the ShowOption parent shows "ShowOption", a parent with an empty name shows
            ' "Show", and a child shows its enum member's name.
            If Helper_Enum = -1 Then
                If Not String.IsNullOrEmpty(_mainitemtext) Then Return _mainitemtext
                Return "Show"
            Else
                Return Helper_Enum.ToString
            End If
        End Get
    End Property

End Class
''' <summary>
''' Context menu for a device parameter list holding the ShowOption enum item; the field keeps the
''' item that AddMenuItem returns.
''' </summary>
<ToolboxItem(False)>
Public Class DeviceParameterListMenuStripContext
    Inherits DeviceContextMenuStrip


    Public ReadOnly DeviceParameterListMenuStripItemShowOption As DeviceParameterListMenuStripItemShowOption
    Public Sub New(ByVal parent As Control)
        Me.DeviceParameterListMenuStripItemShowOption = AddMenuItem(New DeviceParameterListMenuStripItemShowOption(parent))
    End Sub


End Class
''' <summary>
''' Enum menu bound to the ShowOption property of DeviceParameterListSettings, with one child per
''' DeviceParameterListToolShowOption value.
''' </summary>
<ToolboxItem(False)>
Public Class DeviceParameterListMenuStripItemShowOption
    Inherits DeviceMenuStripItemEnum(Of Settings.DeviceParameterListSettings, Settings.DeviceParameterListToolShowOption)

    Public Sub New(ByVal parent As Control)
        MyBase.New(parent, "ShowOption")
    End Sub
End Class
End Namespace
