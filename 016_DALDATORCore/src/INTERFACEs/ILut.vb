' Describes one lookup table of ST points. It is filled either from file points or from an ABCD
' item combined with a reference LUT. It converts between temperature T and brightness S, and it
' tracks unit, emissivity, selection and several ranges. Each Supported flag tells whether the
' value next to it applies. IsDisposed and Dispose are declared directly in this interface.
Imports DALDATOR.Core.Structures
Namespace INTERFACEs
Public Interface ILut
    Inherits IBaseClassEx

#Region "Methods"
    ''' <summary>
    ''' The first overload fills the LUT at an index from a point array. The second derives it from
    ''' an ABCD item and a reference LUT.
    ''' </summary>
    Sub SetLutData(vIndex As Int32, vFileSTpointArray As STpoint())
    Sub SetLutData(vIndex As Int32, vLutAbcdItem As ILutAbcdItem, vRefLut As ILut)

    ''' <summary>
    ''' Changing the unit or the emissivity alters the lookup in place. CalEmissivity instead
    ''' computes an emissivity from a spot brightness and temperature.
    ''' </summary>
    Sub ChangeUnit(value As Enums.TempUnit)
    Sub ChangeEmissivity(vEmissivity As Int32)
    Function CalEmissivity(vSpotBrightness As Int32, vSpotTemperature As Double) As Integer

    Function ToArray() As STpoint()

    Sub SetSelected(value As Boolean)
#End Region

#Region "Declarations"
    ReadOnly Property LutAbcdItem() As ILutAbcdItem
    ''' <summary>
    ''' Points come in three forms: calibrated short points as STpointF, and both effective and
    ''' calibrated long points as STpoint.
    ''' </summary>
    ReadOnly Property CalibratedShortSTpointArray() As Structures.STpointF()
    'Eigenschaften
    ReadOnly Property ChipBrightness() As Int32
    ReadOnly Property ChipBrightnessSupported() As Boolean
    ReadOnly Property EffectiveLongSTpointArray() As STpoint()
    ReadOnly Property CalibratedLongSTpointArray() As Structures.STpoint()

    ''' <summary>
    ''' Auslesen der LUT-Daten.
    ''' </summary>
    ''' <param name="vIndex">Index in der Array als Integer.</param>
    ''' <value>Enthält die LUT-Daten an vIndex Position als Structures.STpoint.</value>
    Default ReadOnly Property EffectiveSTpoint(vIndex As Int32) As STpoint
    ''' <summary>
    ''' Index and ChipBrightness each come with a Supported flag telling whether they hold a
    ''' meaningful value.
    ''' </summary>
    ReadOnly Property Index() As Integer
    ReadOnly Property IndexSupported() As Boolean

    ReadOnly Property IsEmpty() As Boolean
    ReadOnly Property LoadMode() As Enums.LutLoadMode
    ReadOnly Property Selected() As Boolean

    'RANGEs
    ReadOnly Property RangeTɛmax() As Structures.Range
    ''' <summary>
    ''' Temperature ranges for emissivity minimum, maximum, difference, overall emissivity, T, S and
    ''' P.
    ''' </summary>
    ReadOnly Property RangeTɛmin() As Structures.Range
    ReadOnly Property RangeTɛdiff() As Structures.Range
    ReadOnly Property RangeTɛ() As Structures.Range
    ReadOnly Property RangeT() As Structures.Range
    ReadOnly Property RangeS() As Structures.Range
    ReadOnly Property RangeP() As Structures.Range

    'LUTpointItems
    ReadOnly Property HighItem() As Structures.STpoint
    ReadOnly Property LowItem() As Structures.STpoint

    ReadOnly Property SCorrectionValue() As Integer
    ReadOnly Property SCorrectionDetected() As Boolean
    ''' <summary>
    ''' S(vT) and T(vS) look up one axis from the other. The second T overload computes a
    ''' temperature from spot brightness and emissivity.
    ''' </summary>
    ReadOnly Property S(vT As Double) As Double
    ReadOnly Property T(vS As Double) As Double
    ReadOnly Property T(vSpotBrightness As Byte, vEmissivity As Int32) As Double
    ReadOnly Property Unit() As Enums.TempUnit

    ReadOnly Property Emissivity() As Int32
    ReadOnly Property EmissivityRange() As Structures.Range
    ReadOnly Property EmissivitySupported() As Boolean

    ''' <summary>
    ''' RefLut gives the reference LUT. IsRefLut marks this table as one.
    ''' </summary>
    ReadOnly Property RefLut() As ILut
    ReadOnly Property IsRefLut() As Boolean
    ReadOnly Property RefLutSupported() As Boolean

    ReadOnly Property IsDisposed() As Boolean
    Sub Dispose()
    Function ToString() As String
#End Region

End Interface
End Namespace
