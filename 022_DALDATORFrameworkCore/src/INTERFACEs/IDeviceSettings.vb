' Declares the contract for an object that holds an address string, a baud rate and a terminal
' object. IDeviceSettingsProperty gives read access to them, and IDeviceSettings adds setters,
' bulk copy and disposal.
Option Explicit On
Option Infer On

Imports System.Drawing.Imaging
Imports System.ComponentModel
Imports System.Windows.Forms

Imports DALDATOR.Framework.Core.EventArgs
Imports DALDATOR.Framework.Core.Enums

Namespace INTERFACEs
Public Interface IDeviceSettings
    Inherits IDeviceSettingsProperty, IDisposable

    Sub SetSettingsImpl(ByVal value As IDeviceSettings)

    ''' <summary>
    ''' Sets all three values in one call. The parameters line up with the Terminal, Address and
    ''' Baudrate properties.
    ''' </summary>
    Sub SetSettings(ByVal vTerminal As Core.Obsolete.INTERFACEs.ITerminal,
                    ByVal vAddress As String,
                    ByVal vBaudrate As Int32)

    Sub CopySettings(ByVal value As IDeviceSettings)

    Sub SetTerminal(ByVal value As Core.Obsolete.INTERFACEs.ITerminal)

    Sub SetAddress(ByVal value As String)

    Sub SetBaudrate(ByVal value As Int32)

End Interface

Public Interface IDeviceSettingsProperty

    ReadOnly Property Address As String

    ReadOnly Property Baudrate As Int32

    ReadOnly Property Terminal As Core.Obsolete.INTERFACEs.ITerminal

End Interface
End Namespace
