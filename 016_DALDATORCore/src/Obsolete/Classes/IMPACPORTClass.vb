' Provides an abstract port whose public actions (Open, Close, WriteLine, ReadExisting, CleanUp,
' Dispose) add events, state and error handling around MustOverride Do* members that a derived
' class implements for the real transport. Open, Close and Dispose raise lifecycle events around
' the Do* call, and all of them pass one PORTEventArgs instance that is created with the object.
' Most failures are passed to BaseClass.SetError rather than thrown, but Open rethrows to its
' caller. The IsOpen value reported by the derived class decides whether the Opened and Closed
' events fire. The = and <> operators compare BaseClass.ClassName, not object identity.
Imports System.ComponentModel
Imports System.IO.Ports
Imports DALDATOR.Core.Obsolete.EventArgs
Imports DALDATOR.Core.Obsolete.Enums
Imports DALDATOR.Core.Obsolete.INTERFACEs
Namespace Obsolete.Classes
   <Diagnostics.DebuggerNonUserCode()> _
  <Serializable()> Partial Public MustInherit Class IMPACPORTClass
    Inherits DALDATOR.Core.Classes.DALDATORBaseClassEx
    Implements DALDATOR.Core.Obsolete.INTERFACEs.IPORTEvents 'Projektintern - Raise event from inside, from outside only subscribe
    Implements DALDATOR.Core.Obsolete.INTERFACEs.IPORT 'Only Read, allow to Write if allow in implementation class, not for end-user
#Region " Member Events "
    ''' <summary>
    ''' Event if port was closed
    ''' </summary>
    ''' <param name="e">PortEventArgs</param>
    Public Event _EPORTClosed(ByVal sender As Object, ByVal e As DALDATOR.Core.Obsolete.EventArgs.PORTEventArgs) Implements INTERFACEs.IPORTEvents._EPORTClosed

    Protected Overridable Sub OnPORTClosed(ByVal e As DALDATOR.Core.Obsolete.EventArgs.PORTEventArgs) Implements INTERFACEs.IPORTEvents.OnPORTClosed
      ' Each On* raiser logs its own method name, found through reflection, together with the
      ' class name before it raises its event.
      DALDATOR.Core.Classes.Debug.WriteLine(Me, BaseClass.ClassName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name)
      RaiseEvent _EPORTClosed(Me, e)
    End Sub
    ''' <summary>
    ''' Port is closing event
    ''' </summary>
    ''' <param name="e">PortEventArgs</param>
    Public Event _EPORTClosing(ByVal sender As Object, ByVal e As DALDATOR.Core.Obsolete.EventArgs.PORTEventArgs) Implements INTERFACEs.IPORTEvents._EPORTClosing

    Protected Overridable Sub OnPORTClosing(ByVal e As DALDATOR.Core.Obsolete.EventArgs.PORTEventArgs) Implements INTERFACEs.IPORTEvents.OnPORTClosing
      DALDATOR.Core.Classes.Debug.WriteLine(Me, BaseClass.ClassName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name)
      RaiseEvent _EPORTClosing(Me, e)
    End Sub
    ''' <summary>
    ''' For Dispose staff
    ''' </summary>
    ''' <param name="e">Standard EventArgs</param>
    Public Event _EPORTDisposed(ByVal sender As Object, ByVal e As DALDATOR.Core.Obsolete.EventArgs.PORTEventArgs) Implements INTERFACEs.IPORTEvents._EPORTDisposed

    Protected Overridable Sub OnPORTDisposed(ByVal e As System.EventArgs) Implements INTERFACEs.IPORTEvents.OnPORTDisposed
      DALDATOR.Core.Classes.Debug.WriteLine(Me, BaseClass.ClassName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name)
      ' The parameter is typed System.EventArgs, so the argument must really be a PORTEventArgs;
      ' any other EventArgs makes this cast throw InvalidCastException. Dispose passes the shared
      ' instance.
      RaiseEvent _EPORTDisposed(Me, CType(e, PORTEventArgs))
    End Sub
    ''' <summary>
    ''' Port is disposed known as execute staff for dispose
    ''' </summary>
    ''' <param name="e">PortEventArgs</param>
    Public Event _EPORTDisposing(ByVal sender As Object, ByVal e As DALDATOR.Core.Obsolete.EventArgs.PORTEventArgs) Implements INTERFACEs.IPORTEvents._EPORTDisposing

    Protected Overridable Sub OnPORTDisposing(ByVal e As DALDATOR.Core.Obsolete.EventArgs.PORTEventArgs) Implements INTERFACEs.IPORTEvents.OnPORTDisposing
      DALDATOR.Core.Classes.Debug.WriteLine(Me, BaseClass.ClassName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name)
      RaiseEvent _EPORTDisposing(Me, e)
    End Sub

    ''' <summary>
    ''' Port was opened
    ''' </summary>
    ''' <param name="e">PortEventArgs</param>
    Public Event _EPORTOpened(ByVal sender As Object, ByVal e As DALDATOR.Core.Obsolete.EventArgs.PORTEventArgs) Implements INTERFACEs.IPORTEvents._EPORTOpened

    Protected Overridable Sub OnPORTOpened(ByVal e As DALDATOR.Core.Obsolete.EventArgs.PORTEventArgs) Implements INTERFACEs.IPORTEvents.OnPORTOpened
      DALDATOR.Core.Classes.Debug.WriteLine(Me, BaseClass.ClassName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name)
      RaiseEvent _EPORTOpened(Me, e)
    End Sub
    ''' <summary>
    ''' Port is opening event
    ''' </summary>
    ''' <param name="e">PortEventArgs</param>
    Public Event _EPORTOpening(ByVal sender As Object, ByVal e As DALDATOR.Core.Obsolete.EventArgs.PORTEventArgs) Implements INTERFACEs.IPORTEvents._EPORTOpening

    Protected Overridable Sub OnPORTOpening(ByVal e As DALDATOR.Core.Obsolete.EventArgs.PORTEventArgs) Implements INTERFACEs.IPORTEvents.OnPORTOpening
      DALDATOR.Core.Classes.Debug.WriteLine(Me, BaseClass.ClassName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name)
      RaiseEvent _EPORTOpening(Me, e)
    End Sub
    ''' <summary>
    ''' Port connection is lost
    ''' </summary>
    ''' <param name="e">PortEventArgs</param>
    Public Event _EPORTLost(ByVal sender As Object, ByVal e As DALDATOR.Core.Obsolete.EventArgs.PORTEventArgs) Implements INTERFACEs.IPORTEvents._EPORTLost

    Protected Overridable Sub OnPORTLost(ByVal e As DALDATOR.Core.Obsolete.EventArgs.PORTEventArgs) Implements INTERFACEs.IPORTEvents.OnPORTLost
      DALDATOR.Core.Classes.Debug.WriteLine(Me, BaseClass.ClassName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name)
      RaiseEvent _EPORTLost(Me, e)
    End Sub
    ''' <summary>
    ''' Port recieved a serial error
    ''' </summary>
    ''' <param name="e">PortErrorEventArgs with serial error and message</param>
    Public Event _EErrorRecievied(ByVal sender As Object, ByVal e As DALDATOR.Core.Obsolete.EventArgs.PORTEventArgs) Implements INTERFACEs.IPORTEvents._EErrorRecievied

    Protected Overridable Sub OnErrorRecievied(ByVal e As DALDATOR.Core.Obsolete.EventArgs.PORTEventArgs) Implements INTERFACEs.IPORTEvents.OnErrorRecievied
      DALDATOR.Core.Classes.Debug.WriteLine(Me, BaseClass.ClassName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name)
      RaiseEvent _EErrorRecievied(Me, e)
    End Sub
#End Region

#Region " Member Variables "
    ''' <summary>
    ''' Holds the value behind ReadTimeOut; the constructor sets it to 1.
    ''' </summary>
    Private _vReadTimeOut As Integer
    ''' <summary>
    ''' PORT Mode to overwrite
    ''' </summary>
    Public Overridable Sub SetPORTImpl(ByVal value As DALDATOR.Core.Obsolete.INTERFACEs.IPORT) Implements IPORTFunction.SetPORTImpl
    End Sub
    ''' <summary>
    ''' reads everything is there
    ''' </summary>
    Public Overridable Function ReadExisting() As String Implements INTERFACEs.IPORT.ReadExisting
      Try
        ' When DoReadExisting throws, the error is recorded and an empty string is returned, so an
        ' empty result can mean either no data or a recorded failure.
        Return DoReadExisting()
      Catch ex As Exception
        BaseClass.SetError(ex, True)
      End Try
      Return String.Empty
    End Function

#Region "Characteristics"
    ''' <summary>
    ''' The derived class returns whatever data is currently buffered; its exceptions are caught by
    ''' ReadExisting.
    ''' </summary>
    Protected MustOverride Function DoReadExisting() As String
    ''' <summary>
    ''' To close PORT
    ''' </summary>
    Public Overridable Sub Close() Implements INTERFACEs.IPORT.Close
      ' Closing an already closed port returns at once, so the Closing and Closed events do not
      ' fire a second time.
      If IsOpen = False Then Exit Sub 'Jump out if already closed
      Try
        OnPORTClosing(_vPORTEventArgs)
        DoClose()
        ' Closed fires only if DoClose really left the port closed; otherwise the handlers will
        ' have seen Closing with no Closed after it.
        If IsOpen = False Then OnPORTClosed(_vPORTEventArgs)
      Catch ex As Exception
        BaseClass.SetError(ex, True)
      End Try
    End Sub
    ''' <summary>
    ''' The override must make IsOpen report False, or the Closed event is skipped.
    ''' </summary>
    Protected MustOverride Sub DoClose()
    ''' <summary>
    ''' To open PORT
    ''' </summary>
    Public Overridable Sub Open() Implements INTERFACEs.IPORT.Open
      ' There is no IsOpen guard, so calling Open on a port that is already open still raises
      ' Opening and calls DoOpen again.
      Try
        OnPORTOpening(_vPORTEventArgs)
        DoOpen()
        ' Opened fires only when IsOpen reports True after DoOpen; unlike the other actions,
        ' exceptions from Open go back to the caller.
        If IsOpen = True Then OnPORTOpened(_vPORTEventArgs)
      Catch ex As Exception
        Throw ex
      End Try
    End Sub
    ''' <summary>
    ''' The override must make IsOpen report True, or the Opened event is skipped.
    ''' </summary>
    Protected MustOverride Sub DoOpen()
#End Region
    Private _vLine As String
#Region "Actions"
    ''' <summary>
    ''' To write a Line to PORT, for Protocol exchange
    ''' </summary>
    Public Overridable Sub WriteLine(ByVal vText As String) Implements INTERFACEs.IPORT.WriteLine
      Try
        DoWriteLine(vText)
        ' Set only after DoWriteLine returns, so Line holds the last text written successfully; a
        ' failed write leaves the earlier value in place.
        _vLine = vText
      Catch ex As Exception
        BaseClass.SetError(ex, True)
      End Try
    End Sub
    Protected MustOverride Sub DoWriteLine(ByVal vProtocol As String)
    ''' <summary>
    ''' To CleanUp PORT
    ''' </summary>
    Public Overridable Sub CleanUp() Implements INTERFACEs.IPORT.CleanUp
      Try
        ' Errors from the derived cleanup are recorded through SetError and are not passed to the
        ' caller.
        DoCleanUp()
      Catch ex As Exception
        BaseClass.SetError(ex, True)
      End Try
    End Sub
    Protected MustOverride Sub DoCleanUp()
#End Region

    Public MustOverride Sub SetClassDevice(ByVal value As Object) Implements IPORTFunction.SetClassDevice

    ''' <summary>
    ''' To Set ReadTimeOut
    ''' </summary>
    ''' <param name="value">Value to set</param>
    Public Overridable Sub SetReadTimeOut(ByVal value As Integer) Implements INTERFACEs.IPORT.SetReadTimeOut
      Try
        ' The value is stored as given, with no range check, so zero or negative timeouts are
        ' accepted.
        _vReadTimeOut = value
      Catch ex As Exception
        BaseClass.SetError(ex, True)
      End Try
    End Sub
    ''' <summary>
    ''' Get ReadTimeOut
    ''' </summary>
    Public Overridable ReadOnly Property ReadTimeOut() As Integer Implements INTERFACEs.IPORT.ReadTimeOut
      Get
        Return _vReadTimeOut
      End Get
    End Property
    Public Overridable Shadows ReadOnly Property IsDisposed As Boolean
      Get
        ' Shadows the inherited member and reports BaseClass's disposed state; Dispose relies on
        ' this to run only once.
        Return BaseClass.IsDisposed
      End Get
    End Property
#End Region

#Region " Shared Methods OperatorOverloading "
    ''' <summary>
    ''' Both Nothing gives True and exactly one Nothing gives False; otherwise the ClassName strings
    ''' are compared, so two separate instances whose ClassName is the same compare equal.
    ''' </summary>
    Public Shared Operator =(ByVal obj1 As IMPACPORTClass, ByVal obj2 As IMPACPORTClass) As Boolean
      If obj1 Is Nothing AndAlso Not obj2 Is Nothing Then
        Return False
      ElseIf Not obj1 Is Nothing AndAlso obj2 Is Nothing Then
        Return False
      ElseIf obj1 Is Nothing Then
        Return True
      Else
        Dim classname1 As String = obj1.BaseClass.ClassName
        Dim classname2 As String = obj2.BaseClass.ClassName

        Return (classname1 = classname2)
      End If
    End Operator
    ''' <summary>
    ''' This is the exact negation of =, with the same Nothing handling and the same ClassName
    ''' comparison.
    ''' </summary>
    Public Shared Operator <>(ByVal obj1 As IMPACPORTClass, ByVal obj2 As IMPACPORTClass) As Boolean
      If obj1 Is Nothing AndAlso Not obj2 Is Nothing Then
        Return True
      ElseIf Not obj1 Is Nothing AndAlso obj2 Is Nothing Then
        Return True
      ElseIf obj1 Is Nothing Then
        Return False
      Else
        Dim classname1 As String = obj1.BaseClass.ClassName
        Dim classname2 As String = obj2.BaseClass.ClassName

        Return Not (classname1 = classname2)
      End If
    End Operator
#End Region

#Region " CAST "
    Public Function ToCOM() As DALDATOR.Core.Obsolete.INTERFACEs.IPORTCOM Implements IPORT.ToCOM
      ' Succeeds only if the derived class implements IPORTCOM and throws InvalidCastException
      ' otherwise; Type can be checked first.
      Return CType(Me, DALDATOR.Core.Obsolete.INTERFACEs.IPORTCOM)
    End Function
    Public Function ToEthernet() As DALDATOR.Core.Obsolete.INTERFACEs.IPORTEthernet Implements IPORT.ToEthernet
      Return CType(Me, DALDATOR.Core.Obsolete.INTERFACEs.IPORTEthernet)
    End Function

#End Region

#Region " Non Code Accessible "
    <Browsable(False)> _
    Public Overridable ReadOnly Property PORTImpl() As DALDATOR.Core.Obsolete.INTERFACEs.IPORT Implements INTERFACEs.IPORT.PORTImpl
      Get
        ' Returns the object itself, so it acts as its own implementation.
        Return Me
      End Get
    End Property
    Public Overridable ReadOnly Property Line() As String Implements INTERFACEs.IPORT.Line
      Get
        Return _vLine
      End Get
    End Property
    Public ReadOnly Property Type() As Enums.PORTtype Implements DALDATOR.Core.Obsolete.INTERFACEs.IPORTProperty.Type
      Get
        ' IPORTCOM is tested first, so a class implementing both interfaces reports COM, and a
        ' class implementing neither also falls through to COM.
        If TypeOf Me Is IPORTCOM Then Return Enums.PORTtype.COM
        If TypeOf Me Is IPORTEthernet Then Return Enums.PORTtype.Ethernet
        Return Enums.PORTtype.COM
      End Get
    End Property
#End Region

    ''' <summary>
    ''' IsOpen is the state that Open, Close and Dispose use to decide which events to raise and
    ''' whether to close.
    ''' </summary>
    MustOverride ReadOnly Property ReadError() As System.IO.Ports.SerialError Implements INTERFACEs.IPORT.ReadError
    MustOverride ReadOnly Property BytesToRead() As Integer Implements INTERFACEs.IPORT.BytesToRead
    MustOverride ReadOnly Property IsOpen() As Boolean Implements INTERFACEs.IPORT.IsOpen
    MustOverride ReadOnly Property ClassDevice() As Object Implements INTERFACEs.IPORT.ClassDevice

    Private _vReadWaittime As Integer
    ''' <summary>
    ''' Plain storage with no validation; it starts at 0 unless it is set.
    ''' </summary>
    Public Overridable Property [ReadWaittime]() As Integer Implements INTERFACEs.IPORT.ReadWaittime
      Get
        Return _vReadWaittime
      End Get
      Set(ByVal value As Integer)
        _vReadWaittime = value
      End Set
    End Property

    Public Sub New()
      MyBase.New(True)
      ' Gives the read timeout a starting value of 1 instead of the Integer default of 0.
      SetReadTimeOut(1)
    End Sub

    ''' <summary>
    ''' One instance, created with this object as its source, is reused for every lifecycle event,
    ''' so handlers get the same object each time.
    ''' </summary>
    Private _vPORTEventArgs As New DALDATOR.Core.Obsolete.EventArgs.PORTEventArgs(Me)

    Public Overrides Sub Dispose()
      ' The order is: return if already disposed, close if open (raising Closing and Closed),
      ' raise Disposing, run the derived cleanup, raise Disposed, then call the base Dispose last.
      If IsDisposed = True Then Exit Sub
      If IsOpen = True Then Close()
      OnPORTDisposing(_vPORTEventArgs)
      DoDispose()
      OnPORTDisposed(_vPORTEventArgs)
      MyBase.Dispose()
    End Sub

    ''' <summary>
    ''' Called once per Dispose, because of the IsDisposed guard, and only after any open port has
    ''' been closed.
    ''' </summary>
    Public MustOverride Sub DoDispose()

    Public Overrides Function ToString() As String
      Return MyBase.ToString
    End Function
  End Class
End Namespace
