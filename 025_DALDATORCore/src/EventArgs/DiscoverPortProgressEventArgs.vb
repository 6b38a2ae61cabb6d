' Event argument classes for port and device discovery: begin, port created, port completed with
' an optional exception, device found, cancellable device found, and progress. The device
' arguments keep the port on the device itself, so the constructor changes the device that was
' passed in. The progress arguments are abstract and have two constructors: one for a position in
' a range, one for a failure.
Namespace EventArgs
<System.Diagnostics.DebuggerNonUserCode()> _
Public Class DiscoverBeginEventArgs
    Inherits System.EventArgs

End Class
<System.Diagnostics.DebuggerNonUserCode()> _
Public Class DiscoverPortCreatedEventArgs
    Inherits System.EventArgs
    Public ReadOnly Port As DALDATOR.Core.INTERFACEs.IPORT

    Public Sub New(ByVal port As DALDATOR.Core.INTERFACEs.IPORT)
        Me.Port = port
    End Sub

End Class
''' <summary>
''' Enthält Meldungen abgeschlosdner Portsuchvorgänge, bei denen eine Rückmeldung erwartet wird
''' </summary>
''' <remarks></remarks>
<System.Diagnostics.DebuggerNonUserCode()> _
Public Class DiscoverPortCompletedEventArgs
    Inherits System.EventArgs
    ''' <summary>
    ''' Standardports 255.255.255.255 etc.
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Port As DALDATOR.Core.INTERFACEs.IPORT
    ''' <summary>
    ''' Nothing when the search finished without error.
    ''' </summary>
    Public ReadOnly Exception As System.Exception

    Public Sub New(ByVal port As DALDATOR.Core.INTERFACEs.IPORT, ByVal ex As System.Exception)
        Me.Port = port
        Me.Exception = ex
    End Sub
End Class
<System.Diagnostics.DebuggerNonUserCode()> _
Public Class DiscoverDeviceEventArgs
    Inherits System.EventArgs

    Public Device As DALDATOR.Core.INTERFACEs.IDevice
    ''' <summary>
    ''' device must not be Nothing, because the constructor writes its PORT.
    ''' </summary>
    Public Sub New(ByVal device As DALDATOR.Core.INTERFACEs.IDevice, ByVal port As DALDATOR.Core.INTERFACEs.IPORT)
        Me.Device = device
        ' Overwrites whatever port the device held before.
        Me.Device.PORT = port
    End Sub
    ''' <summary>
    ''' Reads and writes Device.PORT, so the event arguments and the device always show the same
    ''' port.
    ''' </summary>
    Public Property PORT As DALDATOR.Core.INTERFACEs.IPORT
        Get
            Return Device.PORT
        End Get
        Set(ByVal value As DALDATOR.Core.INTERFACEs.IPORT)
            Device.PORT = value
        End Set
    End Property

End Class
<System.Diagnostics.DebuggerNonUserCode()> _
Public Class DiscoverDeviceCancelEventArgs
    Inherits DiscoverDeviceEventArgs
    ''' <summary>
    ''' Starts False; a handler sets it to True to cancel.
    ''' </summary>
    Public Cancel As Boolean = False

    Public Sub New(ByVal device As DALDATOR.Core.INTERFACEs.IDevice, ByVal port As DALDATOR.Core.INTERFACEs.IPORT)
        MyBase.New(device, port)

    End Sub

End Class
<System.Diagnostics.DebuggerNonUserCode()> _
Public MustInherit Class DiscoverPortProgressEventArgs
    Inherits System.EventArgs
    Public ReadOnly Minimum As Integer
    Public ReadOnly Maximum As Integer
    Public ReadOnly Value As Integer
    Public ReadOnly Port As DALDATOR.Core.INTERFACEs.IPORT

    Public ReadOnly Exception As System.Exception

    ''' <summary>
    ''' Exception stays Nothing with this constructor.
    ''' </summary>
    Public Sub New(ByVal port As DALDATOR.Core.INTERFACEs.IPORT, _
                   ByVal min As Integer, _
                   ByVal max As Integer, _
                   ByVal value As Integer)
        Me.Port = port
        Me.Minimum = min
        Me.Maximum = max
        Me.Value = value

    End Sub
    ''' <summary>
    ''' Leaves Port as Nothing and Minimum, Maximum and Value at 0.
    ''' </summary>
    Public Sub New(ByVal exception As System.Exception)
        Me.Exception = exception

    End Sub

End Class
End Namespace
