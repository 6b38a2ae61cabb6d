Imports DALDATOR.Core.Structures.STpoint
Namespace INTERFACEs
''' <summary>
'''   Stellt die Member zur Verfügung, um ein Objekt zum speichern von ɛ-LUT u. I595(AbsTemp.), Tɛ, T u. S zu implentieren.
''' </summary>
Public Interface ILUTsT
    Inherits IBaseClassEx
    Inherits IAccessException
    Inherits ILUTsTEvents

#Region "LoadMode"

    ''' <summary>
    ''' This overload selects auto-range by LUT index. The Function overload further down takes the
    ''' spot parameters instead and returns a Boolean.
    ''' </summary>
    Sub SetAutoRangeEnabled(vEnabled As Boolean, vSelectedLutIndex As Int32)

    ''' <summary>
    ''' This overload takes the emissivity directly. The overload in the Emissivity region takes the
    ''' spot parameters instead.
    ''' </summary>
    Sub SetEmissivityAutoFindEnabled(vEnabled As Boolean, vEmissivity As Int32)

    ''' <summary>
    ''' There are three load sources: a file, an ABCD item array and a pyrometer answer string.
    ''' </summary>
    Overloads Sub LoadFromFile(vFullFilename As String)
    Overloads Sub LoadFromAbcdItemArray(vAbcdItemArray As ILutAbcdItem())
    Overloads Sub LoadFromPyrometerAnswer(vAnswer As String)
    Sub ReleaseLutArray()

    ReadOnly Property LutsUppAnswer() As String

#End Region

#Region "Methods"
    ''' <summary>
    ''' Brightness is a Byte, so it accepts 0 to 255, while SpotBrightness documents 0 to 15.
    ''' </summary>
    Sub SetSpotParam(
    ByVal vSpotBrightness As Byte,
    ByVal vSpotTemperature As Double,
    ByVal PyrometerSubRange As Structures.Range
    )

    ''' <summary>
    ''' Setzen der Einheit für die Temperatur.
    ''' </summary>
    ''' <param name="value">Die Einheit als Enumeration (CELSIUS, FAHRENHEIT).</param>
    ''' <remarks> Die Einheit wird in LUT geändert und alle nötigen Parameter neu berechnet.</remarks>
    Sub SetUnit(value As Enums.TempUnit)

    ''' <summary>
    ''' Sucht die LUT anhand des Index in der LUT-Array und Initialisiert die Spotparam. dieses Objekts.
    ''' Selektiert auch die gefundene LUT.
    ''' </summary>
    ''' <param name="value">Index der gesuchten LUT-Klasse in der LUT-Array. Die Arraygröße beträgt max 24.</param>
    ''' <remarks>Index und Array beginnen bei 0. Wenn die LUT nicht existiert wird die Spotlut Ts standart initialisiert.
    ''' Der Index kann auch dafür benutzt werden, auch die No-LUT, die Array-Durchlaufzahl auszulesen, so wie sie im IMPACgerät zu finden ist.</remarks>
    Sub SelectLutByIndex(value As Int32)

    ''' <summary>
    ''' Überprüft anhand der eingestellten Brightness des DALDATOR-Geräts, welche LUT momentan zu benutzen
    ''' und selektiert dann die gefundene LUT.
    ''' </summary>
    ''' <param name="value">Alle Parameter für das messen müssen anschließend mit den 
    ''' Methoden SetSpotParam für Lutsuche und Spotmessung, SetEmissivity oder SetEmissivityAutoFind für 
    ''' das selektieren des Bereiches, gesetzt werden.
    ''' Eine solche LUTS zusammen mit den Parameter wird auch Spotlut genannt.</param>
    ''' <remarks> Falls kein LUT Tɛmin, Tɛtotal, T usw. library zur verfügung sind, können die Ndef-Lutdaten 
    ''' als LUTS gedacht werden, die für alle messbare Temp. Daten enthalten.</remarks>
    Sub SelectLutByTsRange(value As Structures.Range)
#End Region

#Region "AutoRange"
    ''' <summary>
    ''' Setzt alle nötigen Parameter zum Meßbereich überprüfen.
    ''' </summary>
    ''' <param name="vSpotBrightness">Die Helligkeit des Spots.</param>
    ''' <param name="vSpotTemperature">Die Spot-Temperatur.</param>
    ''' <param name="vPyrometerSubRange">Der Temperatur-Bereich, wo das Pyrometer zur verfügung sein kann.</param>
    Function SetAutoRange(
    ByVal vSpotBrightness As Byte,
    ByVal vSpotTemperature As Double,
    ByVal vPyrometerSubRange As Structures.Range
    ) As Boolean
    ''' <summary>
    ''' It takes the same spot parameters as SetAutoRange, plus the enable flag.
    ''' </summary>
    Function SetAutoRangeEnabled(vEnabled As Boolean, vSpotBrightness As Byte, vSpotTemperature As Double, vPyrometerSubRange As Structures.Range) As Boolean


    ''' <summary>
    ''' Setzen des Emissions-Faktor ɛ.
    ''' </summary>
    ''' <param name="value">Der Emissions-Faktor ɛ als Integer.</param>
    Sub SetEmissivity(value As Int32)
#End Region

#Region "Emissivity"

    ''' <summary>
    ''' Setzen aller nötigen Parameter zum finden eines neuen Emissivity.
    ''' </summary>
    ''' <param name="vSpotBrightness">Die Helligkeit des Spots.</param>
    ''' <param name="vSpotTemperature">Die Spot-Temperatur.</param>
    ''' <param name="vPyrometerSubRange">Der Temperatur-Bereich, wo das Pyrometer zur verfügung sein kann.</param>
    Sub SetEmissivityAutoFind(vSpotBrightness As Byte,   vSpotTemperature As Double, vPyrometerSubRange As Structures.Range)
    Sub SetEmissivityAutoFindEnabled(
    ByVal vEnabled As Boolean,
    ByVal vSpotBrightness As Byte,
    ByVal vSpotTemperature As Double,
    ByVal vPyrometerSubRange As Structures.Range
    )
#End Region

#Region "Declarations"
    ''' <summary>
    ''' Liest den Namen des geladenen LUT Files aus.
    ''' </summary>
    ''' <remarks> Wenn das Objekt per IO Device initialisiert wurde, ist der Filename "No Device".</remarks>
    ReadOnly Property Filename() As String


    ''' <summary>
    ''' Anzeigen, ob das Laden der LUT(s) noch nicht abgeschlossen ist.
    ''' </summary>
    ''' <value>True, oder False.</value>
    ReadOnly Property IsLoading() As Boolean

    ''' <summary>
    ''' Read IsEmpty and IsLoading together; a LUT set that is still loading may report empty.
    ''' </summary>
    ReadOnly Property IsEmpty() As Boolean


    ''' <summary>
    ''' Auslesen des Laden-Modus.
    ''' </summary>
    ''' <value>LoadMode als LutLoadMode Enum.</value>
    ReadOnly Property LoadMode() As Enums.LutLoadMode


    ''' <summary>
    ''' Zugriff auf die Luts.
    ''' </summary>
    ReadOnly Property Luts() As Core.INTERFACEs.ILut()
    ''' <summary>
    ''' RefLut is paired with RefLutSupported. ILut declares the same pair.
    ''' </summary>
    ReadOnly Property RefLut() As ILut
    ReadOnly Property RefLutSupported() As Boolean
    ReadOnly Property SCorrectionDetected() As Boolean

    'TRANGEs
    ReadOnly Property RangeTɛtotal() As Structures.Range
    ReadOnly Property RangeTtotal() As Structures.Range
    ReadOnly Property RangeStotal() As Structures.Range

    ''' <summary>
    ''' Every drawing flag is optional and defaults to False. A call with only the control and the
    ''' point passes no flag as True.
    ''' </summary>
    Sub HelpDrawCarSystem(
                ByVal vCarSystemControl As ICarSystemControl,
                    ByVal vSTpoint As Structures.STpoint,
                   Optional ByVal vDrawABCDArray As Boolean = False,
                   Optional ByVal vDrawRelations_XAxis As Boolean = False,
                   Optional ByVal vDrawRelations_YAxis As Boolean = False,
                   Optional ByVal vDrawNo As Boolean = False,
                   Optional ByVal vDrawChipBrightness As Boolean = False,
                   Optional ByVal vDrawSelectedRange As Boolean = False
                         )
#End Region

#Region "Range"

    ''' <summary>
    ''' These are read-only state flags for the range check. CheckAutoRange documents that the spot
    ''' parameters must not change before it runs.
    ''' </summary>
    ReadOnly Property AdjustmentOnTrack() As Boolean
    ReadOnly Property AdjustmentWAIT() As Boolean
    ReadOnly Property SpotParamInitialized() As Boolean
    ReadOnly Property RangeOVER() As Boolean
    ReadOnly Property RangeUPPER() As Boolean
    ReadOnly Property RangeOnTrack() As Boolean
    ReadOnly Property RangeUNDER() As Boolean
    ReadOnly Property RangeLOW() As Boolean
    ReadOnly Property RangeWAIT() As Boolean
    ReadOnly Property RangeTtolerance() As Structures.Range

    ''' <summary>
    ''' Überprüft anhand der eingestellten Brightness des DALDATOR-Geräts, welche LUT momentan zu benutzen
    ''' und selektiert dann die gefundene LUT. Die Spotparam. dürfen vorher nicht geändert werden.
    ''' </summary> 
    Sub CheckAutoRange()

    ''' <summary>
    ''' Zugriff auf die ausgewählte LUT.
    ''' </summary>
    ReadOnly Property SelectedLut() As Core.INTERFACEs.ILut


    ''' <summary>
    ''' Anzeigen, ob Autorange wegen der Emissionsfaktor-Begrenzung aktiviert ist.
    ''' </summary>
    ''' <value>True, oder False.</value>
    ReadOnly Property AutoRangeEnabled() As Boolean
    ''' <summary>
    ''' ShortRangeAccessible and AutoRangeSupported are read-only. Callers cannot switch them.
    ''' </summary>
    ReadOnly Property ShortRangeAccessible() As Boolean
    ReadOnly Property AutoRangeSupported() As Boolean

#End Region

#Region "Emissivity"
    ''' <summary>
    ''' The emissivity flags use the same WAIT, OVER, UPPER, UNDER, OnTrack and LOW names as the
    ''' range flags, plus ErrRng.
    ''' </summary>
    ReadOnly Property EmissivityWAIT() As Boolean
    ReadOnly Property EmissivityOVER() As Boolean
    ReadOnly Property EmissivityUPPER() As Boolean
    ReadOnly Property EmissivityUNDER() As Boolean
    ReadOnly Property EmissivityOnTrack() As Boolean
    ReadOnly Property EmissivityLOW() As Boolean
    ReadOnly Property EmissivityErrRng() As Boolean


    ''' <summary>
    ''' Überprüft den Emissivity und setzt ihn ggf. auf eine Grenze.
    ''' </summary> 
    Sub CheckEmissivity()

    ''' <summary>
    ''' Auslesen des Emissions-Faktor ɛ.
    ''' </summary>
    ''' <value>Enthält ɛ als Integer.</value>
    ReadOnly Property Emissivity() As Integer

    ''' <summary>
    ''' Anzeigen, ob Emissivity unterstützt ist.
    ''' </summary>
    ''' <value>True, oder False.</value>
    ReadOnly Property EmissivitySupported() As Boolean

    ''' <summary>
    ''' Liest Range vom Emissivity aus.
    ''' </summary>
    ''' <value>Enthält den Range als Structures.Range. </value>
    ''' <remarks>Der minimale Wert beträgt 1 und der Maximale wird über der spotabhängige LUTs Ts max übernommen.</remarks>
    ReadOnly Property EmissivityRange() As Structures.Range
    ''' <summary>
    ''' Auto-find is set through SetEmissivityAutoFindEnabled, because the property itself is
    ''' read-only.
    ''' </summary>
    ReadOnly Property EmissivityAutoFindEnabled() As Boolean
    ReadOnly Property EmissivityAccessible() As Boolean
#End Region

#Region "Temperature"
    ''' <summary>
    ''' The spot temperature flags add Err but have no UPPER or UNDER.
    ''' </summary>
    ReadOnly Property SpotTemperatureOnTrack() As Boolean
    ReadOnly Property SpotTemperatureWAIT() As Boolean
    ReadOnly Property SpotTemperatureOVER() As Boolean
    ReadOnly Property SpotTemperatureLOW() As Boolean
    ReadOnly Property SpotTemperatureErr() As Boolean

    ''' <summary>
    ''' Auslesen der Spot-Temperatur.
    ''' </summary>
    ''' <value>Enthält die Spot-Temperatur als Double.</value>
    ReadOnly Property SpotTemperature() As Double

    ''' <summary>
    ''' The unit is read-only here; SetUnit is the only member of this interface that takes a unit.
    ''' </summary>
    ReadOnly Property Unit() As Enums.TempUnit

    ''' <summary>
    ''' Auslesen des T-Bereiches, worauf der Spot für die Auswahl der LUTS Ts eingestellt ist.
    ''' </summary>
    ''' <value>Der Bereich wird als Structures.STrange im Structures.STrange zurückgegeben</value>
    ReadOnly Property PyrometerSubRange() As Structures.Range

    ''' <summary>
    ''' Auslesen von der Spot-Brightness.
    ''' </summary>
    ''' <value>Die Helligkeit wird in zwischen 0 und 15 angegeben.</value>
    ReadOnly Property SpotBrightness() As Byte
#End Region

#Region "Thermal Long Range"
    ''' <summary>
    ''' This follows the pattern used throughout: a Set method writes and a read-only property reads
    ''' back.
    ''' </summary>
    Sub SetThermalLongRangeEnabled(value As Boolean)
    ReadOnly Property ThermalLongRangeEnabled As Boolean
#End Region

End Interface
End Namespace
