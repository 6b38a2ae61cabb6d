' Menu toggle for the stepped mode of the X range. It reuses the counted item's offered and
' enabled rules, which keep this subclass enabled even while online data exists. It replaces only
' the icon, text, shortcut, checked state and action. The check mirrors the control's stepped
' flag, and running the item flips that flag and repaints.
Imports DALDATOR.Framework.Core.INTERFACEs

Namespace DALDATOR.Framework.Core.Classes

    Public Class ToolMenuItemCarSystemRangeXstepped
        Inherits ToolMenuItemCarSystemRangeXcounted

        Public Sub New()
            MyBase.New
        End Sub
        Public Sub New(ByVal explorer As IPointStreamViewerExplorer)
            MyBase.New(explorer)
        End Sub
        Public Sub New(ByVal viewer As IPointStreamViewerOffline)
            MyBase.New(viewer)
        End Sub
		
#Region " Declarations "

#Region " Properties "

        Public Overrides ReadOnly Property ItemImage() As System.Drawing.Bitmap
            Get
                Return My.Resources.Stepped_16
            End Get
        End Property
        Public Overrides ReadOnly Property ItemShortCutKeys() As System.Windows.Forms.Keys
            Get
                Return Keys.Control Or Keys.Shift Or Keys.M
            End Get
        End Property
        Public Overrides ReadOnly Property ItemText() As String
            Get
                Return "Stepped"
            End Get
        End Property
        Public Overrides ReadOnly Property ItemTranslate() As Core.Enums.Translate
            Get
                Return Enums.Translate.RangeXstepped
            End Get
        End Property

        Public Overrides ReadOnly Property FunctionChecked() As Boolean
            Get
                Return OsiControl.RangeXstepped
            End Get
        End Property
        Public Overrides Sub FunctionMethod()
            ' The new value is the negation of the current one, so each run switches between on
            ' and off.
            OsiControl.SetRangeXstepped(Not OsiControl.RangeXstepped)
            OsiControl.Refresh()
        End Sub


#End Region

#End Region

    End Class

End Namespace
