' Builds the device query for thermostat availability and reads its answer. Only ISR6 has a
' command, and an answer counts as available when it starts with 0001.
Imports System.ComponentModel


Namespace Classes.Pyrometry

    ''' <summary>Codewheel, Thermostat</summary>
    <DebuggerDisplay("{ToString}"), TypeConverter(GetType(ExpandableObjectConverter))> _
    Public Class Thermostat

        Public Shared Function GetCMD_Read_Thermostat_Available(vDevice As Enums.Devices) As String

            Select Case vDevice
                Case Enums.Devices.ISR6
                    Return "KV8"
                Case Else
            End Select
            Return String.Empty
        End Function

        ''' <summary>
        ''' Returns the Boolean result converted to text, "True" or "False"; an empty or missing
        ''' answer gives "False".
        ''' </summary>
        Public Shared Function Getvalue_Thermostat_Available(vDevice As Enums.Devices, vAnswer As String) As String

            If String.IsNullOrEmpty(vAnswer) Then
                Return False
            End If

            Return (Left(vAnswer, 4) = "0001")
        End Function
    End Class
End Namespace
