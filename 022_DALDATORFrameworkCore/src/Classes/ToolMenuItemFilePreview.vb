' Ties the preview action of an injected IFileManager to a file menu item. It is built the same
' way as the fast-print item, but it calls PreviewFile and uses the Print_16 resource as its icon.
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.Enums

Namespace Classes

    ''' <summary>
    ''' File menu entry that runs FileManager.PreviewFile and returns its Boolean result; the
    ''' tooltip starts empty.
    ''' </summary>
    Public Class ToolMenuItemFilePreview : Inherits ToolMenuItemFilecore
        Public Sub New(ByVal vFileManager As IFileManager)
            MyBase.New(vFileManager)
            Me.Image = My.Resources.Print_16
            Me.SetToolTipText("")
        End Sub
        Protected Overrides Function FunctionToCall() As Boolean
            Return Me.FileManager.PreviewFile
        End Function

        ''' <summary>
        ''' A fixed English label; Translate.Preview below is its matching key.
        ''' </summary>
        Public Overrides ReadOnly Property itemText As String
            Get
                Return "Preview"
            End Get
        End Property

        Public Overrides ReadOnly Property itemTranslate As Translate
            Get
                Return Translate.Preview
            End Get
        End Property
    End Class

End Namespace
