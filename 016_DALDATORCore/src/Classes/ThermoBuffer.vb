' Pairs a frame buffer with a thermal imaging control and reaches through that control for the
' frame spot and thermo frame implementations. The frame buffer is fixed at construction, while
' the control is attached later through SetThermalImagingControl. That call must come before
' FrameSpotImpl or ThermoFrameImpl is read. Dispose also disposes the frame buffer it was given.
Imports DALDATOR.Core.INTERFACEs

Namespace Classes

    <System.Diagnostics.DebuggerNonUserCode()> Public Class ThermoBuffer : Inherits DALDATORBaseClassEx
        Implements IThermoBuffer

		Private _vFrameBuffer As FrameBuffer
		Private _vThermalImagingControl As IThermalImagingControl

		''' <summary>
		''' The IFrameBuffer argument is stored in a field typed FrameBuffer, so at runtime it must
		''' be a FrameBuffer instance.
		''' </summary>
		Public Sub New(ByRef vFrameBuffer As IFrameBuffer)
			MyBase.New(True)
			_vFrameBuffer = vFrameBuffer
		End Sub
		Public Sub SetThermalImagingControl(vThermalImagingControl As IThermalImagingControl) Implements IThermoBuffer.SetThermalImagingControl
			_vThermalImagingControl = vThermalImagingControl
		End Sub

		Public ReadOnly Property FrameBuffer As IFrameBuffer Implements IThermoBuffer.FrameBuffer
			Get
				Return _vFrameBuffer
			End Get
		End Property

		Public ReadOnly Property ThermalImagingControl As IThermalImagingControl Implements IThermoBuffer.ThermalImagingControl
			Get
				Return _vThermalImagingControl
			End Get
		End Property

		Public ReadOnly Property FrameSpotImpl As IFrameSpot Implements IThermoBuffer.FrameSpotImpl
			Get
				' Until SetThermalImagingControl has run, the field is Nothing and this getter
				' throws a NullReferenceException.
				Return _vThermalImagingControl.FrameSpotControl.FrameSpotImpl
			End Get
		End Property

		Public ReadOnly Property ThermoFrameImpl As IThermoFrame Implements IThermoBuffer.ThermoFrameImpl
			Get
				Return _vThermalImagingControl.ThermoFrameControl.ThermoFrameImpl
			End Get
		End Property

		Public Overrides Sub Dispose()
			If IsDisposed = True Then Return

			' This object owns the frame buffer. Disposing it ends the buffer for every other
			' holder too.
			If Me._vFrameBuffer.IsDisposed = False Then
				Me._vFrameBuffer.Dispose()
			End If

			MyBase.Dispose()
		End Sub


	End Class
End Namespace
