Namespace INTERFACEs
    Public Interface IPyrManagediOdevice
        Inherits IIOdevice

        '/// <summary>
        '/// Sollwert über analog Ausgang (nicht als renadierung nach außen gegeben)
        '/// </summary>
        Default ReadOnly Property AoTemperature(ByVal channelIndex As Integer) As Integer

        ''' <summary>
        ''' This is the setter for the indexed default property. Both address one channel by
        ''' channelIndex.
        ''' </summary>
        Sub SetAoTemperature(ByVal channelIndex As Integer, ByVal value As Integer)


    End Interface

End Namespace
