' Groups several TextBoxInput controls behind one read-only, disabled box that relays its members'
' accepting, value-changed, text-changed and key-down events as its own. Members join through
' AddTextBoxInput and leave through RemoveTextBoxInput or Dispose, and each of these paths
' detaches the four handlers. Enter or Escape in any member accepts or cancels every member, then
' refocuses through SetState_Focus. Most single-value members inherited from TextBoxInput are
' hidden and marked obsolete as errors; their getters throw or return fixed colours, and their
' setters do nothing.
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.EventArgs
Imports System.Windows.Forms
Imports DALDATOR.Framework.Core.Structures
Imports System.Drawing
Imports System.ComponentModel

Namespace Classes
Public Class TextBoxInputCollection
	Inherits TextBoxInput

#Region "-- Declarations --"

	''' <summary>
	''' The member boxes in insertion order. AddTextBoxInput keeps duplicates and Nothing out of it,
	''' but Friend access lets other code in the assembly add to it directly.
	''' </summary>
	Friend _List As New List(Of TextBoxInput)

#End Region

#Region "CTOR"
	Public Sub New()
		' The base property is set here because this class shadows ReadOnly with a setter that
		' throws.
		MyBase.ReadOnly = True
		Me.Enabled = False
	End Sub
#End Region

#Region "CORE"
	''' <summary>
	''' Repeat calls return early. Each child's handlers are detached before the list is cleared.
	''' </summary>
	Protected Overrides Sub Dispose(disposing As Boolean)
		If Me.IsDisposed Then Return

		' Lese die Referenzen frei
		For Each item As TextBoxInput In Me._List
			RemoveHandler item._EAccepting, AddressOf Me._TextBoxInput__EAccepting
			RemoveHandler item._EvalueChanged, AddressOf Me._TextBoxInput__EvalueChanged
			RemoveHandler item.TextChanged, AddressOf Me._TextBoxInput_TextChanged
			RemoveHandler item.KeyDown, AddressOf Me._TextBoxInput_KeyDown
		Next
		Me._List.Clear()

		MyBase.Dispose(disposing)
	End Sub
#End Region 'Core

#Region "COLLECTION"
	''' <summary>
	''' Gibt 0 bei einer '_List.Contains(item)' Fehlermeldung zurück
	''' </summary>

	Public Function AddTextBoxInput(item As TextBoxInput) As Integer

		' Nothing converts to 0 for an Integer result, so a duplicate and a null item both return
		' 0. A successful add returns the new count, which is at least 1.
		If Me._List.Contains(item) Then
			' Is bereits enthalten
			Return Nothing
		Else
			If item Is Nothing Then
				Return Nothing
			Else
				Me._List.Add(item)

				' Removing first keeps each handler attached only once, even if the item was
				' already subscribed; RemoveHandler on a handler that is not attached does
				' nothing.
				RemoveHandler item._EAccepting, AddressOf Me._TextBoxInput__EAccepting
				RemoveHandler item._EvalueChanged, AddressOf Me._TextBoxInput__EvalueChanged
				RemoveHandler item.TextChanged, AddressOf Me._TextBoxInput_TextChanged
				RemoveHandler item.KeyDown, AddressOf Me._TextBoxInput_KeyDown

				AddHandler item._EAccepting, AddressOf Me._TextBoxInput__EAccepting
				AddHandler item._EvalueChanged, AddressOf Me._TextBoxInput__EvalueChanged
				AddHandler item.TextChanged, AddressOf Me._TextBoxInput_TextChanged
				AddHandler item.KeyDown, AddressOf Me._TextBoxInput_KeyDown

				' This control's own TextChanged fires after each successful add.
				MyBase.OnTextChanged(System.EventArgs.Empty)

				Return Me._List.Count
			End If
		End If
	End Function

	''' <summary>
	''' Gibt 0 bei einer  '_List.Contains(item)' Fehlermeldung zurück
	''' </summary>

	Public Sub RemoveTextBoxInput(item As TextBoxInput)
		' List.Remove on an absent item or Nothing does nothing. For an absent non-null item, the
		' handlers are still detached and TextChanged still fires.
		Me._List.Remove(item)

		If item Is Nothing Then Return

		RemoveHandler item._EAccepting, AddressOf Me._TextBoxInput__EAccepting
		RemoveHandler item._EvalueChanged, AddressOf Me._TextBoxInput__EvalueChanged
		RemoveHandler item.TextChanged, AddressOf Me._TextBoxInput_TextChanged
		RemoveHandler item.KeyDown, AddressOf Me._TextBoxInput_KeyDown

		MyBase.OnTextChanged(System.EventArgs.Empty)
	End Sub

#End Region

#Region "PRIVATE"
	''' <summary>
	''' Reached from a member's Enter key as well as from callers; each member accepts in list order
	''' before focus is reset.
	''' </summary>
	Public Overrides Sub Accept()
		For Each item As TextBoxInput In Me._List
			item.Accept()
		Next

		Me.SetState_Focus()
	End Sub

	''' <summary>
	''' Mirrors Accept. Reached from a member's Escape key.
	''' </summary>
	Public Overrides Sub Cancel()
		For Each item As TextBoxInput In Me._List
			item.Cancel()
		Next

		Me.SetState_Focus()
	End Sub

#End Region 'Private

#Region "NOTHING"

#Region "set"
	''' <summary>
	''' Obsolete with error True only blocks compile-time use through this type. A call through a
	''' TextBoxInput reference still dispatches to these overrides, so their bodies, empty or not,
	''' do run.
	''' </summary>
	<Browsable(False)>
	<EditorBrowsable(EditorBrowsableState.Never)>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	<Obsolete("Accessing SetState_TextFormat_xxxxxxx is invalid", True)>
	Protected Overrides Sub SetState_TextFormat_xxxxxxx()
	End Sub
	<Browsable(False)>
	<EditorBrowsable(EditorBrowsableState.Never)>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	<Obsolete("Accessing Setvalue is invalid", True)>
	Public Overrides Sub Setvalue(ByVal value As Double)
		' Although marked obsolete, this body still replaces Text when reached through a base
		' reference.
		Me.Text = "Collection"
	End Sub

	<Browsable(False)>
	<EditorBrowsable(EditorBrowsableState.Never)>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	<Obsolete("Accessing SetInputType is invalid", True)>
	Public Overrides Sub SetInputType(value As TextBoxInputType)
	End Sub

	<Browsable(False)>
	<EditorBrowsable(EditorBrowsableState.Never)>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	<Obsolete("Accessing SetDblFormat is invalid", True)>
	Public Overrides Sub SetDblFormat(ByVal value As String)
	End Sub

	<Browsable(False)>
	<EditorBrowsable(EditorBrowsableState.Never)>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	<Obsolete("Accessing SetBackColorBad is invalid", True)>
	Public Overrides Sub SetBackColorBad(value As Color)
	End Sub
	<Browsable(False)>
	<EditorBrowsable(EditorBrowsableState.Never)>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	<Obsolete("Accessing SetBackColorGood is invalid", True)>
	Public Overrides Sub SetBackColorGood(value As Color)
	End Sub
	<Browsable(False)>
	<EditorBrowsable(EditorBrowsableState.Never)>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	<Obsolete("Accessing SetIntFormat is invalid", True)>
	Public Overrides Sub SetIntFormat(value As String)
	End Sub
	<Browsable(False)>
	<EditorBrowsable(EditorBrowsableState.Never)>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	<Obsolete("Accessing SetRange is invalid", True)>
	Public Overrides Sub SetRange(value As Range)
	End Sub
	<Browsable(False)>
	<EditorBrowsable(EditorBrowsableState.Never)>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	<Obsolete("Accessing SetState_BackColor is invalid", True)>
	Protected Overrides Sub SetState_BackColor()
	End Sub
	''' <summary>
	''' This is the one state setter left visible, because Accept and Cancel rely on it.
	''' </summary>
	Protected Friend Overrides Sub SetState_Focus()
		MyBase.SetState_Focus()
	End Sub
	<Browsable(False)>
	<EditorBrowsable(EditorBrowsableState.Never)>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	<Obsolete("Accessing SetState_ToolTip is invalid", True)>
	Protected Overrides Sub SetState_ToolTip()
	End Sub
	<Browsable(False)>
	<EditorBrowsable(EditorBrowsableState.Never)>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	<Obsolete("Accessing SetToolTipText is invalid", True)>
	Public Overrides Sub SetToolTipText(value As String)
	End Sub
	<Browsable(False)>
	<EditorBrowsable(EditorBrowsableState.Never)>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	<Obsolete("Accessing SetToolTipText is invalid", True)>
	Public Overrides Sub SetShowToolTip(value As Boolean)
	End Sub
#End Region 'Set

#Region "event"
	Private Sub _TextBoxInput_TextChanged(sender As Object, e As System.EventArgs)
		' The member's EventArgs are passed on unchanged through this control's own On methods.
		MyBase.OnTextChanged(e)
	End Sub
	Private Sub _TextBoxInput__EvalueChanged(sender As Object, e As TextBoxInputChangedEventArgs)
		MyBase.OnValueChanged(e)
	End Sub
	Private Sub _TextBoxInput__EAccepting(sender As Object, e As TextBoxInputAcceptingEventArgs)
		MyBase.OnAccepting(e)
	End Sub

	Private Sub _TextBoxInput_KeyDown(sender As Object, e As KeyEventArgs)
		' KeyData includes modifiers, so only a bare Enter or Escape matches; Shift+Enter, for
		' example, falls through.
		Select Case e.KeyData
			Case Keys.Enter
				' Handled is set before Accept or Cancel runs, marking the key as consumed for the
				' member that raised it.
				e.Handled = True
				Me.Accept()
			Case Keys.Escape
				e.Handled = True
				Me.Cancel()
		End Select
	End Sub
#End Region 'event

#Region "get"
	Public Overrides ReadOnly Property AcceptRequired As Boolean
		Get
			' VB runs field initializers after the base constructor, so _List can still be Nothing
			' if this overridable property is read during base construction. An empty list gives
			' False.
			If Me._List Is Nothing Then Return False
			For Each item As TextBoxInput In Me._List
				If item.AcceptRequired = True Then Return True
			Next
			Return False
		End Get
	End Property
	''' <summary>
	''' Unlike the other hidden getters, both colour getters return White instead of throwing.
	''' </summary>
	<Browsable(False)>
	<EditorBrowsable(EditorBrowsableState.Never)>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	<Obsolete("Accessing BackColorBad is invalid", True)>
	Public Overrides ReadOnly Property BackColorBad As Color
		Get
			Return Color.White
		End Get
	End Property
	<Browsable(False)>
	<EditorBrowsable(EditorBrowsableState.Never)>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	<Obsolete("Accessing BackColorGood is invalid", True)>
	Public Overrides ReadOnly Property BackColorGood As Color
		Get
			Return Color.White
		End Get
	End Property
	<Browsable(False)>
	<EditorBrowsable(EditorBrowsableState.Never)>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	<Obsolete("Accessing value is invalid", True)>
	Public Overrides ReadOnly Property value As Double
		Get
			' Reaching this getter at run time, for example through a TextBoxInput reference,
			' throws.
			Throw New Exception("Accessing value is invalid")
		End Get
	End Property
	<Browsable(False)>
	<EditorBrowsable(EditorBrowsableState.Never)>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	<Obsolete("Accessing ValueOutOfRange is invalid", True)>
	Public Overrides ReadOnly Property ValueOutOfRange As Boolean
		Get
			Throw New Exception("Accessing ValueOutOfRange is invalid")
		End Get
	End Property
	<Browsable(False)>
	<EditorBrowsable(EditorBrowsableState.Never)>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	<Obsolete("Accessing ReadOnly is invalid", True)>
	Public Shadows Property [ReadOnly] As Boolean
		Get
			Return MyBase.ReadOnly
		End Get
		Set(value As Boolean)
			Throw New Exception("Accessing ReadOnly is invalid")
		End Set
	End Property

	<Browsable(False)>
	<EditorBrowsable(EditorBrowsableState.Never)>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	<Obsolete("Accessing ShowToolTip is invalid", True)>
	Public Overrides ReadOnly Property ShowToolTip As Boolean
		Get
			Throw New Exception("Accessing ShowToolTip is invalid")
		End Get
	End Property
	<Browsable(False)>
	<EditorBrowsable(EditorBrowsableState.Never)>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	<Obsolete("Accessing Range is invalid", True)>
	Public Overrides ReadOnly Property Range As RangeF
		Get
			Throw New Exception("Accessing Range is invalid")
		End Get
	End Property
	<Browsable(False)>
	<EditorBrowsable(EditorBrowsableState.Never)>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	<Obsolete("Accessing IntFormat is invalid", True)>
	Public Overrides ReadOnly Property IntFormat As String
		Get
			Throw New Exception("Accessing IntFormat is invalid")
		End Get
	End Property
	<Browsable(False)>
	<EditorBrowsable(EditorBrowsableState.Never)>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	<Obsolete("Accessing DblFormat is invalid", True)>
	Public Overrides ReadOnly Property DblFormat As String
		Get
			Throw New Exception("Accessing DblFormat is invalid")
		End Get
	End Property
	<Browsable(False)>
	<EditorBrowsable(EditorBrowsableState.Never)>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	<Obsolete("Accessing InputFormat is invalid", True)>
	Public Overrides ReadOnly Property InputFormat As String
		Get
			Throw New Exception("Accessing InputFormat is invalid")
		End Get
	End Property
	<Browsable(False)>
	<EditorBrowsable(EditorBrowsableState.Never)>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	<Obsolete("Accessing ToolTipText is invalid", True)>
	Public Overrides ReadOnly Property ToolTipText As String
		Get
			Throw New Exception("Accessing ToolTipText is invalid")
		End Get
	End Property
	<Browsable(False)>
	<EditorBrowsable(EditorBrowsableState.Never)>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	<Obsolete("Accessing InputType is invalid", True)>
	Public Overrides ReadOnly Property InputType As TextBoxInputType
		Get
			Throw New Exception("Accessing InputType is invalid")
		End Get
	End Property
#End Region 'Get

#End Region 'Nothing

End Class
End Namespace
