' Supplies the command that asks a device whether a thermostat is available, and interprets the
' device's reply. Only ISR6 has such a command; other devices get an empty string.
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.Classes.Pyrometry
Imports DALDATOR.Framework.Core.Structures

Namespace Classes.Pyrometry
<System.ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))> _
<System.Diagnostics.DebuggerDisplay("{ToString}")> _
Public Class Thermostat

#Region "GetCMD_Read_Thermostat_Available"


    Public Shared Function GetCMD_Read_Thermostat_Available(vDevice As DALDATOR.Framework.Core.Enums.Devices) As String

        Select Case vDevice
            Case Devices.ISR6 : Return "KV8"
            Case Else
        End Select

        Return String.Empty

    End Function

    ''' <summary>
    ''' The function is declared As String, so the Boolean results come back as the text "True" or
    ''' "False". Only a reply whose first four characters are "0001" counts as available; a reply
    ''' shorter than four characters is compared whole and so never matches.
    ''' </summary>
    Public Shared Function Getvalue_Thermostat_Available(vDevice As DALDATOR.Framework.Core.Enums.Devices, vAnswer As String) As String

        If String.IsNullOrEmpty(vAnswer) Then
            Return False
        End If

        Return Left(vAnswer, 4) = "0001"

    End Function


#End Region


End Class
End Namespace
