' Holds only delegate types for writing a frame as an Object, a Bitmap or a Byte array. The Bitmap
' and Byte-array delegates match the WriteFrame overloads of IFrameRecordFunction, so those calls
' can be made through a delegate.
Imports System

Namespace INTERFACEs

    Public Interface IFrameRecordControlFunction

#Region "Delegate WriteFrame"

        'WriteFrame-Delegate
        Delegate Sub WriteFrameDelegate(ByVal value As Object)

#End Region

#Region "Delegate WriteFrame/Bitmap"

        'WriteFrame/Bitmap-Delegate
        Delegate Sub WriteFrameBitmapDelegate(ByVal value As Bitmap)

#End Region

#Region "Delegate WriteFrame/ByteArray"

        'WriteFrame/ByteArray-Delegate
        Delegate Sub WriteFrameByteArrayDelegate(ByVal vArray As Byte())

#End Region

    End Interface

End Namespace
