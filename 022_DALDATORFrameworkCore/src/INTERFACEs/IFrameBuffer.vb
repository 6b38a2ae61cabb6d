' Extends IFrame with lock control, byte access by index, PixelEx access by X and Y, and the frame
' buffer events.
Option Explicit On
Option Infer On

Imports DALDATOR.Framework.Core.Classes
Imports DALDATOR.Framework.Core.Structures

Namespace INTERFACEs
Public Interface IFrameBuffer
    Inherits IFrame, IFrameBufferEvents

    Sub Lock()
    Sub UnLock()

    Sub SetByte(ByVal Index As Int32, ByVal Value As Byte)
    Function GetByte(ByVal Index As Int32) As Byte

    Sub SetPixel(X As Int32, Y As Int32, value As PixelEx)
    Function GetPixel(X As Int32, Y As Int32) As PixelEx

    ReadOnly Property Locked As Boolean
    ReadOnly Property Index As Int32

End Interface
End Namespace
