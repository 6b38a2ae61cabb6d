' Splits the updater contract into properties, control functions and update callbacks. Frame rate
' and thread priority are read-only and change only through SetFPS and SetThreadPriority, and
' Start and Stop sit beside an IsRunning flag. The two nested delegates have the same signatures
' as the IBitmapExFunction byte-array setters, so UpdateBitmap can receive one of those setters
' directly.
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.EventArgs

Namespace INTERFACEs

    Public Interface IBitmapExUpdaterProperty

#Region "Public"

#Region "FPS"

        ReadOnly Property FPS() As Integer
#End Region

#Region "ThreadPriority"
        ''' <summary>
        ''' The type is System.Threading.ThreadPriority, so the allowed values range from Lowest to
        ''' Highest.
        ''' </summary>
        ReadOnly Property ThreadPriority() As Threading.ThreadPriority
#End Region

#Region "IsRunning"
        ReadOnly Property IsRunning() As Boolean
#End Region


#End Region

#Region "Internal"
#Region "ByteArray"
        ''' <summary>
        ''' Gets the ByteArray
        ''' </summary>
        ''' <value></value>
        ''' <returns>ByteArray</returns>
        ''' <remarks></remarks>
        ReadOnly Property ByteArray As Byte()
#End Region

#End Region

    End Interface

    Public Interface IBitmapExUpdaterFunction

#Region "Public"

#Region "UpdateBitmap"
        Sub SetFPS(ByVal vFPS As Integer)

        Sub SetThreadPriority(ByVal value As Threading.ThreadPriority)

        Sub Start()
        ''' <summary>
        ''' The brackets are needed because Stop is a Visual Basic keyword; after a dot, callers
        ''' write updater.Stop() without them.
        ''' </summary>
        Sub [Stop]()
#End Region

#End Region

    End Interface

    Public Interface IBitmapExUpdaterDelegate


#Region "Internal"

#Region "UpdateBitmap" 
        Sub UpdateBitmap()

#Region "ByteArray"
        ''' <summary>
        ''' Occurs when BitmapEx must update its bitmap
        ''' </summary>
        ''' <param name="vDelegate">The SetByteArray delegate</param>
        ''' <remarks>At the end of the delegate when must call the UpdateBitmap method</remarks>
        Sub UpdateBitmap(ByVal vDelegate As SetBitmapByteArrayDelegate)

        Sub UpdateBitmap(ByVal vDelegate As SetBitmapByteArrayRGBDelegate)
        Delegate Sub SetBitmapByteArrayDelegate(ByRef vByteArray() As Byte, ByVal vBottomTop As Boolean)
        ''' <summary>
        ''' The RGB delegate adds three separate colour arrays before the bottom-to-top flag, in the
        ''' same order as the five-parameter SetBitmapByteArray overload.
        ''' </summary>
        Delegate Sub SetBitmapByteArrayRGBDelegate(ByRef vByteArray() As Byte, _
                                                   ByRef vRedArray() As Byte, _
                                                   ByRef vGreenArray() As Byte, _
                                                   ByRef vBlueArray() As Byte, _
                                                   ByVal vBottomTop As Boolean)
#End Region
#End Region

#End Region

    End Interface
End Namespace
