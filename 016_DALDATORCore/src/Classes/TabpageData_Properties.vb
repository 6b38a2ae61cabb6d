' Declares the backing fields of TabpageData and exposes them as overridable interface properties.
' Only Text announces changes, through _TextChanged; the colour, tooltip, image, close-button and
' control setters assign silently, and Parent has no setter here.
Imports System.Drawing

Namespace Classes
	Partial Public Class TabpageData
		Implements INTERFACEs.ITabpageData

		Public Event _TextChanged As INTERFACEs.ITabpageData._TextChangedEventHandler Implements INTERFACEs.ITabpageData._TextChanged

		Private _text As String
		Private _textStartColor As Color
		Private _textEndColor As Color
		Private _closeBtnVisible As Boolean
		Private _toolTipText As String
		Private _image As Bitmap
		Private _control As System.Windows.Forms.Control
		''' <summary>
		''' Exposed read-only through Parent and cleared by Dispose.
		''' </summary>
		Private _parent As INTERFACEs.ITabControl

		Public Overridable Property Text() As String Implements INTERFACEs.ITabpageData.Text
			Get
				Return _text
			End Get
			Set(ByVal value As String)
				' VB string equality treats Nothing and an empty string as equal, so switching
				' between them raises no event; an equal value returns early without notifying.
				If _text = value Then Exit Property
				_text = value
				' Raised after the field is updated, so handlers that read Text see the new value.
				RaiseEvent _TextChanged(Me, System.EventArgs.Empty)
			End Set
		End Property

		Public Overridable Property TextStartColor() As Color Implements INTERFACEs.ITabpageData.TextStartColor
			Get
				Return _textStartColor
			End Get
			Set(ByVal value As Color)
				_textStartColor = value
			End Set
		End Property

		Public Overridable Property TextEndColor() As Color Implements INTERFACEs.ITabpageData.TextEndColor
			Get
				Return _textEndColor
			End Get
			Set(ByVal value As Color)
				_textEndColor = value
			End Set
		End Property

		Public Overridable Property CloseBtnVisible() As Boolean Implements INTERFACEs.ITabpageData.CloseBtnVisible
			Get
				Return _closeBtnVisible
			End Get
			Set(ByVal value As Boolean)
				_closeBtnVisible = value
			End Set
		End Property

		Public Overridable Property ToolTipText() As String Implements INTERFACEs.ITabpageData.ToolTipText
			Get
				Return _toolTipText
			End Get
			Set(ByVal value As String)
				_toolTipText = value
			End Set
		End Property

		Public Overridable Property Image() As Bitmap Implements INTERFACEs.ITabpageData.Image
			Get
				Return _image
			End Get
			Set(ByVal value As Bitmap)
				_image = value
			End Set
		End Property

		''' <summary>
		''' Holds only a reference to the hosted control; it is not part of the constructor data and
		''' is not copied by the copy constructor.
		''' </summary>
		Public Overridable Property Control() As System.Windows.Forms.Control Implements INTERFACEs.ITabpageData.Control
			Get
				Return _control
			End Get
			Set(ByVal value As System.Windows.Forms.Control)
				_control = value
			End Set
		End Property

		Public Overridable ReadOnly Property Parent() As INTERFACEs.ITabControl Implements INTERFACEs.ITabpageData.Parent
			Get
				Return _parent
			End Get
		End Property

	End Class
End Namespace
