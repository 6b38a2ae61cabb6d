' Declares one lookup table of STpoint values relating S and T. Its data is set either from an
' STpoint array or from an ABCD item together with a reference LUT. The table then returns S for a
' T, and T for an S or for a spot brightness at a given emissivity. It also reports its S, T and P
' ranges, high and low items, unit and emissivity, which ChangeUnit and ChangeEmissivity alter,
' plus S-correction and chip-brightness values.
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.Structures

Namespace INTERFACEs
Public Interface ILut
    Inherits IBaseClassEx

#Region "Methods"

    Sub SetLutData(vIndex As Integer, vFileSTpointArray As STpoint())
    ''' <summary>
    ''' Unlike the point-array overload, this overload takes a reference LUT alongside the ABCD
    ''' item.
    ''' </summary>
    Sub SetLutData(vIndex As Integer, vLutAbcdItem As ILutAbcdItem, vRefLut As ILut)

    Sub ChangeUnit(value As TempUnit)
    Sub ChangeEmissivity(vEmissivity As Integer)
    ''' <summary>
    ''' Brightness is an Integer here but a Byte in the T overload; the result is an Integer
    ''' emissivity, like the Emissivity property.
    ''' </summary>
    Function CalEmissivity(vSpotBrightness As Integer, vSpotTemperature As Double) As Integer

    Function ToArray() As STpoint()

    ''' <summary>
    '''       This value is not cleared if the function ILuTs.NeedToReselect returns      
    '''       with 'True'. 
    ''' </summary>
    Sub SetSelected(value As Boolean)

#End Region

#Region "Properties"

#Region " "
    ReadOnly Property LutAbcdItem() As ILutAbcdItem
    ReadOnly Property CalibratedShortSTpointArray() As STpointF()

    ReadOnly Property ChipBrightness As Integer
    ReadOnly Property ChipBrightnessSupported() As Boolean

    ReadOnly Property EffectiveLongSTpointArray() As STpoint()
    ReadOnly Property CalibratedLongSTpointArray() As STpoint()
    ''' <summary>
    ''' As the Default property, a LUT can be indexed directly, as lut(i), to read an effective
    ''' point.
    ''' </summary>
    Default ReadOnly Property EffectiveSTpoint(vIndex As Integer) As STpoint
    ReadOnly Property Index() As Integer
    ReadOnly Property IndexSupported As Boolean
    ReadOnly Property IsEmpty As Boolean
    ReadOnly Property LoadMode As LutLoadMode
    ReadOnly Property Selected As Boolean
#End Region

#Region "Range of the LUT"
    ReadOnly Property RangeTɛmax() As Range
    ReadOnly Property RangeTɛmin() As Range
    ReadOnly Property RangeTɛdiff() As Range
    ReadOnly Property RangeTɛ() As Range
    ReadOnly Property RangeT() As Range
    ReadOnly Property RangeS() As Range
    ReadOnly Property RangeP() As Range
    ReadOnly Property HighItem() As STpoint
    ReadOnly Property LowItem() As STpoint



#End Region

#Region "S-correction"
    ReadOnly Property SCorrectionValue As Integer
    ReadOnly Property SCorrectionDetected As Boolean
#End Region

#Region "Temperature"
    ''' <summary>
    ''' S and T are declared as parameterized read-only properties, so they behave as lookups; T
    ''' also has a Byte brightness and Integer emissivity form.
    ''' </summary>
    ReadOnly Property S(vT As Double) As Double
    ReadOnly Property T(vS As Double) As Double
    ReadOnly Property T(vSpotBrightness As Byte, vEmissivity As Integer) As Double

#End Region

#Region "Physical unit"
    ReadOnly Property Unit() As TempUnit

#End Region

#Region "Emissivity"
    ReadOnly Property Emissivity() As Integer
    ReadOnly Property EmissivityRange() As Range
    ReadOnly Property EmissivitySupported() As Boolean
#End Region

#Region "Reference LUT"
    ReadOnly Property RefLut() As ILut
    ReadOnly Property IsRefLut() As Boolean
    ReadOnly Property RefLutSupported() As Boolean
#End Region

    ReadOnly Property IsDisposed() As Boolean
    Sub Dispose()

#End Region


    ''' <summary>
    ''' Declaring ToString with Overloads lets callers get the implementation's text through the
    ''' interface type.
    ''' </summary>
    Overloads Function ToString() As String

End Interface
End Namespace
