' Wraps a TextBoxNum so its settings can be shown and edited as one expandable object, which the
' ExpandableObjectConverter lets property grids and designers open into child rows. Each property
' reads straight from the wrapped box and writes back through it. The only state is the reference
' in _TextBoxNum, so changes made on the box itself appear here at once. The Category attributes
' sort members into ReadWrite and ReadOnly groups.
Imports System.ComponentModel.TypeConverter
Imports Microsoft.Win32
Imports System.ComponentModel
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.Structures
Namespace Classes
''' <summary>
''' The debugger steps over these members. The class does not override ToString, so the debugger
''' display shows the type name.
''' </summary>
<System.Diagnostics.DebuggerNonUserCodeAttribute()> _
<DebuggerDisplay("{ToString}"), TypeConverter(GetType(ExpandableObjectConverter))> _
Public Class TextBoxNumProperties
	''' <summary>
	''' Nothing is not rejected here. It surfaces on the first property access, since every member
	''' dereferences _TextBoxNum.
	''' </summary>
	Public Sub New(ByVal vTextBoxNum As TextBoxNum)
		Me._TextBoxNum = vTextBoxNum
	End Sub

	''' <summary>
	''' Friend, so other code in the assembly can point this wrapper at another box, and every
	''' property then follows the new target.
	''' </summary>
	Friend _TextBoxNum As TextBoxNum

	''' <summary>
	''' Setters go through the box's Set methods rather than assigning properties. MaxLength is the
	''' only one assigned directly.
	''' </summary>
	<Category("ReadWrite")> _
	Property BackColorBad As Color
		Get
			Return Me._TextBoxNum.BackColorBad
		End Get
		Set(ByVal value As Color)
			Me._TextBoxNum.SetBackColorBad(value)
		End Set
	End Property

	<Category("ReadWrite")> _
	Property BackColorGood As Color
		Get
			Return Me._TextBoxNum.BackColorGood
		End Get
		Set(ByVal value As Color)
			Me._TextBoxNum.SetBackColorGood(value)
		End Set
	End Property

	<Category("ReadWrite")> _
	Property MaxLength As Integer
		Get
			Return Me._TextBoxNum.MaxLength
		End Get
		Set(ByVal value As Integer)
			Me._TextBoxNum.MaxLength = value
		End Set
	End Property
	<Category("ReadWrite")> _
	Property DblFormat As String
		Get
			Return Me._TextBoxNum.DblFormat
		End Get
		Set(ByVal value As String)
			Me._TextBoxNum.SetDblFormat(value)
		End Set
	End Property

	''' <summary>
	''' This property and InputFormatFactor have no setter, so through this wrapper they can only be
	''' read.
	''' </summary>
	<Category("ReadOnly")> _
	Public ReadOnly Property InputFormat As String
		Get
			Return Me._TextBoxNum.InputFormat
		End Get
	End Property
	<Category("ReadOnly")> _
	Public ReadOnly Property InputFormatFactor As Integer
		Get
			Return Me._TextBoxNum.InputFormatFactor
		End Get
	End Property
	<Category("ReadWrite")> _
	Public Property InputType As TextBoxInputType
		Get
			Return Me._TextBoxNum.InputType
		End Get
		Set(ByVal value As TextBoxInputType)
			Me._TextBoxNum.SetInputType(value)
		End Set
	End Property

	<Category("ReadWrite")> _
	Public Property IntFormat As String
		Get
			Return Me._TextBoxNum.IntFormat
		End Get
		Set(ByVal value As String)
			Me._TextBoxNum.SetIntFormat(value)
		End Set
	End Property

	<Category("ReadOnly")> _
	Public ReadOnly Property LigalCharsArray As Char()
		Get
			Return Me._TextBoxNum.LigalCharsArray
		End Get
	End Property

	<Category("ReadWrite")> _
	Public Property Range As RangeF
		Get
			Return Me._TextBoxNum.Range
		End Get
		Set(ByVal value As RangeF)
			Me._TextBoxNum.SetRange(value)
		End Set
	End Property


	<Category("ReadWrite")> _
	Public Property ShowToolTip As Boolean
		Get
			Return Me._TextBoxNum.ShowToolTip
		End Get
		Set(value As Boolean)
			Me._TextBoxNum.SetShowToolTip(value)
		End Set
	End Property

	''' <summary>
	''' Text is exposed read-only; the number is changed through value, which calls Setvalue.
	''' </summary>
	<Category("ReadOnly")> _
	Public ReadOnly Property Text As String
		Get
			Return Me._TextBoxNum.Text
		End Get
	End Property

	<Category("ReadWrite")> _
	Public Property ToolTipText As String
		Get
			Return Me._TextBoxNum.ToolTipText
		End Get
		Set(value As String)
			Me._TextBoxNum.SetToolTipText(value)
		End Set
	End Property

	''' <summary>
	''' Because VB ignores case, the setter's parameter named value hides this property. The call
	''' below therefore passes the incoming Double, not the property.
	''' </summary>
	<Category("ReadWrite")> _
	Public Property value As Double
		Get
			Return Me._TextBoxNum.value
		End Get
		Set(ByVal value As Double)
			Me._TextBoxNum.Setvalue(value)
		End Set
	End Property
End Class
End Namespace
