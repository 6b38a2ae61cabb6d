Imports DALDATOR.Core.Structures
Imports NUnit.Framework

''' <summary>
''' The USB device manager (018): devcon's answers as the device list reads them.
''' </summary>
<TestFixture>
Public Class DeviceManagerTests

    <Test>
    Public Sub DevconStatus_IsReadFromDevconsOutput()
        Dim running As New ExeDevconStatusCommand("USB\VID_0403&PID_6001\FT123456" & vbCrLf & "    Driver is running.")
        Assert.IsTrue(running.Presented)
        Assert.IsTrue(running.Enabled)

        Dim disabled As New ExeDevconStatusCommand("USB\VID_0403&PID_6001\FT123456" & vbCrLf & "    Device is disabled." & vbCrLf & "    The device has the following problem: 22")
        Assert.IsTrue(disabled.Presented)
        Assert.IsFalse(disabled.Enabled)
        Assert.AreEqual(22, disabled.ErrorCode)

        Dim absent As New ExeDevconStatusCommand("No matching devices found.")
        Assert.IsFalse(absent.Presented)
    End Sub

End Class
