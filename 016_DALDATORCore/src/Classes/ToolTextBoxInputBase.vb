' Abstract text box tool that keeps its range and number in step with another control, reached
' only through four overridable hooks. A timer created at construction calls SetState on each
' tick. SetState mirrors the enabled state, then pulls the range and the value from the control
' into the box. User edits go the other way: a changed value is pushed with Set_value_ToControl,
' and an accepted entry is handed to Accepting. _IgnoreAccept is raised around each pulled update
' so the box's own change and accept events are not sent back to the control.
Imports DALDATOR.Core.Classes


Namespace Classes
<System.Drawing.ToolboxBitmap(GetType(TextBoxInput))> _
Public MustInherit Class ToolTextBoxInputBase

    Inherits TextBoxInput

    Implements INTERFACEs.ITool

#Region "INTERFACE"

#Region "INTERFACE.PROPERTY"

    Public ReadOnly Property ShortCutKeys As Windows.Forms.Keys Implements INTERFACEs.IToolShortcutProperty.ShortCutKeys
        Get
            Return Me._ShortCutKeys
        End Get
    End Property

#End Region '"INTERFACE.PROPERTY"

#Region "INTERFACE.FUNCTIONEs"

    ''' <summary>
    ''' Called by the timer on every tick and once at the end of construction, and also the ITool
    ''' entry point for refreshing from the control.
    ''' </summary>
    Public Shadows Sub SetState() Implements INTERFACEs.IToolStateFunction.SetState

        If TypeOf Me Is INTERFACEs.IToolEnabledProperty Then

            With Me
                .Enabled = DirectCast(Me, INTERFACEs.IToolEnabledProperty).Enabled
            End With

        End If
        ' Range is pulled before value, so Setvalue runs against the range just taken from the
        ' control.
        Me.SetState_Range()
        Me.SetState_value()

    End Sub

#End Region '"INTERFACE.FUNCTIONS"

#End Region 'INTERFACE

#Region "PROPERTIEs"

#Region "PROPERTIES"

    Friend WithEvents _Timer As ToolTimer
    Friend _ShortCutKeys As Windows.Forms.Keys
    ''' <summary>
    ''' True only while a pulled range or value is being applied; both event handlers return early
    ''' during that time.
    ''' </summary>
    Friend _IgnoreAccept As Boolean

#End Region 'PROPERTIES

#End Region 'PROPERTIES

#Region "PROTECTED.MUST-OVERRIDE"


    ''' <summary>
    ''' Receives an accepted entry, but is not called while _IgnoreAccept is set.
    ''' </summary>
    Protected MustOverride Sub Accepting(ByVal sender As Object, ByVal e As EventArgs.TextBoxInputAcceptingEventArgs)
    ''' <summary>
    ''' Pushes the box's changed value to the control; an exception thrown here is reported, not
    ''' raised.
    ''' </summary>
    Protected MustOverride Sub Set_value_ToControl(ByVal value As Double)
    Protected MustOverride Function Get_Range_FromControl() As Core.Structures.RangeF
    Protected MustOverride Function Get_value_FromControl() As Double

#End Region 'PROTECTED.MUST-OVERRIDE

#Region "CONSTRUCTOR"
    ''' <summary>
    ''' Creates an Instance
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        MyBase.New()
        Me.CreateInstance(100)
    End Sub

    Public Sub New(ByVal vInterval As Integer)
        MyBase.New()
        Me.CreateInstance(vInterval)
    End Sub

    ''' <summary>
    ''' Shared by both constructors; it ends with SetState so the box shows the control's state
    ''' before the first tick.
    ''' </summary>
    Friend Sub CreateInstance(ByVal vInterval As Integer)
        Me._Timer = New ToolTimer(Me)
        Me._Timer.Interval = vInterval
        Me._Timer.Enabled = True
        Me.Name = Me.GetType.Name

        Me.TextAlign = Windows.Forms.HorizontalAlignment.Center
        Me.SetInputType(Enums.TextBoxInputType.Int)
        Me.SetBackColorGood(Color.White)

        Me.SetShortCutKeys(Windows.Forms.Keys.None)
        ' Runs OnLanguageChanged once so an override can set up its text; Language is still
        ' Nothing at this point.
        Me.PerformLanguageChanged()
        Me.SetState()

    End Sub
#End Region 'CONSTRUCTOR

#Region "HANDLEs"

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)

        ' A second Dispose call returns here without touching the already disposed timer.
        If Me.IsDisposed Then Return

        ' The timer is stopped before the base dispose so no later tick calls SetState on a
        ' disposing control.
        Me._Timer.Enabled = False
        Me._Timer.Dispose()

        MyBase.Dispose(disposing)

    End Sub
    Private Sub _Timer_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles _Timer.Disposed

    End Sub
    ''' <summary>
    ''' Poll failures are routed to HandleException so they do not escape the timer event.
    ''' </summary>
    Private Sub _Timer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles _Timer.Tick
        Try
            Me.SetState()
        Catch ex As Exception
            Basics.HandleException(Me, ex)
        End Try

    End Sub
    Private Sub ToolThermoStreamReaderButtonSeek__EAccepting(ByVal sender As Object, ByVal e As EventArgs.TextBoxInputAcceptingEventArgs) Handles MyBase._EAccepting
        If Me._IgnoreAccept Then Return
        Me.Accepting(Me, e)
    End Sub

    Private Sub ToolThermoStreamReaderButtonSeek__EvalueChanged(ByVal sender As Object, ByVal e As EventArgs.TextBoxInputChangedEventArgs) Handles MyBase._EvalueChanged

        If Me._IgnoreAccept Then Return
        Try
            Me.Set_value_ToControl(e.value)
        Catch ex As Exception
            Basics.HandleException(Me, New Classes.ExConsoleException(ex))
        End Try

    End Sub

#End Region 'HANDLEs

#Region "FUNCTIONEs"

    Public Overrides Sub SetToolTipText(ByVal value As String) Implements INTERFACEs.ITool.SetToolTipText
        MyBase.SetToolTipText(value)
    End Sub
    Public Sub SetShortCutKeys(ByVal value As Windows.Forms.Keys) Implements INTERFACEs.ITool.SetShortCutKeys
        Me._ShortCutKeys = value

    End Sub

    ''' <summary>
    ''' Protected so the range item subclass can refresh a partner box after accepting; a failing
    ''' read is reported and leaves the range as it was.
    ''' </summary>
    Protected Sub SetState_Range()
        Dim vRange As Core.Structures.RangeF
        Try
            vRange = Me.Get_Range_FromControl()
        Catch ex As Exception
            Basics.HandleException(Me, New Classes.ExConsoleException(ex))
            Return
        End Try

        ' A default RangeF is taken as no range and is not applied, and an unchanged range is
        ' skipped as well.
        If vRange = Nothing Then Return
        If vRange = Me.Range Then Return
        Me._IgnoreAccept = True
        Me.SetRange(vRange)
        Me._IgnoreAccept = False

    End Sub
    Protected Overridable Sub SetState_value()

        ' While an edit is waiting to be accepted, polling leaves the box alone so the typed text
        ' is not overwritten.
        If Me.AcceptRequired Then Return
        Dim vvalue As Double
        Try
            vvalue = Me.Get_value_FromControl
        Catch ex As Exception
            Basics.HandleException(Me, New Classes.ExConsoleException(ex))
            Return
        End Try
        If vvalue = Me.value Then Return
        Me._IgnoreAccept = True
        Me.Setvalue(vvalue)
        Me._IgnoreAccept = False

    End Sub

#End Region 'FUNCTIONEs

#Region "INTERFACEs"

#Region "INTERFACEs.PROPERTIEs"

#Region "INTERFACEs.IToolTipTextProperty"

    Public Overrides ReadOnly Property ToolTipText As String Implements Core.INTERFACEs.IToolTipTextProperty.ToolTipText
        Get
            Return MyBase.ToolTipText
        End Get
    End Property
#End Region 'INTERFACEs.IToolTipTextProperty

#End Region 'INTERFACEs.PROPERTIEs

#Region "INTERFACEs.LanguageproPERTY"

    Private _Language As Core.INTERFACEs.ILanguage
    Protected Overridable Sub OnLanguageChanged(ByVal e As Core.EventArgs.LanguageChangedEventArgs)
        RaiseEvent _LanguageChanged(Me, e)

    End Sub
    Public Sub PerformLanguageChanged() Implements Core.INTERFACEs.ILanguageProperty.PerformLanguageChanged
        Me.OnLanguageChanged(New Core.EventArgs.LanguageChangedEventArgs(Me.Language))
    End Sub

    ''' <summary>
    ''' Assigning the same instance again raises nothing; a new instance is stored before the event
    ''' announces it.
    ''' </summary>
    Public Sub SetLanguage(ByVal value As Core.INTERFACEs.ILanguage) Implements Core.INTERFACEs.ILanguageProperty.SetLanguage
        If Me._Language Is value Then Return
        Me._Language = value
        OnLanguageChanged(New Core.EventArgs.LanguageChangedEventArgs(value))
    End Sub

    Public ReadOnly Property Language As Core.INTERFACEs.ILanguage Implements Core.INTERFACEs.ILanguageProperty.Language
        Get
            Return Me._Language
        End Get
    End Property

#Region "INTERFACEs.LanguageproPERTY.OTHERs"


    ''' <summary>
    ''' Has to Invoke the BaseClass.WinEx.ToolTip For The Current Culture. This displays automatically the callibrated text 'e.Tip'
    ''' </summary>
    ''' <remarks></remarks>
    Public Event _LanguageChanged As Core.INTERFACEs.ILanguageProperty._LanguageChangedEventHandler Implements Core.INTERFACEs.ILanguageProperty._LanguageChanged

#End Region 'INTERFACEs.LanguageproPERTY.OTHERs

#End Region 'INTERFACEs.LanguageproPERTY

#End Region 'INTERFACES

End Class 'ToolTextBoxInputBase


End Namespace 'DALDATOR.Core.Classes
