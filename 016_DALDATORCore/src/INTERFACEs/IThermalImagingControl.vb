' Declares the main thermal imaging control, built on the grabber control, its own event interface
' and IBaseClassEx. Subsystems follow a Create, Set and read-only getter pattern: Create returns
' an instance, Set injects one, and the read-only property hands it back. Configuration goes in
' through the Set methods in the region below and is read back through the read-only properties
' after it. Offline data, ROI projects and plain files each load through a pair of overloads, one
' taking a file name and one taking none.
Namespace INTERFACEs
Public Interface IThermalImagingControl
    Inherits IGrabberControl, IThermalImagingControlEvents, IBaseClassEx


    ReadOnly Property PyrManagediOdevice() As IPyrManagediOdevice

    ReadOnly Property ThermalImagingEvaluation() As IThermalImagingEvaluation

    Function CreateThermalImagingEvaluation() As IThermalImagingEvaluation

    Function CreateToolThermalImagingManagerDragDropFile() As Classes.ToolDragDropBase
    ReadOnly Property ToolThermalImagingManagerDragDropFile() As Classes.ToolDragDropBase

    ''' <summary>
    ''' Only the offline file manager and the offline menu item have Set methods. The evaluation,
    ''' drag-drop tool and loader have only Create and a read-only property.
    ''' </summary>
    Function CreateFileManagerOffline() As IFileManager
    Sub SetFileManagerOffline(ByVal value As IFileManager)
    ReadOnly Property FileManagerOffline() As IFileManager

    ''' <summary>
    ''' Neither overload has an As clause, so the declared return type is Object.
    ''' </summary>
    Function SaveImageSequence()
    Function SaveImageSequence(ByVal data As Structures.SaveImageSequenceData)
    Sub StopImageSequence()
    ''' <summary>
    ''' Read-only here; changes are announced through _ESaveImageSequenceEnabledChanged on the
    ''' events interface.
    ''' </summary>
    ReadOnly Property SaveImageSequenceEnabled() As Boolean
    ReadOnly Property SaveBitmapSequenceCounter() As Integer

    Function GetBrightArray() As Byte()
    ''' <summary>
    ''' The Byte() and Int16() results match the input types of the first and third
    ''' CalculateTempData overloads on IRoiObject.
    ''' </summary>
    Function GetTempArray() As Int16()

    Function TryDisconnect() As Boolean

    Sub SetPyrometerSerialnumber(ByVal value As String)
    ReadOnly Property PyrometerSerialnumber() As String
    Sub SetPyrometerName(ByVal value As String)
    ReadOnly Property PyrometerName() As String

    ''' <summary>
    ''' System.EventArgs is written out in full because EventArgs also names a namespace in this
    ''' project, as EventArgs.ThermoReaderEventArgs on the next line shows.
    ''' </summary>
    Event _ThermoLoaderLoadBegin(ByVal sender As Object, ByVal e As System.EventArgs)
    Event _ThermoReaderSeeked(ByVal sender As Object, ByVal e As EventArgs.ThermoReaderEventArgs)
    Event _ThermoLoaderLoadEnd(ByVal sender As Object, ByVal e As EventArgs.FileOpenEventArgs)


    Sub DoThermoRecordWriteThermo()
    ReadOnly Property ThermoRecordControl() As IThermoRecordControl
    ReadOnly Property IsRecording() As Boolean
    ReadOnly Property ThermoReaderControl() As IThermoReaderControl

    ReadOnly Property ThermalImagingTiD() As Boolean
    ReadOnly Property ThermalImagingTiR() As Boolean
    ReadOnly Property ThermalImagingOffline() As Boolean
    ReadOnly Property ThermalImagingOfflinePreparing() As Boolean
    ''' <summary>
    ''' Each pair differs only in whether a file name is passed, and each overload returns a
    ''' Boolean.
    ''' </summary>
    Function LoadOfflineFromFile() As Boolean
    Function LoadOfflineFromFile(ByVal fullFilename As String) As Boolean
    Function LoadRoiProjectFromFile() As Boolean
    Function LoadRoiProjectFromFile(ByVal vFullFilename As String) As Boolean
    Function LoadFromFile() As Boolean
    Function LoadFromFile(ByVal fullFilename As String) As Boolean

    Function CreateThermoLoader() As IThermoLoader
    ReadOnly Property ThermoLoader() As IThermoLoader
    Function CreateToolThermalImagingMenuItemOffline() As ToolStripMenuItem
    Sub SetToolThermalImagingMenuItemOffline(ByVal value As ToolStripMenuItem)
    ReadOnly Property ToolThermalImagingMenuItemOffline() As System.Windows.Forms.ToolStripMenuItem

    Sub SetROI(ByVal value As IROI)
    ReadOnly Property ROI() As IROI

    Sub BindRoiToolKeyboardDrawToForm(ByVal vForm As Form)
    Sub BindRoiToolFileManagerToForm(ByVal vForm As Form)
    Sub BindRoiToolsToForm(ByVal vForm As Form)

#Region " Set ThermalImaging functions  "    

    ''' <summary>
    ''' The same setter and read-only property pair as on IRoiObject.
    ''' </summary>
    Sub SetMeasuringDistance(ByVal value As Integer)
    ReadOnly Property MeasuringDistance() As Integer

    Sub CheckGrabberThermalImagingCompatibility(ByVal vThermalImagingEnabled As Boolean)
    Sub SetLanguage(ByVal vArray As String())
    Sub SetSpotDiameter(ByVal value As Integer)
    Sub SetSpotLocation(ByVal value As Point)
    Sub SetPyrometerSubRange(ByVal vPyrometerSubRange As Structures.Range)
    ''' <summary>
    ''' Takes the temperature as a Double, while IRoiObject.CalculateTempData takes an Integer. A
    ''' caller passing SpotTemperature on must convert it, for example 812.6 becoming 813.
    ''' </summary>
    Sub SetSpotTemperature(ByVal vSpotTemperature As Double, ByVal PyrometerSubRange As Structures.Range)
    Sub SetSpotPercentage(ByVal value As Integer)
    ''' <summary>
    ''' The individual SetDisplay setters sit beside these two; DisplayAll and DisplayNone are only
    ''' read back, below.
    ''' </summary>
    Sub SetDisplayAll()
    Sub SetDisplayNone()
    Sub SetDisplaySpotFigure(ByVal value As Boolean)
    Sub SetDisplaySpotTemperature(ByVal value As Boolean)
    Sub SetDisplaySpotHotPixels(ByVal value As Boolean)
    Sub SetDisplaySpotBrightness(ByVal value As Boolean)
    Sub SetDisplayCursor(ByVal value As Boolean)
    Sub SetThermalImagingSupported(ByVal value As Boolean)
    Sub SetThermalImagingEnabled(ByVal value As Boolean)
    Sub SetTemperatureSubRange(ByVal value As Structures.Range)
    Sub SetAutoRangeCancel()
    Sub SetAutoRangeEnabled(ByVal value As Boolean)
    Sub SetAutoRange()
    Sub SelectLutByIndex(ByVal value As Integer)
    Sub SetUnit(ByVal value As Enums.TempUnit)
    Sub SetEmissivity(ByVal value As Integer)
    Sub SetEmissivityAutoFind()
    Sub SetEmissivityAutoFindEnabled(ByVal value As Boolean)

    ''' <summary>
    ''' Each of these five setters has a read-only counterpart further down, with the same interface
    ''' type.
    ''' </summary>
    Sub SetFrameSpotControl(ByVal vFrameSpotControl As IFrameSpotControl)
    Sub SetThermoFrameControl(ByVal vThermoFrameControl As IThermoFrameControl)
    Sub SetPalettesControl(ByVal vPalettesControl As IPalettesControl)
    Sub SetLUTsTControl(ByVal vLUTsTControl As ILUTsTControl)
    Sub SetThermoDisplayControl(ByVal vThermoDisplayControl As IThermoDisplay)

    Sub SetThermalLongRangeGui(ByVal value As IThermalLongRangeGui)

#End Region

    ReadOnly Property DefaultBrightnessRange() As Structures.Range

    ''' <summary>
    ''' Optional defaults are compiled into each call site. Changing 150 or 5000 here therefore
    ''' affects only callers that are rebuilt.
    ''' </summary>
    Sub LockGrabberThread(Optional ByVal waitAfterUnlock As Integer = 150, Optional ByVal timeOut As Integer = 5000)
    Sub UnlockGrabberThread()
    ReadOnly Property GrabberThreadLocked() As Boolean

    ReadOnly Property SpotDiameter() As Integer
    ReadOnly Property SpotLocation() As Point
    ReadOnly Property SpotTemperature() As Double
    ReadOnly Property SpotBrightness() As Byte
    ReadOnly Property SpotPercentage() As Integer

    ''' <summary>
    ''' Changes to ActiveThermoBuffer are announced by _ActiveThermoBufferChanged on the events
    ''' interface.
    ''' </summary>
    ReadOnly Property ThermoBuffers() As IThermoBuffer()
    ReadOnly Property ActiveThermoBuffer() As IThermoBuffer

    ReadOnly Property ChipBrightness() As Integer
    ReadOnly Property BrightnessMinDiff() As Byte

    ReadOnly Property PixelBrightnessRange() As Structures.Range
    ReadOnly Property PixelTemperature() As Integer
    ReadOnly Property PixelEvalutation() As String

    ''' <summary>
    ''' Written through SetPyrometerSubRange; SetSpotTemperature also takes a range.
    ''' </summary>
    ReadOnly Property PyrometerSubRange() As Structures.Range

    ReadOnly Property TemperatureTotalRange() As Structures.Range
    ReadOnly Property TemperatureMinDiff() As Integer
    ''' <summary>
    ''' Written through SetTemperatureSubRange; changes are announced by
    ''' _ETemperatureSubRangeChanged.
    ''' </summary>
    ReadOnly Property TemperatureSubRange() As Structures.Range
    ReadOnly Property AutoRange() As Boolean
    ReadOnly Property AutoRangeEnabled() As Boolean
    ReadOnly Property AutoRangeSupported() As Boolean
    ReadOnly Property Unit() As Enums.TempUnit
    ReadOnly Property EmissivityAutoFindEnabled() As Boolean


    ReadOnly Property DisplayAll() As Boolean
    ReadOnly Property DisplayNone() As Boolean
    ReadOnly Property DisplaySpotFigure() As Boolean
    ReadOnly Property DisplaySpotHotPixels() As Boolean
    ReadOnly Property DisplaySpotBrightness() As Boolean
    ReadOnly Property DisplaySpotTemperature() As Boolean
    ReadOnly Property DisplayCursor() As Boolean
    ReadOnly Property ThermalImagingSupported() As Boolean
    ReadOnly Property ThermalImagingEnabled() As Boolean

    ReadOnly Property FrameSpotControl() As IFrameSpotControl
    ReadOnly Property ThermoFrameControl() As IThermoFrameControl
    ReadOnly Property LUTsTControl() As ILUTsTControl
    ReadOnly Property PalettesControl() As IPalettesControl
    ReadOnly Property ThermoDisplayControl() As IThermoDisplay
    ReadOnly Property SelectedLutIndex() As Integer

    ''' <summary>
    ''' No setter is declared for this mode; changes are visible only through
    ''' _EThermalRangeModeChanged.
    ''' </summary>
    ReadOnly Property ThermalRangeMode() As Enums.ThermalRangeMode
    ReadOnly Property ThermalLongRangeGui() As IThermalLongRangeGui
    ReadOnly Property ThermalLongRangeSupported() As Boolean
    ReadOnly Property FrameRateCache() As Integer

    ''' <summary>
    ''' This terminal type comes from Obsolete.INTERFACEs, not from the ITerminal in
    ''' DALDATOR.Core.INTERFACEs. The two are not interchangeable.
    ''' </summary>
    Sub SetTerminal(ByVal value As Obsolete.INTERFACEs.ITerminal)
    ReadOnly Property Terminal() As Obsolete.INTERFACEs.ITerminal


End Interface
End Namespace
