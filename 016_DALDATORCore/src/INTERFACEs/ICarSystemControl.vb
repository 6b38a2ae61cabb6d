' Extends ICarSystem with what a hosting control adds: a pre-paint event and range events,
' CopyClip image copies, tab page state, a WndProcEx hook for Windows messages and a linked
' ICarSystem implementation. Several ICarSystem members are declared again with Shadows, which
' replaces the mouse helpers and GetMousePoint that take a Control with forms that need none.
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.EventArgs
Imports DALDATOR.Core.Classes

Namespace INTERFACEs
    Public Interface ICarSystemControl
        Inherits ICarSystem, ILanguageProperty

#Region "Events"

        ''' <summary>
        ''' _PrePaint carries the standard Windows Forms PaintEventArgs, and the two range events
        ''' share CarSystemEventArgs.
        ''' </summary>
        Event _PrePaint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        Event _RangeTextChanged(ByVal sender As Object, ByVal e As CarSystemEventArgs)
        Event _RangeUnitChanged(ByVal sender As Object, ByVal e As CarSystemEventArgs)

#End Region

#Region "Properties"


#Region "CopyClipDocumentName"

        ''' <summary>
        ''' The name can be written through the property or through SetCopyClipDocumentName; only
        ''' the function returns a Boolean.
        ''' </summary>
        Property CopyClipDocumentName() As String

        Function SetCopyClipDocumentName(ByVal value As String) As Boolean

#End Region

#End Region

#Region "Functions"

#Region "ForceNextSetXXX"

        ''' <summary>
        ''' The two Subs form a parameterless pair, and no property here reports which of them was
        ''' called last.
        ''' </summary>
        Sub ForceNextSetXXX()
        Sub DeForceNextSetXXX()

#End Region

#Region "CarSystem"


#Region "Tabpage"

        Property TabPage() As ITabpage

        Sub SetTabPage(ByVal value As ITabpage)

#End Region

#Region "Refresh"

        Sub SetStateTabpage()
        ''' <summary>
        ''' isTempo defaults to False; calls through an ICarSystemControl reference use this default
        ''' whatever the implementing class declares.
        ''' </summary>
        Sub SetStateTabpage(ByVal tabpageSettings As OsiTabpageSettings, Optional ByVal isTempo As Boolean = False)

#End Region

#End Region

#Region "CopyClip"

        Function CopyClip(ByVal imageWidth As UShort, _
                    ByVal imageHeight As UShort) As Bitmap

        Function CopyClip(ByVal imageWidth As UShort, _
                    ByVal imageHeight As UShort, _
                    ByVal backGroundColor As Color) As Bitmap

        ''' <summary>
        ''' userImage is ByRef, so the implementation may leave a different Bitmap in the caller's
        ''' variable.
        ''' </summary>
        Function CopyClip(ByVal imageWidth As UShort, _
                    ByVal imageHeight As UShort, _
                    ByVal backGroundColor As Color, _
                    ByRef userImage As Bitmap) As Bitmap


#End Region

#End Region

        ReadOnly Property CopyingClip() As Boolean
        ReadOnly Property IsResizing() As Boolean

#Region "Message"

#Region "Events"

        Event _EWindowsMessageCreated(ByVal sender As Object, ByVal e As WindowsMessageCreatedEventArgs)

#End Region

#Region "Functions"

        ''' <summary>
        ''' Message is a structure, so passing it ByRef is what lets changes such as a new Result
        ''' reach the caller.
        ''' </summary>
        Sub WndProcEx(ByRef m As System.Windows.Forms.Message)

#End Region

#End Region

#Region "Interface ICarSystem"

#Region "Property CarSystem"

        ''' <summary>
        ''' The stored value is an ICarSystem, which is the parameter type of
        ''' IScaling.CopyRangeDataFromCarSystemImpl.
        ''' </summary>
        Sub SetCarSysImpl(ByVal value As ICarSystem)

        ReadOnly Property CarSystemImpl() As ICarSystem

#End Region


        ''' <summary>
        ''' Shadows hides every inherited overload of the same name, so the DrawMouseCross form of
        ''' ICarSystem that takes a Control is reachable only after a cast to ICarSystem; the same
        ''' holds for the other three helpers.
        ''' </summary>
        Shadows Function DrawMouseCross(ByVal pen As Pen, _
                                Optional ByVal round As Boolean = False) As Point
        Shadows Function DrawMouseXaxis(ByVal pen As Pen, _
         Optional ByVal round As Boolean = False) As Point
        Shadows Function DrawMouseYaxis(ByVal pen As Pen, _
                                 Optional ByVal round As Boolean = False) As Point
        Shadows Function DrawMousePoint(ByVal pen As Pen, _
                         Optional ByVal round As Boolean = False) As Point

#Region "DrawScalingXy"


        Sub DrawScalingXy()
        Sub DrawScalingXy(ByVal logo As Bitmap, _
                            ByVal logoAlign As ContentAlignment)

        Sub DrawScalingXy(ByVal tickOption As ScalingTickOption, _
                         ByVal yTicksOption As ScalingTickOption)

        ''' <summary>
        ''' Here both tick options default to None, while DrawScalingX and DrawScalingY default to
        ''' Near, so leaving the option out gives different ticks depending on the method called.
        ''' </summary>
        Sub DrawScalingXy(ByVal clipBackColor As Color, _
                           ByVal foreColor As Color, _
                           ByVal carSysBackColor As Color, _
                           ByVal xScalingBackColor As Color, _
                           ByVal yScalingBackColor As Color, _
                           Optional ByVal xTextAlign As ContentAlignment = ContentAlignment.MiddleCenter, _
                           Optional ByVal tickOption As ScalingTickOption = ScalingTickOption.None, _
                           Optional ByVal xMinimumSizeHeight As Integer = 0, _
                           Optional ByVal yTextAlign As ContentAlignment = ContentAlignment.MiddleCenter, _
                           Optional ByVal yTicksOption As ScalingTickOption = ScalingTickOption.None, _
                           Optional ByVal yMinimumSizeWidth As Integer = 0, _
                           Optional ByVal ticksThick As Integer = 10, _
                           Optional ByVal logo As Bitmap = Nothing, _
                           Optional ByVal logoAlign As ContentAlignment = ContentAlignment.TopRight)

        Sub DrawScalingX(ByVal foreColor As Color, _
                         ByVal backColor As Color, _
                         Optional ByVal grids() As Double = Nothing, _
                         Optional ByVal tickOption As ScalingTickOption = ScalingTickOption.Near, _
                         Optional ByVal textAlign As ContentAlignment = ContentAlignment.MiddleCenter)

        Sub DrawScalingY(ByVal foreColor As Color, _
                       ByVal backColor As Color, _
                       Optional ByVal grids() As Double = Nothing, _
                       Optional ByVal ticksOption As ScalingTickOption = ScalingTickOption.Near, _
                       Optional ByVal textAlign As ContentAlignment = ContentAlignment.MiddleCenter)

#End Region

        ''' <summary>
        ''' GetMousePoint is shadowed in the same way: the ICarSystem form that takes a Control is
        ''' hidden through this interface.
        ''' </summary>
        Shadows Function GetMousePoint(Optional ByVal limitIfOutOfRange As Boolean = False, _
                                       Optional ByVal round As Boolean = False) As OsiPointF

        ''' <summary>
        ''' Refresh and Text are marked Shadows, which hides any same-named member of an inherited
        ''' interface; Refresh(interval) sits beside the read-only RefreshInterval.
        ''' </summary>
        Shadows Sub Refresh()
        Shadows Sub Refresh(ByVal interval As Integer)
        ReadOnly Property RefreshInterval() As Integer
        Shadows Property Text As String
        Shadows Sub SetText(ByVal value As String)

#End Region

    End Interface
End Namespace
