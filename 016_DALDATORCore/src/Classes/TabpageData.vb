' Holds the display data of one tab page: caption, tooltip, close-button flag, icon and a pair of
' text colours. Every value-taking constructor funnels into createInstance, which assigns the
' backing fields declared in the properties part.
Imports System.Drawing

Namespace Classes
	<System.Diagnostics.DebuggerDisplay("{ToString}")> _
	Partial Public Class TabpageData

		Public Sub New()
		End Sub

		''' <summary>
		''' Copies the six display values from another tab page; its Control and Parent are not
		''' copied.
		''' </summary>
		Public Sub New(ByVal tabPage As INTERFACEs.ITabpageData)
			MyClass.New(tabPage.Text, tabPage.ToolTipText, tabPage.CloseBtnVisible, tabPage.Image, tabPage.TextStartColor, tabPage.TextEndColor)
		End Sub

		Public Sub New(ByVal text As String, ByVal tooltipText As String, ByVal closeBtnVisible As Boolean, ByVal image As Bitmap, ByVal textStartColor As Color, ByVal textEndColor As Color)
			createInstance(text, tooltipText, closeBtnVisible, image, textStartColor, textEndColor)
		End Sub

		''' <summary>
		''' Called from a constructor, so an override runs before a derived class's own field
		''' initializers and constructor body.
		''' </summary>
		Protected Overridable Sub createInstance(ByVal text As String, ByVal tooltipText As String, ByVal closeBtnVisible As Boolean, ByVal image As Bitmap, ByVal textStartColor As Color, ByVal textEndColor As Color)
			_closeBtnVisible = closeBtnVisible
			_image = image
			_text = text
			_toolTipText = tooltipText
			_textStartColor = textStartColor
			_textEndColor = textEndColor
		End Sub

	End Class
End Namespace
