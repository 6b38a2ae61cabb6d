' Holds one media sample: its byte array, pointer, start and end times, orientation and repeat
' flag, together with the frame type given at construction. SetFrameData either replaces all these
' fields together or, when any check fails, leaves the earlier contents untouched. Dispose also
' disposes the frame type, so the frame owns it.
Imports DALDATOR.Framework.Core.INTERFACEs

Namespace Classes
<System.Diagnostics.DebuggerNonUserCode()>
Public Class Frame : Inherits DALDATORBaseClassEx : Implements IFrame

    Private _vByteArray() As Byte
    Private _vFrameType As FrameType
    Private _vIntPtr As IntPtr
    Private _vSampleEndTime As Long
    Private _vSampleStartTime As Long
    Private _vBottomTop As Boolean
    Private _Repeated As Boolean

    Public Sub New(vFrameType As IFrameType)
        MyBase.New(True)
        _vFrameType = vFrameType
    End Sub


    Public Sub SetRepeated(vRepeated As Boolean) Implements IFrame.SetRepeated
        _Repeated = vRepeated
    End Sub


    ''' <summary>
    ''' The array is stored by reference. Rejected without notice: a missing or empty array, no
    ''' frame type or a zero BufferSize, a zero pointer, or a start after the end, e.g. start 100
    ''' with end 50; a start equal to the end is accepted.
    ''' </summary>
    Public Overridable Sub SetFrameData(ByRef vByteArray() As Byte,
                                        vIntPtr As IntPtr,
                                        vSampleStartTime As Long,
                                        vSampleEndTime As Long,
                                        vBottomTop As Boolean,
                                        Optional vRepeated As Boolean = False) Implements IFrame.SetFrameData



        If vByteArray Is Nothing Then Exit Sub
        If vByteArray.Length = 0 Then Exit Sub
        If _vFrameType Is Nothing Then Exit Sub
        If _vFrameType.BufferSize = 0 Then Exit Sub
        If vIntPtr = IntPtr.Zero Then Exit Sub
        If vSampleStartTime > vSampleEndTime Then Exit Sub

        _vIntPtr = vIntPtr
        _vByteArray = vByteArray
        _vSampleStartTime = vSampleStartTime
        _vSampleEndTime = vSampleEndTime
        _vBottomTop = vBottomTop
        ' vRepeated defaults to False, so a call that omits it clears an earlier
        ' SetRepeated(True).
        SetRepeated(vRepeated)
    End Sub

    Public Overridable ReadOnly Property ByteArray As Byte() Implements IFrame.ByteArray
        Get
            Return _vByteArray
        End Get
    End Property

    Public Overridable ReadOnly Property FrameType As IFrameType Implements IFrame.FrameType
        Get
            Return _vFrameType
        End Get
    End Property

    Public Overridable ReadOnly Property IntPtr As IntPtr Implements IFrame.IntPtr
        Get
            Return _vIntPtr
        End Get
    End Property

    Public Overridable ReadOnly Property SampleEndTime As Long Implements IFrame.SampleEndTime
        Get
            Return _vSampleEndTime
        End Get
    End Property

    Public Overridable ReadOnly Property SampleStartTime As Long Implements IFrame.SampleStartTime
        Get
            Return _vSampleStartTime
        End Get
    End Property

    Public Overridable ReadOnly Property BottomTop As Boolean Implements IFrame.BottomTop
        Get
            Return _vBottomTop
        End Get
    End Property

    Public Overridable ReadOnly Property Repeated As Boolean Implements IFrame.Repeated
        Get
            Return _Repeated
        End Get
    End Property

    Shadows ReadOnly Property IsDisposed As Boolean Implements IFrame.IsDisposed
        Get
            Return MyBase.IsDisposed
        End Get
    End Property

    ''' <summary>
    ''' The IsDisposed guard makes repeat calls harmless; assigning Nothing resets the times to 0
    ''' and BottomTop to False.
    ''' </summary>
    Overrides Sub Dispose()
        If IsDisposed Then Exit Sub

        _vFrameType.Dispose()
        _vFrameType = Nothing
        _vByteArray = Nothing
        _vIntPtr = IntPtr.Zero
        _vSampleStartTime = Nothing
        _vSampleEndTime = Nothing
        _vBottomTop = Nothing

        MyBase.Dispose()
    End Sub
End Class
End Namespace
