' Holds the connection settings of a device (an address string, a baud rate and a terminal) on top
' of the error and dispose forwarding inherited from DALDATORBaseClassEx. Every constructor passes
' True to the base, so the inner base object is linked to this instance. Values reach the fields
' through overridable setters, except in SetSettings, which writes the fields directly. The Xml
' properties give read-write access over the same setters, and ToString renders all three values
' on one line.
Imports DALDATOR.Framework.Core.INTERFACEs

Namespace Classes
''' <summary>
''' DALDATORSettings
''' </summary>
<System.Diagnostics.DebuggerNonUserCode()>
<System.Diagnostics.DebuggerDisplay("{ToString}")>
<System.ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))>
Public Class DALDATORDeviceSettingsClass
    Inherits DALDATORBaseClassEx
    Implements IDeviceSettings

#Region "Create"

    ''' <summary>
    ''' Leaves address Nothing, baud rate 0 and terminal Nothing; values are assigned afterwards,
    ''' for example through the Xml properties.
    ''' </summary>
    Public Sub New()
        MyBase.New(True)
        New_Xml()
    End Sub

    ''' <summary>
    ''' Terminal stays Nothing until SetTerminal, SetSettings or CopySettings supplies one.
    ''' </summary>
    Public Sub New(ByVal vAddress As String,
                   ByVal vBaudrate As Integer)
        MyBase.New(True)
        SetAddress(vAddress)
        SetBaudrate(vBaudrate)
    End Sub

    Public Sub New(ByVal vAddress As String,
                   ByVal vBaudrate As Integer,
                   ByVal vTerminal As DALDATOR.Framework.Core.Obsolete.INTERFACEs.ITerminal)
        MyBase.New(True)
        SetAddress(vAddress)
        SetBaudrate(vBaudrate)
        SetTerminal(vTerminal)
    End Sub

#End Region

#Region "Set"

    Public Overridable Sub SetSettingsImpl(value As IDeviceSettings) Implements IDeviceSettings.SetSettingsImpl

    End Sub

    ''' <summary>
    ''' Goes through the three overridable setters, so derived overrides see each copied value.
    ''' vSettings must not be Nothing, because its properties are read without a check.
    ''' </summary>
    Public Overridable Sub CopySettings(ByVal vSettings As IDeviceSettings) Implements IDeviceSettings.CopySettings
        SetAddress(vSettings.Address)
        SetBaudrate(vSettings.Baudrate)
        SetTerminal(vSettings.Terminal)
    End Sub

#Region "SetAddress"

    Public Overridable Sub SetAddress(ByVal Value As String) Implements IDeviceSettings.SetAddress
        _vAddress = Value
    End Sub

#End Region

#Region "SetBaudrate"

    Public Overridable Sub SetBaudrate(ByVal Value As Integer) Implements IDeviceSettings.SetBaudrate
        _vBaudrate = Value
    End Sub

#End Region

#Region "SetSettings"

    ''' <summary>
    ''' Unlike CopySettings and the constructors, this writes the fields directly, so overrides of
    ''' SetAddress, SetBaudrate and SetTerminal are not invoked.
    ''' </summary>
    Public Overridable Sub SetSettings(ByVal vTerminal As DALDATOR.Framework.Core.Obsolete.INTERFACEs.ITerminal,
                                       ByVal vAddress As String,
                                       ByVal vBaudrate As Integer) Implements IDeviceSettings.SetSettings
        _vTerminal = vTerminal
        _vAddress = vAddress
        _vBaudrate = vBaudrate
    End Sub

#End Region

#Region "SetTerminal"

    Public Overridable Sub SetTerminal(ByVal Value As DALDATOR.Framework.Core.Obsolete.INTERFACEs.ITerminal) Implements IDeviceSettings.SetTerminal
        _vTerminal = Value
    End Sub

#End Region

#End Region

#Region "Get"

#Region "GetAddress"

    Private _vAddress As String

    Public Overridable ReadOnly Property Address() As String Implements IDeviceSettings.Address
        Get
            Return _vAddress
        End Get
    End Property

#End Region

#Region "GetBaudrate"

    Private _vBaudrate As Integer

    Public Overridable ReadOnly Property Baudrate() As Integer Implements IDeviceSettings.Baudrate
        Get
            Return _vBaudrate
        End Get
    End Property

#End Region

#Region "GetTerminal"

    Private _vTerminal As DALDATOR.Framework.Core.Obsolete.INTERFACEs.ITerminal

    Public Overridable ReadOnly Property Terminal() As DALDATOR.Framework.Core.Obsolete.INTERFACEs.ITerminal Implements IDeviceSettings.Terminal
        Get
            Return _vTerminal
        End Get
    End Property

#End Region

#End Region

#Region "Destroy"

    ''' <summary>
    ''' A caller holding this object as DALDATORBaseClassEx reaches the base property instead. Both
    ''' return the same state.
    ''' </summary>
    Public Shadows ReadOnly Property IsDisposed() As Boolean
        Get
            Return MyBase.IsDisposed
        End Get
    End Property

    ''' <summary>
    ''' Returns early once IsDisposed reports True, which also covers a missing inner object.
    ''' Otherwise the Xml part is torn down before the base disposes the inner object.
    ''' </summary>
    Public Overrides Sub Dispose()
        If IsDisposed Then
            Exit Sub
        End If
        Dispose_Xml()
        MyBase.Dispose()
    End Sub

#End Region

#Region "toString"

    ''' <summary>
    ''' Fills placeholders in a fixed template by text replacement. For example, no terminal,
    ''' address "A1" and 9600 give "(Terminal=Nothing; A1; 9600Bd)", and an empty address shows as
    ''' Address="".
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim vresult As String = "(Terminal; Address; BaudrateBd)"
        If Terminal IsNot Nothing Then
            vresult = vresult.Replace("Terminal", Terminal.ToString)
        Else
            vresult = vresult.Replace("Terminal", "Terminal=Nothing")
        End If
        If Not String.IsNullOrEmpty(Address) Then
            vresult = vresult.Replace("Address", Address)
        Else
            vresult = vresult.Replace("Address", "Address=""""")
        End If
        vresult = vresult.Replace("Baudrate", CStr(Baudrate))
        Return vresult
    End Function

#End Region

#Region "xml"

#Region "Create"

    Private Sub New_Xml()
    End Sub

#End Region

#Region "Destruct"

    Private Sub Dispose_Xml()
    End Sub

#End Region

    ''' <summary>
    ''' Read-write wrapper over Address, routed through SetAddress, giving a settable property where
    ''' Address itself is read-only. XmlBaudrate does the same for Baudrate; the terminal has no
    ''' such pair.
    ''' </summary>
    Public Overridable Property XmlAddress() As String
        Get
            Return Address
        End Get
        Set(ByVal value As String)
            SetAddress(value)
        End Set
    End Property

    Public Overridable Property XmlBaudrate() As Integer
        Get
            Return Baudrate
        End Get
        Set(ByVal value As Integer)
            SetBaudrate(value)
        End Set
    End Property

#End Region

End Class
End Namespace
