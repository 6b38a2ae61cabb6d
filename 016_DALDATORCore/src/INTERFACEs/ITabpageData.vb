' Declares a tab page's text, tooltip, image, close button, start and end text colors and hosted
' Control. It also has a read-only Parent and a text change event.
Imports DALDATOR.Core.Classes

Namespace INTERFACEs
Public Interface ITabpageData


    Event _TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    Property Text() As String
    Property ToolTipText() As String
    Property Image() As Bitmap
    Property CloseBtnVisible() As Boolean

    Property TextStartColor() As Color
    Property TextEndColor() As Color

    Property Control() As Control
    ReadOnly Property Parent() As ITabControl

End Interface
End Namespace
