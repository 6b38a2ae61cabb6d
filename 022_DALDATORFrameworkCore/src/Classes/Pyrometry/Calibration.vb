Imports System.ComponentModel
Imports System.Diagnostics

Namespace Classes.Pyrometry
''' <summary>
''' The calibration commands are the same for every device. vDevice is not read, and the parameter
''' only keeps the signature in line with the other command builders.
''' </summary>
<TypeConverter(GetType(ExpandableObjectConverter))>
<DebuggerDisplay("{ToString}")>
Public Class Calibration

    ''' <summary>
    ''' command to get into calibration mode for all devices
    ''' </summary>
    ''' <param name="vDevice"></param>
    ''' <returns></returns>
    Public Shared Function GetCMD_Mode_CalibrationStart(vDevice As Enums.Devices) As String
        Return "KS"
    End Function

    ''' <summary>
    ''' command to move out of calibration mode for all devices
    ''' </summary>
    ''' <param name="vDevice"></param>
    ''' <returns></returns>
    Public Shared Function GetCMD_Mode_CalibrationEnd(vDevice As Enums.Devices) As String
        Return "KE"
    End Function

End Class
End Namespace
