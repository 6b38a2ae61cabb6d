' Carries the current port, device, parameter, panel and sensor number so that a handler can load
' parameters or open the parameter dialog. Each constructor fills the selection from a different
' starting point. Both public methods go through paramLoadcore, which first sets up the panel's
' list of special parameters.
Namespace EventArgs
Public Class LoadParameterRequiredEventArgs
    Inherits System.EventArgs

    Public SelectedSensornumber As Integer
    Public SelectedPort As DALDATOR.Core.INTERFACEs.IPORT
    Public SelectedDevice As DALDATOR.Core.INTERFACEs.IDevice
    Public SelectedParam As DALDATOR.Core.INTERFACEs.IPARAM
    Public SelectedParamPanel As DALDATOR.Core.INTERFACEs.IParamPanel

    ''' <summary>
    ''' selectedPort must not be Nothing. If it has no ParamDevice, SelectedDevice stays Nothing and
    ''' both load methods do nothing.
    ''' </summary>
    Public Sub New(ByVal selectedPort As DALDATOR.Core.INTERFACEs.IPORT)
        Me.SelectedPort = selectedPort
        If selectedPort.ParamDevice IsNot Nothing Then
            Me.SelectedDevice = selectedPort.ParamDevice
            Me.SelectedParamPanel = selectedPort.ParamDevice.ParamPanel
        End If
        Me.SelectedSensornumber = 0
    End Sub

    ''' <summary>
    ''' SelectedPort stays Nothing here.
    ''' </summary>
    Public Sub New(ByVal selectedDevice As DALDATOR.Core.INTERFACEs.IDevice, ByVal selectedSensornumber As Integer)
        Me.SelectedDevice = selectedDevice
        Me.SelectedParamPanel = selectedDevice.ParamPanel
        Me.SelectedSensornumber = selectedSensornumber
    End Sub

    ''' <summary>
    ''' The parameter and its Device must both be non-Nothing.
    ''' </summary>
    Public Sub New(ByVal selectedParam As DALDATOR.Core.INTERFACEs.IPARAM, ByVal selectedSensornumber As Integer)
        Me.SelectedParam = selectedParam
        Me.SelectedDevice = selectedParam.Device
        Me.SelectedParamPanel = selectedParam.Device.ParamPanel
        Me.SelectedSensornumber = selectedSensornumber
    End Sub

    Public Sub LoadParameters()
        paramLoadcore(False)
    End Sub

    Public Sub ShowParameterDialog()
        paramLoadcore(True)
    End Sub

    ''' <summary>
    ''' Returns without action when no device is selected.
    ''' </summary>
    Private Sub paramLoadcore(ByVal bShowDialog As Boolean)
        If SelectedDevice Is Nothing Then
            Return
        End If

        ' Cleared on every call so that a parameter from an earlier request is not loaded again.
        ' When SelectedParam is set, it is the only entry.
        SelectedParamPanel.SpecialParamToLoad.Clear()
        If SelectedParam IsNot Nothing Then
            SelectedParamPanel.SpecialParamToLoad.Add(SelectedParam)
        End If

        If bShowDialog Then
            ' The dialog path goes through the device. The load path uses the device's own
            ' ParamPanel, not the public SelectedParamPanel field.
            SelectedDevice.ShowParamDialog(SelectedSensornumber)
        Else
            SelectedDevice.ParamPanel.LoadParameters(SelectedSensornumber)
        End If
    End Sub

End Class
End Namespace
