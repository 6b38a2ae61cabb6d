' Ties the fast-print action of an injected IFileManager to a file menu item. The constructor
' hands the manager to the base class and sets the fast-print icon and a blank tooltip, and
' FunctionToCall forwards to it through the FileManager property.
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.Enums

Namespace Classes

    ''' <summary>
    ''' File menu entry that runs FileManager.FastPrint and returns its Boolean result; the tooltip
    ''' starts empty.
    ''' </summary>
    Public Class ToolMenuItemFileFastPrint : Inherits ToolMenuItemFilecore
        Public Sub New(ByVal vFileManager As IFileManager)
            MyBase.New(vFileManager)
            Me.Image = My.Resources.FastPrint_16
            Me.SetToolTipText("")
        End Sub
        Protected Overrides Function FunctionToCall() As Boolean
            Return Me.FileManager.FastPrint
        End Function

        ''' <summary>
        ''' A fixed English label; itemTranslate below supplies the Translate key paired with it.
        ''' </summary>
        Public Overrides ReadOnly Property itemText As String
            Get
                Return "Fast Print"
            End Get
        End Property

        Public Overrides ReadOnly Property itemTranslate As Translate
            Get
                Return Translate.FastPrint
            End Get
        End Property
    End Class

End Namespace
