' Supplies the command strings that start and end a pyrometer's calibration mode.
Option Explicit On
Option Strict On

Imports System.ComponentModel
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.Enums

Namespace Classes.Pyrometry
    <DebuggerDisplay("{ToString}")> _
    <TypeConverter(GetType(ExpandableObjectConverter))> _
    Public Class Calibration

#Region "Mode Calibration Start"

        Public Shared Function GetCMD_Mode_CalibrationStart(ByVal vDevice As Devices) As String
            ' The device argument is not consulted, so every device gets KS.
            GetCMD_Mode_CalibrationStart = "KS"
        End Function
#End Region

#Region "Mode Calibration End"

        Public Shared Function GetCMD_Mode_CalibrationEnd(ByVal vDevice As Devices) As String
            ' This is likewise fixed: KE is returned for every device.
            GetCMD_Mode_CalibrationEnd = "KE"
        End Function
#End Region

    End Class
End Namespace
