' Extends ICarSystem and ILanguageProperty with what a chart control adds: a tab page link, image
' copies at a requested size, resize and copy state, Windows message handling and refresh control.
' It also declares mouse-drawing and GetMousePoint overloads that omit the Control argument needed
' by ICarSystem. The DrawScalingXy family draws the scales of both axes with colours, tick
' options, minimum sizes and an optional logo.
Imports System.Drawing
Imports System.Windows.Forms

Imports DALDATOR.Framework.Core.Classes
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.Structures

Namespace INTERFACEs
    Public Interface ICarSystemControl : Inherits ICarSystem, ILanguageProperty

#Region "Properties"

#Region "Property Tabpage"

#Region "Property Tabpage Text"

        ''' <summary>
        ''' The document name has both a property and a Boolean setter, like the range display
        ''' formats in ICarSystem.
        ''' </summary>
        Property CopyClipDocumentName() As String
        Function SetCopyClipDocumentName(ByVal value As String) As Boolean

        ''' <summary>
        ''' Force Settings X Y and Bounds settings each time in carSystem
        ''' </summary>
        Sub ForceNextSetXXX()
        ''' <summary>
        ''' Takes no arguments, like ForceNextSetXXX, so any state the pair switches is held by the
        ''' implementing class.
        ''' </summary>
        Sub DeForceNextSetXXX()

#End Region 'Tabpage text

#Region "Property Tabpage links"

        ''' <summary>
        ''' The tab page can be set both through the TabPage property and through SetTabPage.
        ''' </summary>
        Property TabPage As ITabpage
        Sub SetTabPage(ByVal value As ITabpage)
        Sub SetStateTabpage()
        ''' <summary>
        ''' Callers that omit isTempo pass False.
        ''' </summary>
        Sub SetStateTabpage(ByVal tabpageSettings As OsiTabpageSettings, Optional ByVal isTempo As Boolean = False)

#End Region

#Region "Property Selection"

#End Region

#End Region

#Region "Events"

        ''' <summary>
        ''' No On methods are declared for these events, so only the implementing class can raise
        ''' them.
        ''' </summary>
        Event _PrePaint(sender As Object, e As PaintEventArgs)
        Event _RangeTextChanged(ByVal sender As Object, ByVal e As EventArgs.CarSystemEventArgs)
        Event _RangeUnitChanged(ByVal sender As Object, ByVal e As EventArgs.CarSystemEventArgs)


#End Region

#Region "Functions"
        ''' <summary>
        ''' Image sizes are UShort, so each is capped at 65535. The last overload takes userImage
        ''' ByRef, so an implementation may replace the caller's bitmap variable.
        ''' </summary>
        Function CopyClip(ByVal imageWidth As UShort, ByVal imageHeight As UShort) As Bitmap
        Function CopyClip(ByVal imageWidth As UShort, ByVal imageHeight As UShort, ByVal backGroundColor As Color) As Bitmap
        Function CopyClip(ByVal imageWidth As UShort, ByVal imageHeight As UShort, ByVal backGroundColor As Color, ByRef userImage As Bitmap) As Bitmap
        ''' <summary>
        ''' Both flags are read-only here, so only the implementing class can change them.
        ''' </summary>
        ReadOnly Property CopyingClip() As Boolean
        ReadOnly Property IsResizing() As Boolean

#Region "Windows messages Events"
        Event _EWindowsMessageCreated(sender As Object, e As EventArgs.WindowsMessageCreatedEventArgs)
        ''' <summary>
        ''' The Message is passed ByRef, so an implementation may alter it, for example its Result,
        ''' before the caller continues.
        ''' </summary>
        Sub WndProcEx(ByRef m As System.Windows.Forms.Message)

#End Region

#End Region

#Region "IOsiCarSystem"
        ''' <summary>
        ''' The wrapped ICarSystem is supplied through SetCarSysImpl and exposed read-only through
        ''' CarSystemImpl.
        ''' </summary>
        Sub SetCarSysImpl(ByVal value As ICarSystem)
        ReadOnly Property CarSystemImpl() As ICarSystem
#End Region

#Region "RANGES"



#Region "IOsiCarSystem"
#Region "Cursors"


#Region "DrawMouseCross"
        ''' <summary>
        ''' These overloads drop the Control argument of the ICarSystem versions; the optional round
        ''' defaults to False.
        ''' </summary>
        Function DrawMouseCross(ByVal pen As Pen, Optional ByVal round As Boolean = False) As Point
#End Region

#Region "DrawMouseXaxe"
        Function DrawMouseXaxis(ByVal pen As Pen, Optional ByVal round As Boolean = False) As Point
#End Region

#Region "DrawMouseYaxis"
        Function DrawMouseYaxis(ByVal pen As Pen, Optional ByVal round As Boolean = False) As Point
#End Region

#Region "DrawMousePoint"
        Function DrawMousePoint(ByVal pen As Pen, Optional ByVal round As Boolean = False) As Point
#End Region

#End Region 'Cursors

#Region "Drawings"
#Region "Scale"

        Sub DrawScalingXy()
        Sub DrawScalingXy(ByVal logo As Bitmap, ByVal logoAlign As ContentAlignment)
        Sub DrawScalingXy(ByVal tickOption As ScalingTickOption, ByVal yTicksOption As ScalingTickOption)
        ''' <summary>
        ''' Callers must give all five colours. Everything after them is optional, defaulting to
        ''' centred text, tick options None, minimum sizes 0, ticksThick 10, no logo and logo
        ''' alignment TopRight.
        ''' </summary>
        Sub DrawScalingXy(ByVal clipBackColor As Color, ByVal foreColor As Color, ByVal carSysBackColor As Color, _
                          ByVal xScalingBackColor As Color, ByVal yScalingBackColor As Color, _
                          Optional ByVal xTextAlign As ContentAlignment = ContentAlignment.MiddleCenter, Optional ByVal tickOption As ScalingTickOption = ScalingTickOption.None, Optional ByVal xMinimumSizeHeight As Integer = 0, _
                          Optional ByVal yTextAlign As ContentAlignment = ContentAlignment.MiddleCenter, Optional ByVal yTicksOption As ScalingTickOption = ScalingTickOption.None, Optional ByVal yMinimumSizeWidth As Integer = 0, _
                          Optional ByVal ticksThick As Integer = 10, Optional ByVal logo As Bitmap = Nothing, Optional ByVal logoAlign As ContentAlignment = ContentAlignment.TopRight)

        ''' <summary>
        ''' Unlike DrawScalingXy, these default their tick option to Near. The grids array may be
        ''' omitted, which passes Nothing.
        ''' </summary>
        Sub DrawScalingX(ByVal foreColor As Color, ByVal backColor As Color, Optional ByVal grids() As Double = Nothing, Optional ByVal tickOption As ScalingTickOption = ScalingTickOption.Near, Optional ByVal textAlign As ContentAlignment = ContentAlignment.MiddleCenter)
        Sub DrawScalingY(ByVal foreColor As Color, ByVal backColor As Color, Optional ByVal grids() As Double = Nothing, Optional ByVal ticksOption As ScalingTickOption = ScalingTickOption.Near, Optional ByVal textAlign As ContentAlignment = ContentAlignment.MiddleCenter)

#End Region 'Scale

#Region "DrawMousePoint"
        Function GetMousePoint(Optional ByVal limitIfOutOfRange As Boolean = False, Optional ByVal round As Boolean = False) As OsiPointF
#End Region

#End Region

#Region "Functions"
        ''' <summary>
        ''' Overloads pairs the parameterless Refresh with the interval form, and RefreshInterval
        ''' exposes the interval read-only.
        ''' </summary>
        Overloads Sub Refresh()
        Overloads Sub Refresh(ByVal interval As Integer)
        ReadOnly Property RefreshInterval() As Integer

        ''' <summary>
        ''' Shadows hides any inherited member named Text, so through this interface these are the
        ''' Text and SetText that are reached.
        ''' </summary>
        Shadows Property Text() As String
        Shadows Sub SetText(ByVal value As String)

#End Region

#End Region

#End Region

#End Region

    End Interface

End Namespace
