Imports System.Drawing
Imports System.Windows.Forms

Imports DALDATOR.Framework.Core.Classes
Imports DALDATOR.Framework.Core.Structures
Imports DALDATOR.Framework.Core.EventArgs

Namespace INTERFACEs

  ''' <summary>
  ''' Contract for the thermal imaging control. It adds spot, range, emissivity, palette, recording
  ''' and offline playback on top of the grabber control. All state here is exposed read-only, so
  ''' every change goes through a Set... method, and the events in IThermalImagingControlEvents are
  ''' documented as raised after those setters.
  ''' </summary>
  Public Interface IThermalImagingControl
    Inherits INTERFACEs.IGrabberControl
    Inherits INTERFACEs.IThermalImagingControlEvents
    Inherits INTERFACEs.IBaseClassEx

    ''' <summary>
    ''' There is no setter for this device on the interface, so it can only be supplied by the
    ''' implementation.
    ''' </summary>
    ReadOnly Property PyrManagediOdevice As INTERFACEs.IPyrManagediOdevice
    ReadOnly Property ThermalImagingEvaluation As INTERFACEs.IThermalImagingEvaluation
    ''' <summary>
    ''' Create... functions sit beside read-only properties of the same type. The contract does not
    ''' say whether a created instance becomes the one the property returns, so do not assume it.
    ''' </summary>
    Function CreateThermalImagingEvaluation() As INTERFACEs.IThermalImagingEvaluation

    Function CreateToolThermalImagingManagerDragDropFile() As ToolDragDropBase
    ''' <summary>
    ''' This is typed as the ToolDragDropBase class, not as an interface, so replacements must
    ''' derive from that class.
    ''' </summary>
    ReadOnly Property ToolThermalImagingManagerDragDropFile As ToolDragDropBase


    Function CreateFileManagerOffline() As IFileManager
    ''' <summary>
    ''' Through this interface, this setter is the only way to replace the offline file manager read
    ''' back by FileManagerOffline.
    ''' </summary>
    Sub SetFileManagerOffline(value As INTERFACEs.IFileManager)
    ReadOnly Property FileManagerOffline() As INTERFACEs.IFileManager

    ''' <summary>
    ''' The result is typed Object, so callers must check its runtime type before using it.
    ''' </summary>
    Function SaveImageSequence() As Object
    ''' <summary>
    ''' This overload takes explicit SaveImageSequenceData. The parameterless overload takes none,
    ''' so its settings come from the implementation.
    ''' </summary>
    Function SaveImageSequence(data As SaveImageSequenceData) As Object
    ''' <summary>
    ''' This ends a sequence started by SaveImageSequence. The state is read back through
    ''' SaveImageSequenceEnabled and announced by _ESaveImageSequenceEnabledChanged.
    ''' </summary>
    Sub StopImageSequence()

    ''' <summary>
    ''' TrUE if Image Sequence record enabled.
    ''' </summary>
    ReadOnly Property SaveImageSequenceEnabled As Boolean


    ''' <summary>
    ''' When called, preg buffer is processed, BitmapSequenceCounter is incremented until maximum is reached.
    ''' </summary>
    ReadOnly Property SaveBitmapSequenceCounter() As Integer


    ''' <summary>
    ''' Returns buffer array, which is downloaded from grabber board.
    ''' </summary>
    Function GetBrightArray() As Byte()

    ''' <summary>
    ''' Returns the coresponding temperature array for a given buffer array.
    ''' </summary>
    Function GetTempArray() As Int16()

    ''' <summary>
    ''' The outcome is reported as a Boolean, so callers must check the result rather than expect an
    ''' exception.
    ''' </summary>
    Function TryDisconnect() As Boolean


    '''<summary>
    ''' Sets PyrometerSerialnumber 
    '''</summary>
    Sub SetPyrometerSerialnumber(value As String)

    '''<summary>
    ''' Gets PyrometerSerialnumber 
    '''</summary>
    ReadOnly Property PyrometerSerialnumber() As String

    ''' <summary>
    ''' This setter pairs with the read-only PyrometerName, in the same way as the serial number
    ''' setter and getter.
    ''' </summary>
    Sub SetPyrometerName(value As String)

    ReadOnly Property PyrometerName() As String


    ''' <summary>
    ''' These three events carry the same argument types as IThermoLoader._LoadBegin, _ReaderSeeked
    ''' and _LoadEnd, so loader events can be forwarded without conversion.
    ''' </summary>
    Event _ThermoLoaderLoadBegin(sender As Object, e As System.EventArgs)
    Event _ThermoReaderSeeked(sender As Object, e As ThermoReaderEventArgs)
    Event _ThermoLoaderLoadEnd(sender As Object, e As FileOpenEventArgs)

    ''' <summary>
    ''' This writes through ThermoRecordControl. IsRecording reports whether a recording is active.
    ''' </summary>
    Sub DoThermoRecordWriteThermo()
    ReadOnly Property ThermoRecordControl As INTERFACEs.IThermoRecordControl
    ReadOnly Property IsRecording As Boolean

    ''' <summary>
    ''' Returns Thermo Reader. The goal is to remove the test in components
    ''' </summary>
    ReadOnly Property ThermoReaderControl As INTERFACEs.IThermoReaderControl

    ''' <summary>
    ''' TRUE if imaging TiD is supported.
    ''' </summary>
    ReadOnly Property ThermalImagingTiD As Boolean

    ''' <summary>
    ''' TRUE if imaging TiR is supported.
    ''' </summary>
    ReadOnly Property ThermalImagingTiR As Boolean

    ''' <summary>
    ''' Offline and OfflinePreparing are separate flags. Code reacting to offline mode may need to
    ''' check both.
    ''' </summary>
    ReadOnly Property ThermalImagingOffline() As Boolean

    ReadOnly Property ThermalImagingOfflinePreparing() As Boolean

    ''' <summary>
    ''' This overload has no path argument, so the file is chosen by the implementation. The
    ''' overload below takes an explicit path. Both report success as a Boolean.
    ''' </summary>
    Function LoadOfflineFromFile() As Boolean


    Function LoadOfflineFromFile(fullFilename As String) As Boolean

    ''' <summary>
    ''' This follows the same overload rule as LoadOfflineFromFile: without an argument the
    ''' implementation picks the file, and with vFullFilename the caller does.
    ''' </summary>
    Function LoadRoiProjectFromFile() As Boolean


    Function LoadRoiProjectFromFile(vFullFilename As String) As Boolean

    ''' <summary>
    ''' This follows the same overload rule: with no argument the implementation picks the file, and
    ''' the Boolean result must be checked.
    ''' </summary>
    Function LoadFromFile() As Boolean


    Function LoadFromFile(fullFilename As String) As Boolean

    Function CreateThermoLoader() As IThermoLoader
    ''' <summary>
    ''' The loader in use for playback. CreateThermoLoader builds one, but the contract does not say
    ''' whether it replaces this property.
    ''' </summary>
    ReadOnly Property ThermoLoader As IThermoLoader

    Function CreateToolThermalImagingMenuItemOffline() As ToolStripMenuItem
    ''' <summary>
    ''' The menu item follows the Create, Set and Get trio used elsewhere here. The setter is the
    ''' only way to replace it through this interface.
    ''' </summary>
    Sub SetToolThermalImagingMenuItemOffline(value As ToolStripMenuItem)
    ReadOnly Property ToolThermalImagingMenuItemOffline() As ToolStripMenuItem

    ''' <summary>
    ''' The ROI is set here and read back through the ROI property. Changes are announced through
    ''' the inherited IROIEvent.
    ''' </summary>
    Sub SetROI(value As INTERFACEs.IROI)
    '''<summary>
    ''' Gets ROI 
    ''' </summary>
    '''<value>New ROI value</value>
    ReadOnly Property ROI() As INTERFACEs.IROI

    ''' <summary>
    ''' Each Bind... method takes the Form to attach ROI tools to. The caller supplies the form.
    ''' </summary>
    Sub BindRoiToolKeyboardDrawToForm(vForm As Form)

    Sub BindRoiToolFileManagerToForm(vForm As Form)

    Sub BindRoiToolsToForm(vForm As Form)

    ''' <summary>
    ''' This is an integer setter paired with the read-only MeasuringDistance. The unit is not
    ''' stated in the contract.
    ''' </summary>
    Sub SetMeasuringDistance(value As [Integer])


    '''<summary>
    ''' Gets MeasuringDistance 
    ''' </summary>
    ReadOnly Property MeasuringDistance As [Integer]

    ''' <summary>
    ''' This takes the thermal imaging state the caller intends to use, so compatibility is checked
    ''' against that value, not only the current one.
    ''' </summary>
    Sub CheckGrabberThermalImagingCompatibility(vThermalImagingEnabled As Boolean)

    '''<summary>
    ''' Sets Language 
    ''' </summary>
    Sub SetLanguage(vArray As String())

    ''' <summary>
    ''' Step 1 in the process of setting spot temperature 
    ''' - Gets min brightness level in pyrometer range
    ''' - Sets temperature total range and sub range
    ''' - Sets new spot temperature. 
    ''' Changes the sub range. Spot brightness is determined by pyrometer range.
    ''' Spot brightness value is calibrated.
    ''' If spot brightness is larger than 254 ATTENTION.
    ''' If spot brightness is smaller than pyrometer sub range brightness + TemperatureMinDiff or spot brightness is smaller than ATTENTION
    ''' </summary>
    Sub SetSpotDiameter(value As Integer)

    ''' <summary>
    ''' Recalculation of diameter and temperature is only necessary for big diameters.
    ''' Therefore, recalculate if diameter is larger than 2.
    ''' </summary>
    Sub SetSpotLocation(value As Point)

    ''' <summary>
    ''' Sets Pyrometer Subrange
    ''' </summary>
    Sub SetPyrometerSubRange(vPyrometerSubRange As Range)

    ''' <summary>
    ''' Step 3 in the process of setting spot temperature 
    ''' Recalculation of spot diameter.
    ''' Changes the the spot Diameter. Spot brightness remains the same.
    ''' If (spot temperature - pyrometer sub range low temperature) > (range high temperature - pyrometer sub range high temperature) then setting of temperature is LOW
    ''' If above statement is true, set TemperatureSubRange to corresponding subrange. Determine new spot brightness.
    ''' </summary>
    Sub SetSpotTemperature(vSpotTemperature As [Double], PyrometerSubRange As Range)


    ''' <summary>
    ''' Sets SpotPercentage
    ''' </summary>
    Sub SetSpotPercentage(value As Integer)

    ''' <summary>
    ''' Sets all display modes.
    ''' </summary>
    Sub SetDisplayAll()

    ''' <summary>
    ''' UnSets all display modes.
    ''' </summary>
    Sub SetDisplayNone()


    ''' <summary>
    ''' Sets DisplaySpotFigure
    ''' </summary>
    Sub SetDisplaySpotFigure(value As Boolean)


    ''' <summary>
    ''' Sets DisplaySpotTemperature
    ''' </summary>
    Sub SetDisplaySpotTemperature(value As Boolean)


    ''' <summary>
    ''' Sets DisplaySpotHotPixels
    ''' </summary>
    Sub SetDisplaySpotHotPixels(value As Boolean)


    ''' <summary>
    ''' Sets DisplaySpotBrightness
    ''' </summary>
    Sub SetDisplaySpotBrightness(value As Boolean)


    ''' <summary>
    ''' Sets DisplayCursor
    ''' </summary>
    Sub SetDisplayCursor(value As Boolean)

    ''' <summary>
    ''' Sets Thermal Imging Supported.
    ''' </summary>
    Sub SetThermalImagingSupported(value As Boolean)

    ''' <summary>
    ''' Sets ThermalImagingEnabled
    ''' </summary>
    Sub SetThermalImagingEnabled(value As Boolean)

    ''' <summary>
    ''' Set TempeatureSubRange
    ''' </summary>
    Sub SetTemperatureSubRange(value As Range)

    ''' <summary>
    ''' If AutorangeEnabled && AutoRange cancel autorange
    ''' </summary>
    Sub SetAutoRangeCancel()

    ''' <summary>
    ''' Set AutoRangeEnabled
    ''' </summary>
    ''' If value is same as current value then : exit.
    Sub SetAutoRangeEnabled(value As Boolean)

    ''' <summary>
    '''   Set autorange by running autorange algorithm. Range is set by pixel brightness value in image.
    '''   If range is same as current range then break.
    '''   Range is set if max brightness - min brightness > max pixel temperatur difference
    ''' </summary>
    Sub SetAutoRange()
    ''' <summary>
    ''' Sets selected Palette Root Name
    ''' </summary>
    ''' <param name="value">Index of selected palette</param>
    Sub SelectLutByIndex(value As Int32)

    '''<summary>
    ''' Sets Unit 
    ''' </summary>
    Sub SetUnit(value As Enums.TempUnit)

    ''' <summary>
    ''' Sets the Emissivity value
    ''' </summary>
    Sub SetEmissivity(value As [Integer])

    ''' <summary>
    ''' Unlike SetEmissivityAutoFindEnabled, this takes no value. The flag itself is read back
    ''' through EmissivityAutoFindEnabled.
    ''' </summary>
    Sub SetEmissivityAutoFind()

    Sub SetEmissivityAutoFindEnabled(value As Boolean)

    ''' <summary>
    ''' Each sub-control is injected by its own setter and exposed by a matching read-only property
    ''' further down.
    ''' </summary>
    Sub SetFrameSpotControl(vFrameSpotControl As IFrameSpotControl)
    Sub SetThermoFrameControl(vThermoFrameControl As IThermoFrameControl)
    Sub SetPalettesControl(vPalettesControl As IPalettesControl)

    Sub SetLUTsTControl(vLUTsTControl As ILUTsTControl)

    Sub SetThermoDisplayControl(vThermoDisplayControl As IThermoDisplay)


    ''' <summary>
    ''' Sets ThermalLongRangeGui
    ''' </summary>
    Sub SetThermalLongRangeGui(value As [IThermalLongRangeGui])

    ''' <summary>
    ''' Gets DefaultBrightnessRange 
    ''' </summary>
    ReadOnly Property DefaultBrightnessRange As Range

    ''' <summary>
    ''' This is used by thermalong range to freeze image acquisition during adjustement
    ''' </summary>
    Sub LockGrabberThread(Optional waitAfterUnlock As Integer = 150, Optional timeOut As Integer = 5000)
    ''' <summary>
    ''' Every LockGrabberThread call should be matched by this call, otherwise acquisition stays
    ''' frozen. GrabberThreadLocked reports the current state.
    ''' </summary>
    Sub UnlockGrabberThread()
    ReadOnly Property GrabberThreadLocked As Boolean


    '''<summary>
    ''' Gets SpotDiameter 
    ''' </summary>
    ReadOnly Property SpotDiameter() As [Integer]


    ''' <summary>
    ''' Gets spot location.
    ''' </summary>
    ReadOnly Property SpotLocation() As Point

    ''' <summary>
    ''' Gets SpotTemperature 
    ''' </summary>
    ReadOnly Property SpotTemperature() As [Double]


    ''' <summary>
    ''' Gets Average spot brightness value calculated according to spot figure.
    ''' </summary>
    ReadOnly Property SpotBrightness() As Byte


    ''' <summary>
    ''' Gets SpotPercentage 
    ''' </summary>
    ReadOnly Property SpotPercentage() As [Integer]

    ''' <summary>
    ''' Gets ThermoBuffers 
    ''' </summary>
    ReadOnly Property ThermoBuffers() As IThermoBuffer()

    ''' <summary>
    ''' Changes to the active buffer are announced through _ActiveThermoBufferChanged with
    ''' ThermoBufferEventArgs.
    ''' </summary>
    ReadOnly Property ActiveThermoBuffer As IThermoBuffer


    ReadOnly Property ChipBrightness() As [Integer]

    '''<summary>
    ''' Gets pixel minimum brightness difference
    ''' </summary>
    ReadOnly Property BrightnessMinDiff() As [Byte]

    ''' <summary>
    ''' Gets PixelBrightnessRange 
    ''' ATTENTION : Initialized to default value equal to InitialBrightnessRange
    ''' </summary>
    ReadOnly Property PixelBrightnessRange() As Range


    ''' <summary>
    '''  Gets PixelTemperature
    ''' </summary>
    ReadOnly Property PixelTemperature() As [Integer]


    ''' <summary>
    '''  Gets PixelEvalutation
    ''' </summary>
    ReadOnly Property PixelEvalutation() As String


    ''' <summary>
    ''' Gets Pyrometer subrange 
    ''' </summary>
    ReadOnly Property PyrometerSubRange() As Range

    ''' <summary>
    ''' Gets TemperatureTotalRange 
    ''' </summary>
    ReadOnly Property TemperatureTotalRange() As [Range]


    ''' <summary>
    ''' This is referenced by the spot-temperature rules above and by
    ''' IThermalImagingEvaluation.RangeOnTrack, whose lower bound is TemperatureMinDiff +
    ''' TemperatureOutOfRangeHighOffset.
    ''' </summary>
    ReadOnly Property TemperatureMinDiff() As [Integer]

    ''' <summary>
    ''' Gets TemperatureSubRange 
    ''' </summary>
    ReadOnly Property TemperatureSubRange() As [Range]


    ''' <summary>
    ''' Gets AutoRange 
    ''' </summary>
    ReadOnly Property AutoRange() As Boolean

    ''' <summary>
    ''' AutoRange ENABLED flag : in this state we CAN ADJUST RANGE AUTOMATICALLY.
    ''' </summary>
    ReadOnly Property AutoRangeEnabled() As Boolean

    ''' <summary>
    ''' Gets AutoRangeSupported 
    ''' </summary>
    ReadOnly Property AutoRangeSupported() As Boolean

    ''' <summary>
    '''  Gets Unit
    ''' </summary>
    ReadOnly Property Unit() As Enums.TempUnit

    ReadOnly Property EmissivityAutoFindEnabled() As Boolean

    ''' <summary>
    ''' Gets DisplayAll 
    ''' </summary>
    ReadOnly Property DisplayAll() As Boolean

    ''' <summary>
    ''' Gets DisplayNone 
    ''' </summary>
    ReadOnly Property DisplayNone() As Boolean

    ''' <summary>
    ''' Gets DisplaySpotFigure
    ''' </summary>
    ReadOnly Property DisplaySpotFigure() As Boolean


    ''' <summary>
    ''' Gets DisplaySpotHotPixels
    ''' </summary>
    ReadOnly Property DisplaySpotHotPixels() As Boolean

    ''' <summary>
    ''' Gets DisplaySpotBrightness
    ''' </summary>
    ReadOnly Property DisplaySpotBrightness() As Boolean

    ''' <summary>
    ''' Gets DisplaySpotTemperature
    ''' </summary>
    ReadOnly Property DisplaySpotTemperature() As Boolean


    ''' <summary>
    ''' Gets DisplayCursor
    ''' </summary>
    ReadOnly Property DisplayCursor() As Boolean

    '''<summary>
    ''' Gets ThermalImagingSupported 
    ''' </summary>
    ReadOnly Property ThermalImagingSupported() As Boolean


    ''' <summary>
    ''' Gets ThermalImagingEnabled 
    ''' </summary>
    ReadOnly Property ThermalImagingEnabled() As Boolean

    ''' <summary>
    ''' These sub-controls are read back from the values passed to the Set...Control methods above.
    ''' </summary>
    ReadOnly Property FrameSpotControl() As [IFrameSpotControl]

    ReadOnly Property ThermoFrameControl() As IThermoFrameControl
    ReadOnly Property LUTsTControl() As ILUTsTControl
    ReadOnly Property PalettesControl() As IPalettesControl

    ReadOnly Property ThermoDisplayControl() As IThermoDisplay

    ''' <summary>
    ''' Gets SelectedLutIndex
    ''' </summary>
    ReadOnly Property SelectedLutIndex() As Int32


    ''' <summary>
    ''' Gets ThermalRangeMode 
    ''' </summary>
    ReadOnly Property ThermalRangeMode() As Enums.ThermalRangeMode

    '''<summary>
    ''' Gets ThermalLongRangeGui 
    ''' </summary>
    ReadOnly Property ThermalLongRangeGui() As INTERFACEs.IThermalLongRangeGui


    ''' <summary>
    ''' Gets ThermalLongRangeSupported
    ''' </summary>
    ReadOnly Property ThermalLongRangeSupported() As [Boolean]


    '''<summary>
    ''' Gets FrameRateCache 
    ''' </summary>
    ReadOnly Property FrameRateCache() As [Double]

    ''' <summary>
    ''' The terminal type comes from the Obsolete namespace.
    ''' </summary>
    Sub SetTerminal(value As Obsolete.INTERFACEs.ITerminal)
    ReadOnly Property Terminal() As Obsolete.INTERFACEs.ITerminal

  End Interface


  ''' <summary>
  ''' Read-only status view for the user interface, disposed through IDisposableEx. Each indicator
  ''' is exposed as a tooltip text and colour pair together with its flags.
  ''' </summary>
  Public Interface IThermalImagingEvaluation
    Inherits IDisposableEx

    ''' <summary>
    ''' Each ToolTipText/ToolColor pair describes one indicator: spot temperature, range, emissivity
    ''' or adjustment. Both members of a pair should be read together.
    ''' </summary>
    ReadOnly Property SpotTemperatureToolTipText As String
    ReadOnly Property SpotTemperatureToolColor As Color
    ReadOnly Property RangeToolTipText As String
    ReadOnly Property RangeToolColor As Color
    ReadOnly Property EmissivityToolTipText As String
    ReadOnly Property EmissivityToolColor As Color
    ''' <summary>
    ''' The adjustment state is split into OnTrack and WAIT flags, which sit alongside the
    ''' adjustment tooltip and colour.
    ''' </summary>
    ReadOnly Property AdjustmentOnTrack As Boolean
    ReadOnly Property AdjustmentWAIT As Boolean
    ReadOnly Property AdjustmentToolTipText As String
    ReadOnly Property AdjustmentToolColor As Color

    '''<summary>
    ''' Gets PixelTemperature
    ''' </summary>
    '''<value>PixelTemperature</value>
    ReadOnly Property PixelTemperature() As Integer

    '''<summary>
    ''' Gets PixelEvalutation
    ''' </summary>
    '''<value>PixelEvalutation</value>
    ReadOnly Property PixelEvalutation() As String

    '''<summary>
    ''' Gets RangeWAIT
    ''' </summary>
    '''<value>Boolean</value>
    ReadOnly Property RangeWAIT() As Boolean

    '''<summary>
    ''' Gets RangeOVER
    ''' </summary>
    '''<value>Boolean</value>
    ReadOnly Property RangeOVER() As Boolean

    '''<summary>
    ''' Gets RangeUPPER
    ''' </summary>
    '''<value>Boolean</value>
    ReadOnly Property RangeUPPER() As Boolean

    '''<summary>
    ''' Gets RangeUNDER
    ''' </summary>
    '''<value>Boolean</value>
    ReadOnly Property RangeUNDER() As Boolean

    '''<summary>
    ''' Gets RangeLOW
    ''' </summary>
    '''<value>Boolean</value>
    ReadOnly Property RangeLOW() As Boolean

    '''<summary>
    ''' Gets RangeT 
    ''' </summary>
    '''<value>RangeT as Range</value>
    ReadOnly Property RangeT() As Range


    ''' <summary>
    ''' Gets SelectedLutIndex
    ''' </summary>
    '''<value>SelectedLutIndex as Int32</value>
    ReadOnly Property SelectedLutIndex() As Int32

    '''<summary>
    ''' Gets Unit 
    ''' </summary>
    ReadOnly Property Unit() As Enums.TempUnit

    '''<summary>
    ''' Gets RangeOnTrack 
    ''' </summary>
    '''<value>RangeOnTrack as Boolean. True if: (TemperatureMinDiff + TemperatureOutOfRangeHighOffset) &lt; Spot temperture &lt; (Range high - TemperatureOutOfRangeHighOffset)</value>
    ReadOnly Property RangeOnTrack() As [Boolean]

    ''' <summary>
    ''' AutoRange ENABLED flag : in this state we CAN ADJUST RANGE AUTOMATICALLY.
    ''' </summary>
    '''<value>AutoRangeEnabled as Boolean</value>
    ReadOnly Property AutoRangeEnabled() As Boolean

    '''<summary>
    ''' Gets EmissivityWAIT
    ''' </summary>
    '''<value>EmissivityWAIT as Boolean</value>
    ReadOnly Property EmissivityWAIT() As Boolean

    '''<summary>
    ''' Gets EmissivityErr
    ''' </summary>
    '''<value>EmissivityErr as Boolean</value>
    ReadOnly Property EmissivityErr() As Boolean

    '''<summary>
    ''' Gets EmissivityOnTrack
    ''' </summary>
    '''<value>EmissivityOnTrack as Boolean</value>
    '''<remarks>Emissivity setting is on track if isTimeout = false and difference between emissivity and pixel temperature is smaller than 10K</remarks>
    ReadOnly Property EmissivityOnTrack() As [Boolean]

    ''' <summary>
    ''' Gets Emissivity
    ''' </summary>
    ReadOnly Property Emissivity() As Int32

    ''' <summary>
    ''' Gets EmissivityAutoFindEnabled
    ''' </summary>
    '''<value>EmissivityAutoFindEnabled as Boolean</value>
    ReadOnly Property EmissivityAutoFindEnabled() As Boolean

  End Interface


End Namespace
