' Driver record whose values come from a registry driver-info object rather than from parsing an
' INF file. Each overridden property reads that object and returns Nothing when IsNullRegistry
' reports it as null. Date and version text go through the same DeviceManger parsers that the INF
' reader uses. The INF name becomes a full path through AppendINF_DirToFile, and Installed only
' checks that this file exists.
Option Strict On
Imports DALDATOR.Core.Common
Imports DALDATOR.Core.Common.DeviceManager
Imports System.IO

Namespace Classes

    <System.Diagnostics.DebuggerDisplay("{ToString}")>
    Public Class DriverRegistry : Inherits Driverbase : Implements DALDATOR.Core.INTERFACEs.IDriverRegistry

        ''' <summary>
        ''' Source of every overridden value; set once by the constructor and dropped on Dispose.
        ''' </summary>
        Private _regUsbDriverInfo As Classes.UsbRegistryDriverInfo
#Region "CTOR"
        Public Sub New(ByVal deviceManager As DALDATOR.Core.INTERFACEs.IDeviceManager, ByVal regUsbDriverInfo As Classes.UsbRegistryDriverInfo)
            MyBase.New(deviceManager)
            Me._regUsbDriverInfo = regUsbDriverInfo
        End Sub

#End Region

#Region "Dispose"
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            Me._regUsbDriverInfo = Nothing
            MyBase.Dispose(disposing)

        End Sub
#End Region

#Region "Public Properties"

        Public ReadOnly Property RegUsbDriverInfo() As UsbRegistryDriverInfo Implements DALDATOR.Core.INTERFACEs.IDriverRegistry.RegUsbDriverInfo
            Get
                Return Me._regUsbDriverInfo
            End Get
        End Property
#End Region

#Region "Overrides Properties"
        Public Overrides ReadOnly Property Provider() As String
            Get
                If (Not Functions.DeviceManger.IsNullRegistry(Me.RegUsbDriverInfo)) Then
                    Return Me.RegUsbDriverInfo.ProviderName
                Else : Return Nothing
                End If
            End Get
        End Property

        ''' <summary>
        ''' Because Date is a value type, Return Nothing here yields the default Date value, not a
        ''' null reference.
        ''' </summary>
        Public Overrides ReadOnly Property DriverDate() As Date
            Get
                If (Not Functions.DeviceManger.IsNullRegistry(Me.RegUsbDriverInfo)) Then
                    Return Functions.DeviceManger.DateFromString(Me.RegUsbDriverInfo.DriverDate)
                Else : Return Nothing
                End If
            End Get
        End Property

        Public Overrides ReadOnly Property DriverVersion() As System.Version
            Get
                If (Not Functions.DeviceManger.IsNullRegistry(Me.RegUsbDriverInfo)) Then
                    Return Functions.DeviceManger.VersionFromString(Me.RegUsbDriverInfo.DriverVersion)
                Else : Return Nothing
                End If
            End Get
        End Property

        Public Overrides ReadOnly Property infFilename() As String
            Get
                If (Not Functions.DeviceManger.IsNullRegistry(Me.RegUsbDriverInfo)) Then
                    Return Me.RegUsbDriverInfo.InfPath
                Else : Return Nothing
                End If
            End Get
        End Property

        ''' <summary>
        ''' The registry's InfPath is treated as a name only; AppendINF_DirToFile supplies the INF
        ''' directory around it.
        ''' </summary>
        Public Overrides ReadOnly Property infFilefullname() As String
            Get
                If (Not String.IsNullOrEmpty(Me.infFilename)) Then
                    Return Functions.DeviceManger.AppendINF_DirToFile(Me.infFilename)
                Else : Return Nothing
                End If
            End Get
        End Property

        ''' <summary>
        ''' Installed means only that the INF file exists on disk. Without a path, File.Exists
        ''' receives Nothing and returns False.
        ''' </summary>
        Public Overrides ReadOnly Property Installed() As Boolean
            Get
                Return IO.File.Exists(Me.infFilefullname)
            End Get
        End Property

        Public Overrides ReadOnly Property IsTemplate() As Boolean
            Get
                Return False
            End Get
        End Property

#End Region


    End Class

End Namespace
