Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Obsolete.Enums
Imports Isu = DALDATOR.Core.Obsolete.INTERFACEs.Parameters.Pyrom.Isu
Imports DALDATOR.Core.Classes
Imports DALDATOR.Core.Obsolete.INTERFACEs
Imports DALDATOR.Core.Structures
Imports io = DALDATOR.Core.Structures.Basics

Namespace Obsolete.Classes.Pyrom
''' <summary>
''' Class for parameter su
''' </summary>
Public Class su
    Inherits Obsolete.Classes.Param
    Implements Isu


    ''' <summary>
    ''' Constructor for su class
    ''' </summary>
    Sub New(ByVal vDeviceImpl As Obsolete.INTERFACEs.IDevice)
        ' Passes the device, the name su and the Properties group to the base Param constructor.
        MyBase.New(vDeviceImpl, Enums.ParamName.su, Enums.ParamGroup.Properties)
        BaseClass.SetClassType(GetType(su))
    End Sub

    ''' <summary>
    ''' Checks if Param is available
    ''' </summary>
    Protected Overrides ReadOnly Property DoAvailable() As Boolean
        Get
            ' Always reports available, whatever device is attached.
            Return True
        End Get
    End Property
    ''' <summary>
    ''' Reads range
    ''' </summary>
    Protected Overrides Function DoReadRange() As Structures.Range

    End Function
    ''' <summary>
    ''' Reads value
    ''' </summary>
    Protected Overrides Function DoReadValue() As Object
        ' Reading always yields Nothing, because no command is sent to the device.
        Return Nothing
    End Function
    ''' <summary>
    ''' Write range of this class
    ''' </summary>
    Protected Overrides Sub DoWriteRange(ByVal value As Structures.Range)

    End Sub
    ''' <summary>
    ''' Write value of this class
    ''' </summary>
    Protected Overrides Sub DoWriteValue(ByVal value As Object)

    End Sub

    ReadOnly Property PlAvailable() As Boolean Implements Isu.PlAvailable
        Get
            ' Nothing converts to False for a Boolean, so this flag and the x, y and z flags below
            ' always read False.
            Return Nothing
        End Get
    End Property
    ''' <summary>
    ''' Gets current value
    ''' </summary>
    ReadOnly Property Value() As String Implements Isu.Value
        Get
            ' Always Nothing, so callers must handle a missing value.
            Return Nothing
        End Get
    End Property

    ReadOnly Property xAvailable() As Boolean Implements Isu.xAvailable
        Get
            Return Nothing
        End Get
    End Property

    ReadOnly Property yAvailable() As Boolean Implements Isu.yAvailable
        Get
            Return Nothing
        End Get
    End Property

    ReadOnly Property zAvailable() As Boolean Implements Isu.zAvailable
        Get
            Return Nothing
        End Get
    End Property

End Class
End Namespace
