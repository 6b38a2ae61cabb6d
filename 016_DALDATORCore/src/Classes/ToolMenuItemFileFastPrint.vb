' Defines a menu item showing the FastPrint_16 resource image and an empty tooltip. When clicked
' through the base class, it returns the file manager's FastPrint result. Its caption is "Fast
' Print" or the translation stored under Translate.FastPrint.
Imports DALDATOR.Core.EventArgs
Imports System.Drawing
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Classes

Namespace Classes
Public Class ToolMenuItemFileFastPrint
    Inherits ToolMenuItemFilecore

    Public Sub New(ByVal vFileManager As IFileManager)
        MyBase.New(vFileManager)

        Me.Image = My.Resources.Resources.FastPrint_16

        Me.SetToolTipText("")
    End Sub

    Protected Overrides Function FunctionToCall() As Boolean
        Return Me.FileManager.FastPrint
    End Function

    Public Overrides ReadOnly Property itemText() As String
        Get
            Return "Fast Print"
        End Get
    End Property
    Public Overrides ReadOnly Property itemTranslate() As Enums.Translate
        Get
            Return Enums.Translate.FastPrint
        End Get
    End Property
End Class
End Namespace
