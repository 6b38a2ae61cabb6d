Imports DALDATOR.Core.MODULEs.Debug
Imports DALDATOR.Core.INTERFACEs
Namespace Classes

    ''' <summary>
    ''' Treenode that has a reference to the following
    ''' </summary>
    ''' <remarks></remarks>
    Public Class DiscoverTreeNode
        Inherits System.Windows.Forms.TreeNode
        ''' <summary>
        ''' The port referenced by this node
        ''' </summary>
        ''' <remarks></remarks>
        Public WithEvents Port As IPORT

        ''' <summary>
        ''' The Param referenced by this node
        ''' </summary>
        ''' <remarks></remarks>
        Public WithEvents Param As IPARAM

        ''' <summary>
        ''' The device referenced by this node
        ''' </summary>
        ''' <remarks></remarks>
        Public WithEvents Device As IDevice

        ''' <summary>
        ''' Each constructor sets at most one of these flags. The parameterless constructor leaves
        ''' all three False.
        ''' </summary>
        Public IsPort As Boolean
        Public IsParam As Boolean
        Public IsDevice As Boolean
        Public SelectedSensornumber As Integer

        ''' <summary>
        ''' Initializes a new node
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()

        End Sub


        ''' <summary>
        ''' Initializes a new node that refers to a port
        ''' </summary>
        ''' <param name="port"></param>
        ''' <remarks></remarks>
        Public Sub New(ByVal port As IPORT)
            Me.Port = port
            IsPort = True

            ' -1 marks a port node, which has no sensor.
            SelectedSensornumber = -1
        End Sub

        ''' <summary>
        ''' Initializes a new node that refers to a device
        ''' </summary>
        ''' <param name="device"></param>
        ''' <remarks></remarks>
        Public Sub New(ByVal device As IDevice)
            ' A device node created without a sensor number uses sensor 0.
            Me.New(device, 0)
        End Sub

        ''' <summary>
        ''' Initializes a new treenode that refers to a device on a specific sensor
        ''' </summary>
        ''' <param name="device_sensor"></param>
        ''' <param name="nSensor"></param>
        ''' <remarks></remarks>
        Public Sub New(ByVal device_sensor As IDevice, ByVal nSensor As Integer)
            Me.Device = device_sensor
            ' The port is read once here, so device must not be Nothing. A later change of
            ' device.PORT is not reflected in this node.
            Me.Port = device_sensor.PORT
            IsDevice = True
            SelectedSensornumber = nSensor
        End Sub


        ''' <summary>
        ''' Initializes a new treenode that refers to a parameter on a specific sensor
        ''' </summary>
        ''' <param name="param">Param</param>
        ''' <param name="nSensor">Sensornumber on which the Parameter is selected</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal param As IPARAM, ByVal nSensor As Integer)
            Me.Param = param
            ' param.Device must not be Nothing, since its PORT is read next.
            Me.Device = param.Device
            Me.Port = param.Device.PORT
            IsParam = True
            SelectedSensornumber = nSensor
        End Sub


        ''' <summary>
        ''' Shadows only applies through a DiscoverTreeNode reference. Through a TreeNode reference
        ''' the base Text is used, which behaves the same.
        ''' </summary>
        Public Shadows Property Text() As String
            Get
                Return MyBase.Text
            End Get
            Set(ByVal value As String)
                MyBase.Text = value
            End Set
        End Property
    End Class

End Namespace
