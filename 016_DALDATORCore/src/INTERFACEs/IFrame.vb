Imports System

Namespace INTERFACEs

    Public Interface IFrame
        Inherits IBaseClassEx

#Region "Frame setzen / ändern"

        ''' <summary>
        ''' vByteArray is ByRef, so the callee may replace the caller's array reference. Start and
        ''' end times are DirectShow reference times in 100 ns units: 0 to 400000 spans 40 ms, one
        ''' frame at 25 fps.
        ''' </summary>
        Sub SetFrameData(ByRef vByteArray As Byte(), ByVal vIntPtr As IntPtr, ByVal vSampleStartTime As Long, ByVal vSampleEndTime As Long, ByVal vBottomTop As Boolean, Optional ByVal vRepeated As Boolean = False)

        'Dublierten Frame setzen 
        Sub SetRepeated(ByVal vRepeated As Boolean)

#End Region

#Region "IntPtr"

        ReadOnly Property IntPtr() As IntPtr

#End Region

#Region "ByteArray"
        ReadOnly Property ByteArray() As Byte()

#End Region

#Region "FrameType"

        ReadOnly Property FrameType() As IFrameType

#End Region

#Region "SampleStartTime"

        ' DirectShow Zeitangaben für dieses Frame 
        ReadOnly Property SampleStartTime() As Long

#End Region

#Region "SampleEndTime"

        ' DirectShow Zeitangaben für dieses Frame 
        ReadOnly Property SampleEndTime() As Long

#End Region

#Region "rausfinden, ob das Bitmap von unten nach oben oder umgekehrt gezeichnet werden soll."

        ' Gibt zurück, ob die Frames von oben nach unten oder von unten nach oben gespeichert werden
        ReadOnly Property BottomTop() As Boolean

#End Region

#Region "Dublierter Frame"

        ''' <summary>
        ''' Set either by SetRepeated or by SetFrameData's optional vRepeated, which defaults to
        ''' False.
        ''' </summary>
        ReadOnly Property Repeated() As Boolean

#End Region

    End Interface

End Namespace
