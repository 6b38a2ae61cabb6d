' Defines a bitmap wrapper split into property, function and event interfaces, which IBitmapEx
' recombines with IDisposableEx. Bitmap content is passed in and out as byte arrays: either one
' array or one array plus separate red, green and blue arrays, each time with a bottom-to-top
' flag. The events announce an available bitmap and a disposed one, following the same event, On
' method and delegate pattern as the UI interfaces.
Imports System.Drawing.Imaging

Namespace INTERFACEs

    ''' <summary>
    ''' Bitmap with direct access to its bytes.
    ''' </summary>
    Public Interface IBitmapEx
        Inherits IBitmapExProperty, IBitmapExFunction, IBitmapExEvent, IDisposableEx
    End Interface

    Public Interface IBitmapExProperty

#Region "Public"

#Region "Bitmap"
        ReadOnly Property Bitmap() As Bitmap 
#End Region

#Region "Width"
        ReadOnly Property Width() As Integer 
#End Region

#Region "Height"
        ReadOnly Property Height() As Integer 
#End Region

#Region "Size"
        ReadOnly Property Size() As Drawing.Size 
#End Region

#Region "Name"
        Property Name() As String 
#End Region

#Region "Locked"
        ReadOnly Property Locked() As Boolean 
#End Region

#Region "PixelFormat"
        ReadOnly Property PixelFormat() As System.Drawing.Imaging.PixelFormat
#End Region

#Region "Bottom-Top"
        ReadOnly Property BottomTop() As Boolean
#End Region

#End Region

#Region "Internal"

#Region "BitmapExImpl"
        ReadOnly Property BitmapExImpl() As IBitmapEx
#End Region


#End Region

    End Interface

    Public Interface IBitmapExFunction

#Region "Public"

#Region "Bitmap"

        ''' <summary>
        ''' Saves the image to the specified file in the specified format.
        ''' </summary>
        ''' <param name="vFullFilename">A string that contains the name of the file to which to save this image.</param>
        ''' <param name="vFormat">The ImageFormat for this image.</param>
        ''' <returns>True if save was successful, False if save was aborted</returns>
        ''' <remarks></remarks>
        Function SaveImage(ByVal vFullFilename As String, ByVal vFormat As System.Drawing.Imaging.ImageFormat) As Boolean 

#End Region

#Region "Size"

        ''' <summary>
        ''' Returns a Bitmap, whereas the other members of this region return nothing.
        ''' </summary>
        Function CopyClip() As Bitmap 

        Sub SetBitmapSize(ByVal vWidth As Integer, ByVal vHeight As Integer) 
        ''' <summary>
        ''' ByRef lets the implementation assign a different Bitmap to the caller's variable, so
        ''' afterwards that variable may not refer to the object that was passed.
        ''' </summary>
        Sub SetBitmap(ByRef vBitmap As Bitmap) 
        ''' <summary>
        ''' The one-array overload matches IBitmapExUpdaterDelegate.SetBitmapByteArrayDelegate and
        ''' the RGB overload matches SetBitmapByteArrayRGBDelegate, so either can be passed to
        ''' UpdateBitmap with AddressOf.
        ''' </summary>
        Sub SetBitmapByteArray(ByRef vByteArray() As Byte, ByVal vBottomTop As Boolean)
        Sub SetBitmapByteArray(ByRef vByteArray() As Byte, _
                               ByRef vRedArray() As Byte, _
                               ByRef vGreenArray() As Byte, _
                               ByRef vBlueArray() As Byte, _
                               ByVal vBottomTop As Boolean)

        ''' <summary>
        ''' The array is returned through the ByRef parameter, which may be reassigned, so read the
        ''' caller's variable after the call instead of keeping an earlier reference.
        ''' </summary>
        Sub GetBimapByteArray(ByRef vByteArray() As Byte)

#End Region

#End Region

#Region "Internal"
#Region "Bitmap"
        ''' <summary>
        ''' The two overloads differ only in whether a fill colour is given.
        ''' </summary>
        Sub ClearBitmapByteArray(ByVal vColor As Color)
        Sub ClearBitmapByteArray()

#End Region
#End Region

    End Interface

    Public Interface IBitmapExEvent

        ''' <summary>
        ''' OnBitmapAvailable and its delegate take only the event arguments, while the event adds a
        ''' sender.
        ''' </summary>
        Event _EBitmapAvailable(ByVal sender As Object, ByVal e As EventArgs.BitmapAvailableEventArgs) 
        Sub OnBitmapAvailable(ByVal e As EventArgs.BitmapAvailableEventArgs) 
        Delegate Sub OnBitmapAvailableDelegate(ByVal e As EventArgs.BitmapAvailableEventArgs)

        Event _EBitmapDisposed(ByVal sender As Object, ByVal e As System.EventArgs) 
        Sub OnBitmapDisposed(ByVal e As System.EventArgs) 
        Delegate Sub OnBitmapDisposedDelegate(ByVal e As System.EventArgs)
    End Interface

End Namespace


#Region "OLD VER"
Namespace INTERFACEs

    ''' <summary>
    ''' DEPRECATED
    ''' </summary>
    ''' <remarks></remarks>
    Public Interface IBitmapEx_OldVer
        Inherits IDisposable

        ''' <summary>
        ''' Both bitmaps are passed ByRef, so an implementation can leave a new Bitmap in the
        ''' caller's destination variable.
        ''' </summary>
        Overloads Sub CreateBitmap(ByRef vSourceBitmap As Bitmap, _
                                   ByRef vDestBitmap As Bitmap, _
                                   ByVal vSize As Size)
        Sub DeleteBitmap()

        ReadOnly Property Owner() As Control 
        ReadOnly Property Bitmap() As Bitmap 
    End Interface
End Namespace
#End Region
