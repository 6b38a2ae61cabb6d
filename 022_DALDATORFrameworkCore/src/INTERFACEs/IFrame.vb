' Declares an image frame whose data comes as a byte array plus a pointer. It also carries sample
' start and end times, a BottomTop flag, a repeat flag and a frame type.
Option Explicit On
Option Infer On

Imports System.Runtime.InteropServices
Imports DALDATOR.Framework.Core.Classes


Namespace INTERFACEs
Public Interface IFrame
    Inherits IBaseClassEx


    ''' <summary>
    ''' vByteArray is ByRef, so the method can reassign the caller's array variable. vRepeated is
    ''' Optional and defaults to False.
    ''' </summary>
    Sub SetFrameData(
                          ByRef vByteArray As Byte(),
                          ByVal vIntPtr As IntPtr,
                          ByVal vSampleStartTime As Long,
                          ByVal vSampleEndTime As Long,
                          ByVal vBottomTop As Boolean,
                          Optional vRepeated As Boolean = False)

    Sub SetRepeated(ByVal vRepeated As Boolean)

    ReadOnly Property IntPtr As IntPtr

    ReadOnly Property ByteArray As Byte()

    ReadOnly Property FrameType As IFrameType

    ReadOnly Property SampleStartTime As Long

    ReadOnly Property SampleEndTime As Long

    ReadOnly Property BottomTop As Boolean

    ReadOnly Property Repeated As Boolean

End Interface
End Namespace
