' Holds the connection settings of one device: an address string, a baud rate and a terminal
' object, each exposed read-only with a separate setter. The constructors and CopySettings go
' through the overridable SetAddress, SetBaudrate and SetTerminal, while SetSettings writes the
' fields directly. XmlAddress and XmlBaudrate give a read/write pair for two of the values, and
' ToString formats all three into one line.
Namespace Classes
    <Diagnostics.DebuggerDisplay("{ToString}")>
    <ComponentModel.TypeConverter(GetType(ComponentModel.ExpandableObjectConverter)), Diagnostics.DebuggerNonUserCode()>
    Public Class DALDATORDeviceSettingsClass
        Inherits DALDATORBaseClassEx
        Implements INTERFACEs.IDeviceSettings

#Region "Construct"
        Sub New()
            MyBase.New(True)
            Call New_Xml()
        End Sub
        ''' <summary>
        ''' The setters are overridable and are called from the constructor, so a derived override
        ''' runs before the derived constructor body has set anything.
        ''' </summary>
        Sub New(ByVal vAddress As String, vBaudrate As Integer)
            MyBase.New(True)
            Me.SetAddress(vAddress)
            Me.SetBaudrate(vBaudrate)
        End Sub
        Sub New(ByVal vAddress As String, vBaudrate As Integer, vTerminal As Obsolete.INTERFACEs.ITerminal)
            MyBase.New(True)
            Me.SetAddress(vAddress)
            Me.SetBaudrate(vBaudrate)
            Me.SetTerminal(vTerminal)
        End Sub
#End Region

#Region "IDeviceSettings"
        Public Overridable Sub SetSettingsImpl(ByVal value As INTERFACEs.IDeviceSettings) Implements INTERFACEs.IDeviceSettings.SetSettingsImpl
        End Sub
        ''' <summary>
        ''' Copies the three values from vSettings through the overridable setters. The terminal is
        ''' copied by reference, so both objects then share one terminal instance. A Nothing
        ''' argument throws on the first property read.
        ''' </summary>
        Public Overridable Sub CopySettings(ByVal vSettings As INTERFACEs.IDeviceSettings) Implements INTERFACEs.IDeviceSettings.CopySettings
            Me.SetAddress(vSettings.Address)
            Me.SetBaudrate(vSettings.Baudrate)
            Me.SetTerminal(vSettings.Terminal)
        End Sub
        Public Overridable Sub SetAddress(Value As String) Implements INTERFACEs.IDeviceSettings.SetAddress
            Me._vAddress = Value
        End Sub
        Public Overridable Sub SetBaudrate(Value As Integer) Implements INTERFACEs.IDeviceSettings.SetBaudrate
            Me._vBaudrate = Value
        End Sub
        ''' <summary>
        ''' Assigns the fields directly, so overrides of SetTerminal, SetAddress and SetBaudrate are
        ''' not called here, unlike in CopySettings and the constructors.
        ''' </summary>
        Public Overridable Sub SetSettings(vTerminal As Obsolete.INTERFACEs.ITerminal, vAddress As String, vBaudrate As Integer) Implements INTERFACEs.IDeviceSettings.SetSettings
            Me._vTerminal = vTerminal
            Me._vAddress = vAddress
            Me._vBaudrate = vBaudrate
        End Sub
        Public Overridable Sub SetTerminal(Value As Obsolete.INTERFACEs.ITerminal) Implements INTERFACEs.IDeviceSettings.SetTerminal
            Me._vTerminal = Value
        End Sub

        Private _vAddress As String
        Private _vBaudrate As Integer
        Private _vTerminal As Obsolete.INTERFACEs.ITerminal
        Public Shadows ReadOnly Property IsDisposed() As Boolean
            Get
                Return MyBase.IsDisposed
            End Get
        End Property
        Public Overridable ReadOnly Property Address() As String Implements INTERFACEs.IDeviceSettings.Address
            Get
                Return Me._vAddress
            End Get
        End Property
        Public Overridable ReadOnly Property Baudrate() As Integer Implements INTERFACEs.IDeviceSettings.Baudrate
            Get
                Return Me._vBaudrate
            End Get
        End Property
        Public Overridable ReadOnly Property Terminal() As Obsolete.INTERFACEs.ITerminal Implements INTERFACEs.IDeviceSettings.Terminal
            Get
                Return Me._vTerminal
            End Get
        End Property

        ''' <summary>
        ''' Checks the base IsDisposed first, so the Xml teardown and the base Dispose are skipped
        ''' once the base reports disposal.
        ''' </summary>
        Public Overrides Sub Dispose() Implements INTERFACEs.IDeviceSettings.Dispose
            If Me.IsDisposed Then Return

            Call Me.Dispose_Xml()

            MyBase.Dispose()
        End Sub

        ''' <summary>
        ''' Fills the placeholders in order: Terminal, then Address, then Baudrate. Text inserted
        ''' earlier that contains a later placeholder word is replaced too. Example: no terminal, an
        ''' empty address and 9600 give (Terminal=Nothing; Address=""; 9600Bd).
        ''' </summary>
        Public Overrides Function ToString() As String
            Dim StringRepresentation As String = "(Terminal; Address; BaudrateBd)"
            If Terminal IsNot Nothing Then
                StringRepresentation = StringRepresentation.Replace("Terminal", Terminal.ToString)
            Else
                StringRepresentation = StringRepresentation.Replace("Terminal", "Terminal=Nothing")
            End If
            If Not String.IsNullOrEmpty(Address) Then
                StringRepresentation = StringRepresentation.Replace("Address", Address)
            Else
                StringRepresentation = StringRepresentation.Replace("Address", "Address=""""")
            End If
            StringRepresentation = StringRepresentation.Replace("Baudrate", Baudrate)
            Return StringRepresentation
        End Function
#End Region

#Region "Xml"
        Private Sub New_Xml()
        End Sub

        Private Sub Dispose_Xml()
        End Sub

        ''' <summary>
        ''' Read/write mirrors of the read-only Address and Baudrate, routed through the overridable
        ''' setters; the terminal has no such mirror.
        ''' </summary>
        Overridable Property XmlAddress() As String
            Get
                Return Me.Address
            End Get
            Set(value As String)
                Me.SetAddress(value)
            End Set
        End Property
        Overridable Property XmlBaudrate() As Integer
            Get
                Return Me.Baudrate
            End Get
            Set(value As Integer)
                Me.SetBaudrate(value)
            End Set
        End Property
#End Region

    End Class
End Namespace
