' Click handler that adds one device entry with fixed arguments on port "COM5" to the form's
' device collection, then selects the collection's first device as the source object.
Namespace DALDATOR.Devices.Tools
<System.Drawing.ToolboxBitmap(GetType(System.Windows.Forms.Form))> _
Partial Public Class InfraPyr

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        DeviceControl1.Presentation.PresentedDeviceCollection.Add("COM5", "00", 19200, 1000, "", False, True, True, False)
        DeviceControl1.Presentation.PresentedDeviceCollection.SelectedSourceObject(False) = DeviceControl1.Presentation.PresentedDeviceCollection.FirstDevice
    End Sub

End Class
End Namespace
