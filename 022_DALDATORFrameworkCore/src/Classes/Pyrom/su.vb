' Declares the su parameter, grouped under Properties, and none of its members contacts the
' device. DoReadValue and Value return Nothing, PlAvailable and the x, y and z availability flags
' all report False, and both write hooks accept any value without sending it. The constructor uses
' the device type and enums from the DALDATOR.Core.Obsolete namespaces.
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.Structures

Namespace Classes.Pyrom
    Public Class su
        Inherits Param
        Implements Isu

        Sub New(vDeviceImpl As DALDATOR.Core.Obsolete.INTERFACEs.IDevice)
            MyBase.New(vDeviceImpl, DALDATOR.Core.Obsolete.Enums.ParamName.su, DALDATOR.Core.Obsolete.Enums.ParamGroup.Properties)
            ' Passes the concrete type to the base once the base constructor has finished.
            SetClassType(GetType(su))
        End Sub

        Protected Overrides ReadOnly Property DoAvailable As Boolean
            Get
                Return True
            End Get
        End Property

        Protected Overrides Function DoReadRange() As Range
            'not used
        End Function

        Protected Overrides Function DoReadValue() As Object
            ' No command is sent, so a value read yields Nothing.
            Return Nothing
        End Function

        Protected Overrides Sub DoWriteRange(value As Range)
            'not used
        End Sub

        Protected Overrides Sub DoWriteValue(value As Object)
            'as ID is'nt writte able every value is accepted
        End Sub


        ''' <summary>
        ''' PlAvailable, xAvailable, yAvailable and zAvailable each return False regardless of the
        ''' device.
        ''' </summary>
        Public ReadOnly Property PlAvailable As Boolean Implements Isu.PlAvailable
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Returns Nothing, so callers must handle a null string.
        ''' </summary>
        Public ReadOnly Property Value As String Implements Isu.Value
            Get
                Return Nothing
            End Get
        End Property
        Public ReadOnly Property xAvailable As Boolean Implements Isu.xAvailable
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property yAvailable As Boolean Implements Isu.yAvailable
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property zAvailable As Boolean Implements Isu.zAvailable
            Get
                Return False
            End Get
        End Property
    End Class
End Namespace
