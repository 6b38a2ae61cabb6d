' Builds an info panel for one driver file: a clickable label showing the INF name, date text and
' version, followed by one label per supported device. Device labels read SopportedDevices and
' SopportedDevicesPIDs at the same index, so both lists must have equal length.
Namespace Classes
Public Class DriverInfoScreen : Inherits TInfoScreen

    Private _driverFile As INTERFACEs.IDriverFile

#Region "Initialize"

    Public Sub New(ByVal driverFile As INTERFACEs.IDriverFile)
        Me.New()
        _driverFile = driverFile


        Me._labelEx_driverPath.Image = My.Resources.setup_16
        Me._labelEx_driverPath.Text = String.Format("{0}, {1}, {2}", driverFile.infFilename, driverFile.DriverDateText, driverFile.DriverVersion.ToString)
        Me._labelEx_driverPath.Tag = driverFile.infFilefullname
        Me._labelEx_driverPath.IsLink = True
        ' Detached so that it can be re-added, together with the device labels, in the chosen
        ' order.
        Me._labelEx_driverPath.Parent = Nothing

        Dim controlList As New List(Of Control)
        controlList.Add(Me._labelEx_driverPath)


        For n As Integer = 0 To driverFile.SopportedDevices.Count - 1
            Dim newLbl As New DALDATOR.Core.Classes.UsbLabel()
            ' A label shows the device's PID, or its 1-based position when it has none, for
            ' example '1234) Port' or '3) Port'.
            Dim ls As String = (n + 1)
            If (Not String.IsNullOrEmpty(driverFile.SopportedDevicesPIDs(n))) Then
                ls = driverFile.SopportedDevicesPIDs(n)
            End If
            newLbl.Text = String.Format("{0}) {1}", ls, driverFile.SopportedDevices(n), driverFile.SopportedDevicesPIDs(n))
            newLbl.Dock = DockStyle.Top
            newLbl.LeftSpaceOffset = 0
            newLbl.TextPaddingTop = 2
            newLbl.Is000DegreeTickVisible = True
            newLbl.Is090DegreeTickVisible = True
            ' Every label except the last shows the 270-degree tick.
            newLbl.Is270DegreeTickVisible = Not n = driverFile.SopportedDevices.Count - 1
            newLbl.BackColor = Me._labelEx_driverPath.BackColor

            controlList.Add(newLbl)
        Next

        ' Reversed because controls docked to the top that are added later are laid out above
        ' earlier ones; the reversal makes the docked controls appear top-down in list order, path
        ' label first.
        controlList.Reverse()
        For Each cont As Control In controlList
            Me.Controls.Add(cont)
        Next
    End Sub
    Public Sub New()
        InitializeComponent()
    End Sub
#End Region

#Region "Events"
    ''' <summary>
    ''' Opens the INF whose path is stored in Tag. Errors go to the device manager when a driver
    ''' file was given, otherwise to a message box.
    ''' </summary>
    Private Sub _labelEx_driverPath_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _labelEx_driverPath.Click
        Try
            Basics.StartExplorerByFile(CStr(Me._labelEx_driverPath.Tag))
        Catch ex As Exception
            If (Me._driverFile Is Nothing) Then
                MsgBox(ex.Message, MsgBoxStyle.Critical)
            Else
                Me._driverFile.DeviceManager.ShowException(ex)
            End If
        End Try
    End Sub
#End Region
End Class
End Namespace
