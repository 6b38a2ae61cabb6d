' Sets the contract for a panel that loads a group of device parameters, either for all of them or
' for one sensor number, with a bExitOnParamLoadFailed flag on two overloads. Progress is reported
' through begin, progress and completed events. The begin event passes CancelEventArgs, which lets
' a handler ask for the load to be cancelled. ToControl returns the panel as a Windows Forms
' control, and SpecialParamToLoad holds a ParamCollection.
Imports System.Windows.Forms.Control
Imports DALDATOR.Core.Structures

Namespace INTERFACEs
Public Interface IParamPanel
#Region " PROPERTIES"
#End Region

#Region " METHODS "
    Overloads Function LoadParameters() As PortResponse
    Overloads Function LoadParameters(ByVal sensornumber As Integer) As PortResponse
    Overloads Function LoadParameters(ByVal bExitOnParamLoadFailed As Boolean) As PortResponse
    Overloads Function LoadParameters(ByVal sensornumber As Integer, ByVal bExitOnParamLoadFailed As Boolean) As PortResponse

    Sub CloseParameters()
#End Region

#Region " EVENTS "
    Event LoadParametersProgress(ByVal sender As Object, ByVal e As System.EventArgs)
    Event LoadParametersBegin(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
    Event LoadParametersCompleted(ByVal sender As Object, ByVal e As System.EventArgs)
#End Region

    ReadOnly Property LoadRequired() As Boolean
    ReadOnly Property LoadRunning() As Boolean

    ReadOnly Property ToControl() As System.Windows.Forms.Control

    Property Device() As IDevice
    Property SpecialParamToLoad() As Classes.ParamCollection
End Interface
End Namespace
