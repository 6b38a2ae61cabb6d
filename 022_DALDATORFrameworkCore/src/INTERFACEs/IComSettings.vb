' Extends IPortSettings with a read-write port name string and an Integer baud rate.
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.Obsolete.INTERFACEs

Namespace INTERFACEs

#Region "IComSettings-Interface"
    ''' <summary>
    ''' Interface for com port settings
    ''' </summary>
    ''' <remarks></remarks>
    Public Interface IComSettings : Inherits IPortSettings

#Region "Properties"
        Property Portname() As String
        Property Baudrate() As Integer
#End Region

    End Interface
#End Region
End Namespace
