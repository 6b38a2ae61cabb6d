' Indexed frame that takes in frame data, gives byte and pixel access to it, and notifies
' listeners. SetFrameData passes data to the base Frame and raises _EFrameAvailable, unless the
' buffer is locked. A shared counter goes up in the constructor and down in Dispose. Dispose
' unlocks, disposes the base, raises _EDisposed and logs.
Imports DALDATOR.Framework.Core.EventArgs
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.Structures

Namespace Classes

	<System.Diagnostics.DebuggerNonUserCode()> Public Class FrameBuffer : Inherits Frame
		Implements IFrameBuffer

		''' <summary>
		''' Shared by all instances and not synchronized. The guard in Dispose keeps it from going
		''' below zero.
		''' </summary>
		Private Shared ItemCntr As Integer
		Private _vIndex As Integer
		Private _vLocked As Boolean

		Public Sub New(ByVal vFrameType As IFrameType, ByVal index As Integer)
			MyBase.New(vFrameType)
			Me._vIndex = index
			ItemCntr += 1
			Debug.WriteLine(Me, "FrameBuffer " & Index & " created ++++++++++++++++++++++++++++++++++++++++++")
		End Sub

		Public Overrides Sub SetFrameData(ByRef vByteArray() As Byte, ByVal vIntPtr As IntPtr, ByVal vSampleStartTime As Int64, vSampleEndTime As Int64, ByVal vBottomTop As Boolean, Optional ByVal vRepeated As Boolean = False)

			' While locked, incoming frames are dropped without raising _EFrameAvailable.
			If Locked = True Then
				Return
			End If

            MyBase.SetFrameData(vByteArray, vIntPtr, vSampleStartTime, vSampleEndTime, vBottomTop, vRepeated:=vRepeated)

			OnFrameAvailable(New FrameBufferEventArgs(Me))

		End Sub

		Public Overridable Function GetByte(ByVal Index As Integer) As Byte Implements IFrameBuffer.GetByte
			Return ByteArray(Index)
		End Function

		Public Overridable Function GetPixel(ByVal X As Integer, ByVal Y As Integer) As PixelEx Implements IFrameBuffer.GetPixel

			Dim vByteIndex As Integer
			Dim vR As Integer
			Dim vG As Integer
			Dim vB As Integer

			With ByteArray

				If BottomTop = True Then
					' Bottom-up rows put row Y at Height-Y-1. For 4x3 RGB24, BytesPerLine is 12,
					' so pixel (1,0) is at 12*(3-0-1)+1*3=27. The top-down branch gives
					' 3*(1+0*4)=3.
					vByteIndex = (MyBase.FrameType.BytesPerLine * (MyBase.FrameType.Height - Y - 1)) + (X * MyBase.FrameType.BytePerPixel)
				Else
					vByteIndex = MyBase.FrameType.BytePerPixel * (X + (Y * MyBase.FrameType.Width))
				End If
				' The three bytes at the offset are read as R, G, B in that order.
				vR = .Item(vByteIndex + 0)
				vG = .Item(vByteIndex + 1)
				vB = .Item(vByteIndex + 2)
				' The byte offset is kept in the pixel along with its coordinates and color.
				Return New PixelEx(X, Y, vByteIndex, vR, vG, vB)

			End With


		End Function

		''' <summary>
		''' No count is kept, so one UnLock clears any number of Lock calls.
		''' </summary>
		Public Overridable Sub [Lock]() Implements IFrameBuffer.Lock
			_vLocked = True
		End Sub

        Public Overridable Sub UnLock() Implements IFrameBuffer.UnLock
            If _vLocked = False Then Return
            _vLocked = False
        End Sub

		Public Overridable Sub SetByte(ByVal Index As Integer, ByVal Value As Byte) Implements IFrameBuffer.SetByte
			ByteArray(Index) = Value
		End Sub

		Public Overridable Sub SetPixel(ByVal X As Integer, ByVal Y As Integer, ByVal Value As PixelEx) Implements IFrameBuffer.SetPixel

			Dim vByteIndex As Integer


			' Offsets follow the same layout as GetPixel, including BottomTop and row padding.
			If BottomTop = True Then
				vByteIndex = (MyBase.FrameType.BytesPerLine * (MyBase.FrameType.Height - Y - 1)) + (X * MyBase.FrameType.BytePerPixel)
			Else
				vByteIndex = MyBase.FrameType.BytePerPixel * (X + (Y * MyBase.FrameType.Width))
			End If

			' Writes R, G, B in the same order GetPixel reads them.
			ByteArray(vByteIndex + 0) = Value.R
			ByteArray(vByteIndex + 1) = Value.G
			ByteArray(vByteIndex + 2) = Value.B

		End Sub

		Public Overridable ReadOnly Property Index() As Integer Implements IFrameBuffer.Index
			Get
				Return Me._vIndex
			End Get
		End Property

		Public Overridable Default Property Item(ByVal Index As Integer) As Byte
			Get
				Return GetByte(Index)
			End Get
			Set(ByVal value As Byte)
				SetByte(Index, value)
			End Set
		End Property

		''' <summary>
		''' This overload is picked by passing two arguments, while the one-argument default indexes
		''' raw bytes.
		''' </summary>
		Public Overridable Default Property Item(ByVal X As Integer, ByVal Y As Integer) As PixelEx
			Get
				Return GetPixel(X, Y)
			End Get
			Set(ByVal value As PixelEx)
				SetPixel(X, Y, value)
			End Set
		End Property

		Public Overridable ReadOnly Property Locked() As Boolean Implements IFrameBuffer.Locked
			Get
				Return _vLocked
			End Get
		End Property

		''' <summary>
		''' Shadows the base member and reports the base Frame's disposed state.
		''' </summary>
		Public Shadows ReadOnly Property IsDisposed() As Boolean Implements IFrameBuffer.IsDisposed
			Get
				Return MyBase.IsDisposed
			End Get
		End Property

#Region "Event/Delegate"

        Public Event _EFrameAvailable(ByVal sender As Object, ByVal e As FrameBufferEventArgs) _
           Implements IFrameBufferEvents._EFrameAvailable
		Public Overridable Sub OnFrameAvailable(ByVal e As FrameBufferEventArgs) Implements IFrameBufferEvents.OnFrameAvailable
			RaiseEvent _EFrameAvailable(Me, e)
		End Sub

		Public Event _EDisposed(ByVal sender As Object, ByVal e As FrameBufferEventArgs) _
		   Implements IFrameBufferEvents._EDisposed
		Public Overridable Sub OnDisposed(ByVal e As FrameBufferEventArgs) Implements IFrameBufferEvents.OnDisposed
			RaiseEvent _EDisposed(Me, e)
		End Sub
#End Region

        Public Overrides Sub Dispose()
            If IsDisposed = True Then Return
            ' Unlocks before the base Dispose so the buffer is never left locked.
            If Me.Locked = True Then UnLock()
            If ItemCntr > 0 Then ItemCntr -= 1
            MyBase.Dispose()
            ' Raised after the base Dispose, so handlers receive an already disposed buffer.
            OnDisposed(New FrameBufferEventArgs(Me))
            Debug.WriteLine(Me, "FrameBuffer " & Index & " deleted ------------------------------------------")
        End Sub



	End Class
End Namespace
