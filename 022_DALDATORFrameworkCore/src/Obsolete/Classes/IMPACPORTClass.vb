' Provides an abstract port that can be opened, closed, written to and read from. Subclasses do
' the device work through the Do* hooks, and this class wraps each hook with events and error
' handling. Open raises Opening, calls DoOpen, and raises Opened only if IsOpen then reports true;
' Close does the same for the closing events, but only for a port that is already open. Dispose
' closes the port first, then raises Disposing, calls DoDispose, raises Disposed and disposes the
' base. Every event passes the same PORTEventArgs instance, which is built with this object.
Imports DALDATOR.Framework.Core.Obsolete.INTERFACEs
Imports DALDATOR.Framework.Core.Obsolete.EventArgs
Imports DALDATOR.Framework.Core.Classes
Imports System.IO.Ports

Namespace Obsolete.Classes

  <Serializable>
  <System.Diagnostics.DebuggerNonUserCode()>
  Partial Public MustInherit Class IMPACPORTClass
    Inherits DALDATORBaseClassEx
    Implements IPORT

    '*** Constructor
    Public Sub New()
      MyBase.New(True)
      ' The read timeout starts at 1 until something calls SetReadTimeOut again. ReadTimeOut
      ' returns the stored value.
      SetReadTimeOut(1)
    End Sub

    '*** Abstract Methods
    Public MustOverride Sub DoDispose()
    Public MustOverride Sub SetClassDevice(ByVal value As Object)
    Protected MustOverride Function DoReadExisting() As String
    Protected MustOverride Sub DoClose()
    Protected MustOverride Sub DoOpen()
    Protected MustOverride Sub DoWriteLine(ByVal vProtocol As String)
    Protected MustOverride Sub DoCleanUp()

    '*** Dispose
    Public Overrides Sub Dispose()
      ' A repeated Dispose returns here and does nothing, so it raises no events and does not call
      ' DoDispose again.
      If Me.IsDisposed Then Exit Sub

      ' The port is closed before the Disposing event, so a handler sees the Closing and Closed
      ' events first and then the disposal events.
      If Me.IsOpen Then Me.Close()
      OnPORTDisposing(_vPORTEventArgs)
      Me.DoDispose()
      OnPORTDisposed(_vPORTEventArgs)

      MyBase.Dispose()
    End Sub

    '*** ToString
    Public Overrides Function ToString() As String
      Return MyBase.ToString
    End Function

    ' PORTClosed
    Public Event _EPORTClosed(ByVal sender As Object, ByVal e As PORTEventArgs) Implements IPORTEvents._EPORTClosed
    Protected Overridable Sub OnPORTClosed(e As PORTEventArgs) Implements IPORTEvents.OnPORTClosed
      ' Each On* method follows this pattern: it writes the class name and the current method
      ' name, found through reflection, to the debug output, then raises its event with this
      ' object as the sender.
      Debug.WriteLine(Me, MyBase.BaseClass.ClassName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name)
      RaiseEvent _EPORTClosed(Me, e)
    End Sub
    ' PORTClosing
    Public Event _EPORTClosing(ByVal sender As Object, ByVal e As PORTEventArgs) Implements IPORTEvents._EPORTClosing
    Protected Overridable Sub OnPORTClosing(e As PORTEventArgs) Implements IPORTEvents.OnPORTClosing
      Debug.WriteLine(Me, MyBase.BaseClass.ClassName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name)
      RaiseEvent _EPORTClosing(Me, e)
    End Sub
    ' PORTDisposed
    Public Event _EPORTDisposed(ByVal sender As Object, ByVal e As PORTEventArgs) Implements IPORTEvents._EPORTDisposed
    Protected Overridable Sub OnPORTDisposed(e As System.EventArgs) Implements IPORTEvents.OnPORTDisposed
      Debug.WriteLine(Me, MyBase.BaseClass.ClassName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name)
      RaiseEvent _EPORTDisposed(Me, e)
    End Sub
    ' PORTDisposing
    Public Event _EPORTDisposing(ByVal sender As Object, ByVal e As PORTEventArgs) Implements IPORTEvents._EPORTDisposing
    Protected Overridable Sub OnPORTDisposing(e As PORTEventArgs) Implements IPORTEvents.OnPORTDisposing
      Debug.WriteLine(Me, MyBase.BaseClass.ClassName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name)
      RaiseEvent _EPORTDisposing(Me, e)
    End Sub
    ' PORTOpened
    Public Event _EPORTOpened(ByVal sender As Object, ByVal e As PORTEventArgs) Implements IPORTEvents._EPORTOpened
    Protected Overridable Sub OnPORTOpened(e As PORTEventArgs) Implements IPORTEvents.OnPORTOpened
      Debug.WriteLine(Me, MyBase.BaseClass.ClassName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name)
      RaiseEvent _EPORTOpened(Me, e)
    End Sub
    ' PORTOpening
    Public Event _EPORTOpening(ByVal sender As Object, ByVal e As PORTEventArgs) Implements IPORTEvents._EPORTOpening
    Protected Overridable Sub OnPORTOpening(e As PORTEventArgs) Implements IPORTEvents.OnPORTOpening
      Debug.WriteLine(Me, MyBase.BaseClass.ClassName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name)
      RaiseEvent _EPORTOpening(Me, e)
    End Sub
    ' PORTLost
    Public Event _EPORTLost(ByVal sender As Object, ByVal e As PORTEventArgs) Implements IPORTEvents._EPORTLost
    Protected Overridable Sub OnPORTLost(e As PORTEventArgs) Implements IPORTEvents.OnPORTLost
      Debug.WriteLine(Me, MyBase.BaseClass.ClassName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name)
      RaiseEvent _EPORTLost(Me, e)
    End Sub
    ' ErrorRecievied
    Public Event _EErrorRecievied(ByVal sender As Object, ByVal e As PORTEventArgs) Implements IPORTEvents._EErrorRecievied
    Protected Overridable Sub OnErrorRecievied(ByVal e As PORTEventArgs) Implements IPORTEvents.OnErrorRecievied
      Debug.WriteLine(Me, MyBase.BaseClass.ClassName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name)
      RaiseEvent _EErrorRecievied(Me, e)
    End Sub

    ''' <summary>
    ''' A failure in DoReadExisting is recorded through BaseClass.SetError and not thrown, and the
    ''' method returns an empty string. A caller can tell a failed read from an empty one only
    ''' through the recorded error state.
    ''' </summary>
    Public Overridable Function ReadExisting() As String Implements IPORT.ReadExisting
      Try
        Return DoReadExisting()
      Catch ex As Exception
        MyBase.BaseClass.SetError(ex, True)
      End Try
      Return String.Empty
    End Function

    '*** Close 
    Public Overridable Sub Close() Implements INTERFACEs.IPORT.Close
      ' Closing a port that is not open does nothing and raises no events.
      If Not IsOpen Then Exit Sub

      Try
        OnPORTClosing(_vPORTEventArgs)
        Me.DoClose()
        ' Closed is raised only when DoClose really left the port closed. If it did not, Closing
        ' was raised with no matching Closed.
        If Not IsOpen Then OnPORTClosed(_vPORTEventArgs)
      Catch ex As Exception
        MyBase.BaseClass.SetError(ex, True)
      End Try
    End Sub

    '*** Open 
    Public Overridable Sub Open() Implements IPORT.Open
      ' Open does not check whether the port is already open. Unlike the other operations, any
      ' exception from a handler or from DoOpen reaches the caller instead of being recorded.
      Try
        OnPORTOpening(_vPORTEventArgs)
        Me.DoOpen()
        ' Opened is raised only when DoOpen really left the port open.
        If IsOpen Then OnPORTOpened(_vPORTEventArgs)
      Catch ex As Exception
        Throw ex
      End Try
    End Sub

    '*** WriteLine 
    Public Overridable Sub WriteLine(ByVal vText As String) Implements IPORT.WriteLine
      Try
        Me.DoWriteLine(vText)
        ' Line is updated only after DoWriteLine returns without an exception. It therefore holds
        ' the last text that was written successfully.
        _vLine = vText
      Catch ex As Exception
        MyBase.BaseClass.SetError(ex, True)
      End Try
    End Sub

    '*** CleanUp
    Public Overridable Sub CleanUp() Implements IPORT.CleanUp
      Try
        Me.DoCleanUp()
      Catch ex As Exception
        MyBase.BaseClass.SetError(ex, True)
      End Try
    End Sub

    '*** SetReadTimeOut
    Private _vReadTimeOut As Integer
    Public Overridable Sub SetReadTimeOut(value As Integer) Implements IPORT.SetReadTimeOut
      Try
        ' The value is stored without a range check, so zero or a negative number is accepted.
        _vReadTimeOut = value
      Catch ex As Exception
        MyBase.BaseClass.SetError(ex, True)
      End Try
    End Sub

    '*** ReadError
    Public MustOverride ReadOnly Property ReadError As SerialError Implements IPORT.ReadError
    '*** BytesToRead
    Public MustOverride ReadOnly Property BytesToRead As Integer Implements IPORT.BytesToRead
    '*** ClassDevice
    Public MustOverride ReadOnly Property ClassDevice As Object Implements IPORT.ClassDevice

    '*** ToCOM
    Public Function ToCOM() As IPORTCOM Implements IPORT.ToCOM
      ' The conversion is made at run time. It succeeds only when the concrete subclass implements
      ' IPORTCOM; otherwise it throws InvalidCastException. ToEthernet works the same way with
      ' IPORTEthernet.
      Return Me
    End Function
    '*** ToEthernet
    Public Function ToEthernet() As IPORTEthernet Implements IPORT.ToEthernet
      Return Me
    End Function

    '*** Operators
    Public Shared Operator =(ByVal obj1 As IMPACPORTClass, ByVal obj2 As IMPACPORTClass) As Boolean
      ' Two null operands count as equal, and exactly one null makes them unequal. Two non-null
      ' ports are compared only by BaseClass.ClassName, so two different instances with the same
      ' class name compare equal.
      If obj1 Is Nothing AndAlso obj2 Is Nothing Then
        Return True
      ElseIf obj1 Is Nothing AndAlso obj2 IsNot Nothing Then
        Return False
      ElseIf obj1 IsNot Nothing AndAlso obj2 Is Nothing Then
        Return False
      Else
        Return obj1.BaseClass.ClassName = obj2.BaseClass.ClassName
      End If
    End Operator
    ''' <summary>
    ''' This gives the exact opposite of the = operator in each of the four null and non-null cases.
    ''' </summary>
    Public Shared Operator <>(ByVal obj1 As IMPACPORTClass, ByVal obj2 As IMPACPORTClass) As Boolean
      If obj1 Is Nothing AndAlso obj2 Is Nothing Then
        Return False
      ElseIf obj1 Is Nothing AndAlso obj2 IsNot Nothing Then
        Return True
      ElseIf obj1 IsNot Nothing AndAlso obj2 Is Nothing Then
        Return True
      Else
        Return obj1.BaseClass.ClassName <> obj2.BaseClass.ClassName
      End If
    End Operator

    ''''' Private Members

    Dim _vPORTEventArgs As New PORTEventArgs(Me)

    '''' Public Members

    '*** PORTImpl
    Public Overridable Sub SetPORTImpl(ByVal value As IPORT)
    End Sub
    '*** ReadTimeOut
    Public Overridable ReadOnly Property ReadTimeOut() As Integer Implements IPORT.ReadTimeOut
      Get
        ' This returns 1 from the constructor unless SetReadTimeOut was called later.
        Return _vReadTimeOut
      End Get
    End Property
    '*** PORTImpl
    <ComponentModel.Browsable(False)>
    Public Overridable ReadOnly Property PORTImpl() As IPORT Implements IPORT.PORTImpl
      Get
        ' This always returns this object.
        Return Me
      End Get
    End Property
    '*** Line
    Private _vLine As String
    Public Overridable ReadOnly Property Line() As String Implements IPORT.Line
      Get
        ' Line is Nothing until the first successful WriteLine.
        Return _vLine
      End Get
    End Property
    '*** Type
    Public ReadOnly Property Type() As Enums.PORTtype Implements IPORT.Type
      Get
        ' IPORTCOM is checked first, so a subclass that implements both interfaces reports COM. A
        ' subclass that implements neither also reports COM.
        If TypeOf Me Is IPORTCOM Then Return Enums.PORTtype.COM
        If TypeOf Me Is IPORTEthernet Then Return Enums.PORTtype.Ethernet
        Return Enums.PORTtype.COM
      End Get
    End Property
    '*** IsDisposed
    Public Overridable Shadows ReadOnly Property IsDisposed() As Boolean Implements IPORT.IsDisposed
      Get
        ' This replaces the base member and reads the disposed flag kept by BaseClass.
        Return MyBase.BaseClass.IsDisposed
      End Get
    End Property

    ' *** ReadWaittime
    Dim _vReadWaittime As Integer
    Public Overridable Property ReadWaittime() As Integer Implements IPORT.ReadWaittime
      Get
        ' ReadWaittime is a plain stored value with no validation. It is 0 until it is set.
        Return _vReadWaittime
      End Get
      Set(value As Integer)
        _vReadWaittime = value
      End Set
    End Property
  End Class

End Namespace
