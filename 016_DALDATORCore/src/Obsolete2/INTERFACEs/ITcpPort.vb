Namespace Obsolete2.INTERFACEs
    ''' <summary>
    ''' Open, Write, Close and IsOpen are re-declared with the same signatures as in IPORT. An
    ''' implementation must name both the ITcpPort member and the IPORT member in its Implements
    ''' clause, either with one member or two.
    ''' </summary>
    Public Interface ITcpPort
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
        ''' Checks whether the connection is online or offline
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks>
        ''' sets isonline to false, and raises Onlost
        ''' </remarks>
        Overloads ReadOnly Property IsOpen() As Boolean

    End Interface
End Namespace
