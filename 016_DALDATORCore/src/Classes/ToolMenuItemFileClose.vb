' Defines a menu item with no image and an empty tooltip. When it is clicked through the base
' class, it calls the file manager's CloseFile with Nothing and True and converts the result to a
' Boolean. Its caption is "Close file" or the translation stored under FileClose.
Imports DALDATOR.Core.EventArgs
Imports System.Drawing
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Classes
Namespace Classes
Public Class ToolMenuItemFileClose
    Inherits ToolMenuItemFilecore

    Public Sub New(ByVal vFileManager As IFileManager)
        MyBase.New(vFileManager)

        Me.Image = Nothing

        Me.SetToolTipText("")
    End Sub
    Protected Overrides Function FunctionToCall() As Boolean
        Return CBool(Me.FileManager.CloseFile(Nothing, True))
    End Function

    Public Overrides ReadOnly Property itemText() As String
        Get
            Return "Close file"
        End Get
    End Property
    Public Overrides ReadOnly Property itemTranslate() As Enums.Translate
        Get
            Return Enums.Translate.FileClose
        End Get
    End Property
End Class
End Namespace
