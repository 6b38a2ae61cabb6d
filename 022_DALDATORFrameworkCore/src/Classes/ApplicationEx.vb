' Keeps a process-wide registry of IBaseClass objects and turns Windows Forms application events
' into shared status flags. The shared constructor runs before any shared member is first used. It
' creates the registry and attaches the ApplicationExit, ThreadException and ThreadExit handlers,
' plus the Idle handler when Debug.DebugIdle is set. ClassApp adds and removes entries through
' AddNewBaseClass and RemoveDisposedBaseClass. Restart, Exit and ExitThread each close the given
' form before calling the matching Application method. Element_OnEVENT clears IsIdle and IsError,
' and the Idle and ThreadException handlers set them again.
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.Structs

Namespace Classes

    <System.ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))> _
<System.Diagnostics.DebuggerDisplay("{ToString}")> _
    Public NotInheritable Class ApplicationEx

#Region "Property Fields"

        ''' <summary>
        ''' Shared by every caller in the process; BaseClassCollection returns this same list
        ''' instance, so changes made through it bypass the duplicate check in AddNewBaseClass.
        ''' </summary>
        Private Shared _vBaseClassCollection As List(Of IBaseClass)

#End Region

#Region "Constructors"

        ''' <summary>
        ''' Enumerate methods for enable debugging and register events
        ''' </summary>
        ''' <remarks></remarks>
        Shared Sub New()
            _vBaseClassCollection = New List(Of IBaseClass)()

            AddHandler Windows.Forms.Application.ApplicationExit, AddressOf ApplicationEx_OnApplicationExit

            ' Attaches the Idle handler only when Debug.DebugIdle is already True;
            ' SetOnIdleEnabled can switch it later.
            SetOnIdleEnabled(Debug.DebugIdle)

            AddHandler Windows.Forms.Application.ThreadException, AddressOf ApplicationEx_OnThreadException
            AddHandler Windows.Forms.Application.ThreadExit, AddressOf ApplicationEx_OnThreadExit
        End Sub

#End Region

#Region "Internal Subroutines"

        ''' <summary>
        ''' Override: Handles the event when a new BaseClass has been created.
        ''' </summary>
        ''' <param name="vBaseClass">The BaseClass.</param>
        ''' <remarks></remarks>
        Friend Shared Sub AddNewBaseClass(vBaseClass As IBaseClass)
            ' Duplicates are ignored, so registering the same object twice leaves one entry, and
            ' one later removal clears it.
            If _vBaseClassCollection.Contains(vBaseClass) Then Exit Sub
            _vBaseClassCollection.Add(vBaseClass)
        End Sub

        ''' <summary>
        ''' Override: Handles the event when a BaseClass has been disposed.
        ''' </summary>
        ''' <param name="vBaseClass">The BaseClass.</param>
        ''' <remarks></remarks>
        Friend Shared Sub RemoveDisposedBaseClass(vBaseClass As IBaseClass)
            If Basics.IsNullOrEmpty(vBaseClass) Then Exit Sub
            If _vBaseClassCollection.Contains(vBaseClass) Then _vBaseClassCollection.Remove(vBaseClass)
        End Sub

#End Region

#Region "Method Restart"

        Public Shared Sub Restart(vTopLevelControl As Windows.Forms.Control)
            DoApplicationFunction(vTopLevelControl, "Restart")
        End Sub

#End Region

#Region "Method Exit()"

        Public Shared Sub [Exit](vTopLevelControl As Windows.Forms.Control)
            DoApplicationFunction(vTopLevelControl, "Exit")
        End Sub

#End Region

#Region "Method ExitThread()"

        Public Shared Sub ExitThread(vTopLevelControl As Windows.Forms.Control)
            DoApplicationFunction(vTopLevelControl, "ExitThread")
        End Sub

#End Region

#Region "Private Subroutines"

        Private Shared Sub DoApplicationFunction(vTopLevelControl As Windows.Forms.Control, vFunction As String)
            ' TypeOf on Nothing is False, so Nothing also throws; for example, Restart with a
            ' UserControl throws with the message "To Restart is form required".
            If Not TypeOf vTopLevelControl Is Windows.Forms.Form Then Throw New Exception("To %x1 is form required".Replace("%x1", vFunction))
            Dim vBaseClass As IBaseClass = Basics.GetBaseClass(vTopLevelControl)
            ' When the control has a base class, the form is closed first, and if that base class
            ' is still not disposed afterwards the application call is skipped; with no base class
            ' the application call runs directly.
            If Not vBaseClass Is Nothing Then
                CType(vTopLevelControl, Windows.Forms.Form).Close()
                If Not vBaseClass.IsDisposed Then Exit Sub
            End If

            ' Any other name falls through with no action; only the three public methods call
            ' this, each with a matching name.
            Select Case vFunction
                Case "Restart"
                    Windows.Forms.Application.Restart()
                Case "Exit"
                    Windows.Forms.Application.Exit()
                Case "ExitThread"
                    Windows.Forms.Application.ExitThread()
            End Select
        End Sub

#End Region

#Region "ReadOnly Properties"

        Public Shared ReadOnly Property IsIdle() As Boolean
            Get
                Return _vIsIdle
            End Get
        End Property

        Private Shared _vIsIdle As Boolean


        Public Shared ReadOnly Property IsError() As Boolean
            Get
                Return _vIsError
            End Get
        End Property

        Private Shared _vIsError As Boolean


        Public Shared ReadOnly Property BaseClassCollection() As List(Of IBaseClass)
            Get
                Return _vBaseClassCollection
            End Get
        End Property


        Public Shared ReadOnly Property IsLive() As Boolean
            Get
                Return _vIsLive
            End Get
        End Property

        ''' <summary>
        ''' Starts True and turns False only in the ApplicationExit handler.
        ''' </summary>
        Private Shared _vIsLive As Boolean = True


        Public Shared ReadOnly Property IsThreadExit() As Boolean
            Get
                Return _vIsThreadExit
            End Get
        End Property

        Private Shared _vIsThreadExit As Boolean


        Public Shared ReadOnly Property OpenForms() As Windows.Forms.FormCollection
            Get
                Return Windows.Forms.Application.OpenForms
            End Get
        End Property

#End Region

#Region "Event Handlers"

        ''' <summary>
        ''' Override: Handles the event when any element has been added or when any changed occur.
        ''' </summary>
        ''' <param name="sender">The event sender.</param>
        ''' <param name="e">The event args.</param>
        ''' <remarks></remarks>
        Friend Shared Sub Element_OnEVENT(sender As Object, ByVal e As Object)
            ' Both flags stay False until the next Idle or ThreadException event sets them again.
            _vIsIdle = False
            _vIsError = False
        End Sub

        Friend Shared Sub ApplicationEx_OnApplicationExit(sender As Object, e As EventArgs)
            _vIsLive = False
            Debug.WriteLine(sender, Reflection.MethodBase.GetCurrentMethod.Name)
        End Sub


        Friend Shared Sub SetOnIdleEnabled(value As Boolean)
            Debug.DebugIdle = value
            ' Removing first keeps repeated calls with True from attaching the handler twice, and
            ' a call with False leaves it detached.
            RemoveHandler Windows.Forms.Application.Idle, AddressOf ApplicationEx_OnIdle
            If value Then AddHandler Windows.Forms.Application.Idle, AddressOf ApplicationEx_OnIdle
        End Sub

        ''' <summary>
        ''' Earliest time the Idle handler may write its next debug line; its default Date value
        ''' lets the first idle event log.
        ''' </summary>
        Private Shared am As Date

        Friend Shared Sub ApplicationEx_OnIdle(sender As Object, e As EventArgs)
            _vIsIdle = True
            ' Throttles logging to once per second: an idle event at 10:00:00.2 logs and moves the
            ' limit to 10:00:01.2, so idle events before then only set IsIdle.
            If Now >= am Then
                am = Now.AddMilliseconds(1000)
                Debug.WriteLine(sender, Reflection.MethodBase.GetCurrentMethod.Name & " @ " & Now.ToLongTimeString)
            End If
        End Sub

        Friend Shared Sub ApplicationEx_OnThreadException(sender As Object, e As Threading.ThreadExceptionEventArgs)
            _vIsError = True
            Debug.WriteLine(sender, Reflection.MethodBase.GetCurrentMethod.Name)
            ' Using disposes the dialog; Abort exits the application, and any other choice returns
            ' so the message loop continues.
            Using vDialog As New Windows.Forms.ThreadExceptionDialog(e.Exception)
                If vDialog.ShowDialog() = Windows.Forms.DialogResult.Abort Then Windows.Forms.Application.Exit()
            End Using
        End Sub

        Friend Shared Sub ApplicationEx_OnThreadExit(sender As Object, e As EventArgs)
            _vIsThreadExit = True
            Debug.WriteLine(sender, Reflection.MethodBase.GetCurrentMethod.Name)
        End Sub

#End Region

#Region "Override ToString()"

        Public Overrides Function ToString() As String
            Return MyBase.ToString()
        End Function

#End Region

    End Class

End Namespace
