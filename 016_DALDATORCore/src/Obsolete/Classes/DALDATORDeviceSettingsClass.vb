Imports DALDATOR.Core.Classes

Namespace Obsolete.Classes
''' <summary>
''' Settings of a device
''' </summary>
<System.ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter)), System.Diagnostics.DebuggerDisplay("{ToString}"), System.Diagnostics.DebuggerNonUserCode()> _
Public Class DALDATORDeviceSettingsClass
    Inherits DALDATORBaseClassEx
    Implements INTERFACEs.IDeviceSettings


#Region "Variables"

    Private _vAddress As String
    Private _vBaudrate As Integer
    Private _vTerminal As INTERFACEs.ITerminal

#End Region

#Region "CtrlCreate"

    ''' <summary>
    ''' Initialization
    ''' </summary>
    Public Sub New()
        MyBase.New(True)

        ' Only the parameterless constructor calls New_Xml. The other constructors skip it.
        New_Xml()
    End Sub

    ''' <summary>
    ''' Sets the address and the baudrate of the Device
    ''' </summary>
    Sub New(ByVal vAddress As String, ByVal vBaudrate As Integer)
        MyBase.New(True)

        ' Goes through the Overridable setters, so a subclass override runs here before the
        ' subclass constructor body has run.
        Me.SetAddress(vAddress)
        Me.SetBaudrate(vBaudrate)
    End Sub

    ''' <summary>
    ''' Sets the terminal, address and the baudrate of the Device
    ''' </summary>
    Sub New(ByVal vAddress As String, ByVal vBaudrate As Integer, ByVal vTerminal As INTERFACEs.ITerminal)
        MyBase.New(True)

        Me.SetAddress(vAddress)
        Me.SetBaudrate(vBaudrate)
        ' The two-argument constructor leaves Terminal as Nothing. This one sets all three
        ' settings.
        Me.SetTerminal(vTerminal)
    End Sub


#End Region

#Region "SetMethods"

    ''' <summary>
    ''' Sets the settings of this device
    ''' </summary>
    Overridable Sub SetSettingsImpl(ByVal value As INTERFACEs.IDeviceSettings) Implements INTERFACEs.IDeviceSettings.SetSettingsImpl

    End Sub

    ''' <summary>
    ''' Kopiert alle relevanten einstellungen der Übergebenen Objekts
    ''' </summary>
    Overridable Sub CopySettings(ByVal vSettings As INTERFACEs.IDeviceSettings) Implements INTERFACEs.IDeviceSettings.CopySettings
        ' vSettings must not be Nothing. Each value goes through its Overridable setter, in the
        ' order address, baudrate, terminal.
        Me.SetAddress(vSettings.Address)
        Me.SetBaudrate(vSettings.Baudrate)
        Me.SetTerminal(vSettings.Terminal)
    End Sub

    ''' <summary>
    ''' Sets the address of the device
    ''' </summary>
    Overridable Sub SetAddress(ByVal Value As String) Implements INTERFACEs.IDeviceSettings.SetAddress
        _vAddress = Value
    End Sub

    ''' <summary>
    ''' lets the user to set the baudrate of the device
    ''' </summary>
    Overridable Sub SetBaudrate(ByVal Value As Integer) Implements INTERFACEs.IDeviceSettings.SetBaudrate
        _vBaudrate = Value
    End Sub

    ''' <summary>
    '''sets the Terminal, address and baudrate for communication with the device
    ''' </summary>
    Overridable Sub SetSettings(ByVal vTerminal As INTERFACEs.ITerminal, ByVal vAddress As String, ByVal vBaudrate As Integer) Implements INTERFACEs.IDeviceSettings.SetSettings
        ' Assigns the fields directly, so overrides of SetAddress, SetBaudrate and SetTerminal do
        ' not run on this path.
        _vTerminal = vTerminal
        _vAddress = vAddress
        _vBaudrate = vBaudrate
    End Sub

    ''' <summary>
    ''' Sets the terminal, used to communicate with the device
    ''' </summary>
    Overridable Sub SetTerminal(ByVal Value As INTERFACEs.ITerminal) Implements INTERFACEs.IDeviceSettings.SetTerminal
        _vTerminal = Value
    End Sub
#End Region

#Region "Properties"

    ''' <summary>
    ''' gets Device Address
    ''' </summary>
    Overridable ReadOnly Property Address() As String Implements INTERFACEs.IDeviceSettings.Address
        Get
            Return _vAddress
        End Get
    End Property

    ''' <summary>
    ''' gets Device baudrate
    ''' </summary>
    Overridable ReadOnly Property Baudrate() As Integer Implements INTERFACEs.IDeviceSettings.Baudrate
        Get
            Return _vBaudrate
        End Get
    End Property

    ''' <summary>
    ''' gets Device terminal
    ''' </summary>
    Overridable ReadOnly Property Terminal() As INTERFACEs.ITerminal Implements INTERFACEs.IDeviceSettings.Terminal
        Get
            Return _vTerminal
        End Get
    End Property


#End Region

#Region "Dispose"

    ''' <summary>
    ''' Shadows hides the base member only when called through this type. Both return
    ''' MyBase.IsDisposed, so the value is the same either way.
    ''' </summary>
    Shadows ReadOnly Property IsDisposed() As Boolean
        Get
            Return MyBase.IsDisposed
        End Get
    End Property

#End Region



#Region "ToString"

    ''' <summary>
    ''' Fills a template by text replacement. For no terminal, an empty address and 9600 the result
    ''' is (Terminal=Nothing; Address=""; 9600Bd). Each Replace acts on the whole string built so
    ''' far, so terminal text that contains the word Address or Baudrate is replaced too.
    ''' </summary>
    Overrides Overloads Function ToString() As String
        Dim sRet As String = "(Terminal; Address; BaudrateBd)"

        If Terminal IsNot Nothing Then
            sRet = sRet.Replace("Terminal", Terminal.ToString)
        Else
            sRet = sRet.Replace("Terminal", "Terminal=Nothing")
        End If

        If Not String.IsNullOrEmpty(Address) Then
            sRet = sRet.Replace("Address", Address)
        Else
            sRet = sRet.Replace("Address", "Address=""""")
        End If
        ' The Integer baudrate is converted to a string implicitly here.
        sRet = sRet.Replace("Baudrate", Baudrate)

        Return sRet
    End Function

#End Region


#Region "Call INTERFACE functions"

#Region "Dispose"

    ''' <summary>
    ''' Dispose the object
    ''' </summary>
    Public Overrides Sub Dispose()
        ' Returns early once IsDisposed is True, so a repeated Dispose call does not run
        ' Dispose_Xml or the base Dispose again.
        If Me.IsDisposed Then Exit Sub

        Dispose_Xml()

        MyBase.Dispose()
    End Sub

#End Region

#End Region

#Region "Xml Report"

    Private Sub New_Xml()

    End Sub

    Private Sub Dispose_Xml()

    End Sub

#Region "Properties"

    ''' <summary>
    ''' Mirrors Address, and writes go through SetAddress so any override still applies.
    ''' </summary>
    Overridable Property XmlAddress As String
        Get
            Return Address
        End Get
        Set(value As String)
            SetAddress(value)
        End Set
    End Property


    ''' <summary>
    ''' Mirrors Baudrate, and writes go through SetBaudrate so any override still applies.
    ''' </summary>
    Overridable Property XmlBaudrate As Integer
        Get
            Return Baudrate
        End Get
        Set(value As Integer)
            SetBaudrate(value)
        End Set
    End Property


#End Region


#End Region

End Class
End Namespace
