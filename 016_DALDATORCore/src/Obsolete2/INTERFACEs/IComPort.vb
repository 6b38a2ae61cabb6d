Namespace Obsolete2.INTERFACEs
    ''' <summary>
    ''' Interface for DALDATOR COM Port
    ''' </summary>
    ''' <remarks></remarks>
    Public Interface IComPort
        Inherits DALDATOR.Core.Obsolete2.INTERFACEs.IPORT

        ''' <summary>
        ''' Opens the port
        ''' </summary>
        ''' <remarks></remarks>
        Overloads Sub Open()

        ''' <summary>
        ''' Writes to the port
        ''' </summary>
        ''' <param name="str">message as string</param>
        ''' <remarks></remarks>
        Overloads Sub Write(ByVal str As String)

        ''' <summary>
        ''' Writes to the port
        ''' </summary>
        ''' <param name="byteArray">message as bytes</param>
        ''' <remarks></remarks>
        Overloads Sub Write(ByVal byteArray As Byte())

        ''' <summary>
        ''' Writes to the port
        ''' </summary>
        ''' <param name="charArray">message as chars</param>
        ''' <remarks></remarks>
        Overloads Sub Write(ByVal charArray As Char())

        ''' <summary>
        ''' Closes the port
        ''' </summary>
        ''' <remarks></remarks>
        Overloads Sub Close()

        ''' <summary>
        ''' Gets or Sets the readtimeout
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Property ReadTimeout As Integer


        ''' <summary>
        ''' Returns the count of received bytes
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        ReadOnly Property BytesToRead As Integer

        ''' <summary>
        ''' Reads what exists
        ''' </summary>
        ''' <returns>string that exists in stream</returns>
        ''' <remarks></remarks>
        Function ReadExisiting() As String

    End Interface
End Namespace
