' Declares a set of temperature lookup tables. They load from a file, from an array of ABCD items
' or from a pyrometer answer string, and are exposed as Luts with one SelectedLut and an optional
' RefLut. Spot brightness, spot temperature and the pyrometer subrange drive auto-range selection
' and emissivity auto-find; each has an enable flag and a parameterless Check method. Results
' appear as groups of Boolean status flags such as WAIT, OVER, UPPER, OnTrack, UNDER and LOW, and
' changes are announced through the ILUTsTEvents events.
Imports DALDATOR.Framework.Core.Structures
Imports DALDATOR.Framework.Core.Enums

Namespace INTERFACEs
Public Interface ILUTsT
    Inherits IBaseClassEx, ILUTsTEvents, IAccessException
    'ILUTsT should not inherit Content for not using ParentLayer and SpaceLayer

#Region "Methods"

    ''' <summary>
    ''' SetAutoRangeEnabled is overloaded: this Sub takes a selected LUT index, while the Function
    ''' form takes spot parameters and returns a Boolean.
    ''' </summary>
    Sub SetAutoRangeEnabled(vEnabled As Boolean, vSelectedLutIndex As Integer)
    ''' <summary>
    ''' As with auto-range, this Sub overload takes an emissivity value, while the other overload
    ''' takes spot brightness, temperature and subrange.
    ''' </summary>
    Sub SetEmissivityAutoFindEnabled(vEnabled As Boolean, vEmissivity As Integer)

    Sub LoadFromFile(vFullFilename As String)
    Sub LoadFromAbcdItemArray(vAbcdItemArray As ILutAbcdItem())
    Sub LoadFromPyrometerAnswer(vAnswer As String)
    Sub ReleaseLutArray()
    ReadOnly Property LutsUppAnswer As String

    ''' <summary>
    ''' Spot brightness is a Byte, so it ranges 0 to 255. The same brightness, temperature and
    ''' subrange triple is also taken by SetAutoRange, SetEmissivityAutoFind and their enabling
    ''' overloads.
    ''' </summary>
    Sub SetSpotParam(vSpotBrightness As Byte, vSpotTemperature As Double, PyrometerSubRange As Range)
    Sub SetUnit(value As TempUnit)
    Sub SelectLutByIndex(value As Integer)
    Sub SelectLutByTsRange(value As Range)
    Function SetAutoRange(vSpotBrightness As Byte, vSpotTemperature As Double, vPyrometerSubRange As Range) As Boolean
    Function SetAutoRangeEnabled(vEnabled As Boolean, vSpotBrightness As Byte, vSpotTemperature As Double, vPyrometerSubRange As Range) As Boolean
    Sub SetEmissivity(value As Integer)
    Sub SetEmissivityAutoFind(vSpotBrightness As Byte, vSpotTemperature As Double, vPyrometerSubRange As Range)
    Sub SetEmissivityAutoFindEnabled(vEnabled As Boolean, vSpotBrightness As Byte, vSpotTemperature As Double, vPyrometerSubRange As Range)

#End Region

#Region "Properties"

#Region " "
    ReadOnly Property Filename() As String
    ReadOnly Property IsLoading As Boolean
    ReadOnly Property IsEmpty As Boolean
    ReadOnly Property LoadMode As LutLoadMode
    ReadOnly Property Luts As ILut()
    ReadOnly Property RefLut As ILut
    ReadOnly Property RefLutSupported As Boolean
    ReadOnly Property SCorrectionDetected As Boolean
#End Region

#Region "Absolut limits "
    ReadOnly Property RangeTɛtotal As Range
    ReadOnly Property RangeTtotal As Range
    ReadOnly Property RangeStotal As Range
#End Region

#Region "Adjustment & Range"
    ''' <summary>
    ''' Every drawing flag is False unless the caller passes True, so each optional layer has to be
    ''' requested explicitly.
    ''' </summary>
    Sub HelpDrawCarSystem(vCarSystemControl As ICarSystemControl, vSTpoint As STpoint, Optional vDrawABCDArray As Boolean = False,
               Optional vDrawRelations_XAxis As Boolean = False,
               Optional vDrawRelations_YAxis As Boolean = False,
               Optional vDrawNo As Boolean = False,
               Optional vDrawChipBrightness As Boolean = False,
    Optional vDrawSelectedRange As Boolean = False)

    ReadOnly Property AdjustmentOnTrack() As Boolean
    ReadOnly Property AdjustmentWAIT() As Boolean

    ReadOnly Property SpotParamInitialized() As Boolean

    ''' <summary>
    ''' Range status is exposed as six separate Booleans; nothing in this contract makes them
    ''' mutually exclusive, so callers should test each flag rather than assume exactly one is set.
    ''' </summary>
    ReadOnly Property RangeOVER() As Boolean
    ReadOnly Property RangeUPPER() As Boolean
    ReadOnly Property RangeOnTrack() As Boolean
    ReadOnly Property RangeUNDER() As Boolean
    ReadOnly Property RangeLOW() As Boolean
    ReadOnly Property RangeWAIT() As Boolean
    ReadOnly Property RangeTtolerance() As Range
    ''' <summary>
    ''' CheckAutoRange and CheckEmissivity take no arguments, so they must work from state stored
    ''' earlier, such as the values passed to SetSpotParam.
    ''' </summary>
    Sub CheckAutoRange()

    ''' <summary>
    '''       Selection indicates which subrange entry is the working range now. 
    '''       Changes in the temperature range are followed by a reset of the selection. 
    ''' </summary>
    ReadOnly Property SelectedLut() As ILut
    ReadOnly Property AutoRangeEnabled() As Boolean
    ReadOnly Property ShortRangeAccessible() As Boolean 
    ReadOnly Property AutoRangeSupported() As Boolean
#End Region

#Region "Emissivity"
    ReadOnly Property EmissivityWAIT() As Boolean
    ReadOnly Property EmissivityOVER() As Boolean
    ReadOnly Property EmissivityUPPER() As Boolean
    ReadOnly Property EmissivityUNDER() As Boolean
    ReadOnly Property EmissivityOnTrack() As Boolean
    ReadOnly Property EmissivityLOW() As Boolean
    ReadOnly Property EmissivityErrRng() As Boolean
    Sub CheckEmissivity()

    ''' <summary>
    ''' Emissivity is an Integer, changed through SetEmissivity, and reported with
    ''' _EmissivityChanged in ILUTsTEvents.
    ''' </summary>
    ReadOnly Property Emissivity() As Integer
    ReadOnly Property EmissivitySupported() As Boolean
    ReadOnly Property EmissivityRange() As Range
    ReadOnly Property EmissivityAutoFindEnabled() As Boolean
    ReadOnly Property EmissivityAccessible() As Boolean
#End Region

#Region "Spottemperature"
    ReadOnly Property SpotTemperatureOnTrack() As Boolean
    ReadOnly Property SpotTemperatureWAIT() As Boolean
    ReadOnly Property SpotTemperatureOVER() As Boolean
    ReadOnly Property SpotTemperatureLOW() As Boolean
    ReadOnly Property SpotTemperatureErr() As Boolean
    ReadOnly Property SpotTemperature() As Double
#End Region

#Region "Spot Parameters"
    ReadOnly Property Unit() As TempUnit
    ReadOnly Property PyrometerSubRange() As Range
    ReadOnly Property SpotBrightness() As Byte
    
#End Region

#Region "SpecialHIACSupport"
    ''' <summary>
    ''' The one setting in this region follows the same pattern of a Set method and a read-only
    ''' property.
    ''' </summary>
    Sub SetThermalLongRangeEnabled(value As Boolean)
    ReadOnly Property ThermalLongRangeEnabled() As Boolean
#End Region

#End Region

End Interface
End Namespace
