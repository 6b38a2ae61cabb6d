' Tab page display data: text with a change event, tooltip, image, close-button visibility, start
' and end text colors, hosted control and a read-only parent ITabControl.
Imports System.Windows.Forms
Imports DALDATOR.Framework.Core.Classes

Namespace INTERFACEs
  Public Interface ITabpageData

    'TappageProperties
    Event _TextChanged(sender As Object, e As System.EventArgs)
    Property Text As String
    Property ToolTipText As String
    Property Image As Bitmap
    Property CloseBtnVisible As Boolean
    Property TextStartColor As Color
    Property TextEndColor As Color
    Property Control As Control
    ReadOnly Property Parent As ITabControl

  End Interface

End Namespace
