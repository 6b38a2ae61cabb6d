' Declares a com port on top of IPORT: opening, closing, writing a string, byte array or char
' array, a read timeout, a count of bytes to read and ReadExisiting.
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.Obsolete.INTERFACEs

Namespace INTERFACEs

#Region "IComPort-Interface"
    ''' <summary>
    ''' Interface for com port
    ''' </summary>
    ''' <remarks></remarks>
    Public Interface IComPort : Inherits IPORT

#Region "Functions"
        ''' <summary>
        ''' Shadows makes these hide any same-named members inherited from IPORT instead of
        ''' overloading them.
        ''' </summary>
        Shadows Sub Open()
        Shadows Sub Write(ByVal str As String)
        Shadows Sub Write(ByVal byteArray As Byte())
        Shadows Sub Write(ByVal charArray As Char())
        Shadows Sub Close()
#End Region

#Region "Properties"
        Property ReadTimeout() As Integer
        ReadOnly Property BytesToRead() As Integer
        Function ReadExisiting() As String
#End Region

    End Interface
#End Region
End Namespace
