' Base for buttons bound to one TextBoxInput. A click runs the subclass's FunctionToDo, and errors
' are handed to the box. Enabled and Visible are computed from ButtonMode and the box's
' AcceptRequired rather than stored. SetState copies those computed values and the text into the
' underlying control, so the button only reflects the box after SetState runs.
Option Strict On
Option Explicit On

Imports System.ComponentModel

Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.INTERFACEs

Namespace Classes
<System.Diagnostics.DebuggerNonUserCode()> _
<System.Diagnostics.DebuggerDisplay("{ToString}")> _
<System.ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))> _
<System.Drawing.ToolboxBitmap(GetType(System.Windows.Forms.Button))> _
Public MustInherit Class TextBoxInputButton
    Inherits ToolButtonBase
    Implements IToolEnabledProperty
    Implements IToolVisibleProperty

    ''' <summary>
    ''' Set through SetTextBoxInput. Subclasses override that method to also register themselves on
    ''' the box.
    ''' </summary>
    Friend WithEvents _TextBoxInput As TextBoxInput
    Private _ButtonMode As TextBoxInputButtonMode
    Private _Text As String

    Protected MustOverride Sub FunctionToDo()

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If IsDisposed Then Exit Sub
        ' Dropping the link means a late click or state refresh sees no box.
        _TextBoxInput = Nothing
        MyBase.Dispose(disposing)
    End Sub

    Protected Overrides Sub Clicked(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            FunctionToDo()
        Catch ex As Exception When _TextBoxInput IsNot Nothing
            ' Click errors are handed to the linked box, which restores its accepted value and
            ' reports them. With no box linked they go on to the base click handler.
            _TextBoxInput.HandleException(Me, ex)
        End Try
    End Sub

    Protected Overrides Sub SetState()
        ' The right-hand sides read the shadowing properties below, pushing computed values into
        ' the real control.
        MyBase.Enabled = Enabled
        MyBase.Visible = Visible
        MyBase.Text = Text
    End Sub

    Public Sub New()
        ' By default the button is enabled only while the box has input awaiting acceptance.
        SetButtonMode(TextBoxInputButtonMode.EnableByDifferentInput)
    End Sub

    Public Overridable Sub SetTextBoxInput(ByVal value As TextBoxInput)
        _TextBoxInput = value
    End Sub


    Public Overridable Sub SetButtonMode(ByVal value As Enums.TextBoxInputButtonMode)
        _ButtonMode = value
    End Sub


    Public Overridable ReadOnly Property ButtonMode() As Enums.TextBoxInputButtonMode
        Get
            Return _ButtonMode
        End Get
    End Property

    Public ReadOnly Property TextBoxInput() As TextBoxInput
        Get
            Return _TextBoxInput
        End Get
    End Property


    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Overridable Shadows ReadOnly Property Enabled() As Boolean Implements IToolEnabledProperty.Enabled
        Get

            ' An unlinked button is always disabled. In EnableByDifferentInput it follows
            ' AcceptRequired, and every other mode returns True.
            If _TextBoxInput Is Nothing Then Return False

            Select Case ButtonMode
                Case TextBoxInputButtonMode.EnableByDifferentInput : Return _TextBoxInput.AcceptRequired
                Case TextBoxInputButtonMode.ShowByDifferentInput : Return True
                Case TextBoxInputButtonMode.ShowAlways : Return True
                Case TextBoxInputButtonMode.Programmable : Return True
            End Select
            Return True
        End Get
    End Property


    Public Overridable Shadows ReadOnly Property Visible() As Boolean Implements IToolVisibleProperty.Visible
        Get
            ' An unlinked button stays visible. Only ShowByDifferentInput hides it while the
            ' committed and pending values match.
            If _TextBoxInput Is Nothing Then Return True

            Select Case ButtonMode
                Case TextBoxInputButtonMode.EnableByDifferentInput : Return True
                Case TextBoxInputButtonMode.ShowByDifferentInput : Return _TextBoxInput.AcceptRequired
                Case TextBoxInputButtonMode.ShowAlways : Return True
                Case TextBoxInputButtonMode.Programmable : Return True
            End Select
            Return True
        End Get
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Overrides Property Text() As String
        Get
            ' Caches the base text on first read. An unlinked button shows a trailing asterisk,
            ' for example "Ok*".
            If _Text Is Nothing Then _Text = MyBase.Text
            If _TextBoxInput Is Nothing Then Return String.Format("{0}*", _Text)
            Return _Text
        End Get
        Set(ByVal value As String)
            _Text = value
            MyBase.Text = value
        End Set
    End Property

End Class
End Namespace
