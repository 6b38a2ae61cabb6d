' Contract for the pyrometer section of a stream header. It is written and read in binary form
' against an IThermoStream and exposes device identity and capability values as read-only
' properties.
Imports System.IO

Namespace INTERFACEs

    Public Interface IThermoStreamHeaderPyrometerData
        Inherits IThermoStreamBinaryWriter, IThermoStreamBinaryReader, IDisposableEx

        Shadows Sub WriteBinary( _
            ByVal vBinaryWriter As BinaryWriter, _
            ByVal vThermoStream As IThermoStream _
        )
        ''' <summary>
        ''' Shadows hides the inherited ReadBinary by name, so readers use this overload with the
        ''' owning IThermoStream.
        ''' </summary>
        Shadows Sub ReadBinary( _
            ByVal vBinaryReader As BinaryReader, _
            ByVal vThermoStream As IThermoStream _
        )

        ''' <summary>
        ''' VideoNorm, Serialnumber, Name and LutsUppAnswer are kept as strings, not as parsed
        ''' values.
        ''' </summary>
        ReadOnly Property VideoNorm() As String

        ReadOnly Property Serialnumber() As String

        ReadOnly Property Name() As String

        ReadOnly Property ThermalImagingSupported() As Boolean
        ReadOnly Property LutsUppAnswer() As String

    End Interface

End Namespace
