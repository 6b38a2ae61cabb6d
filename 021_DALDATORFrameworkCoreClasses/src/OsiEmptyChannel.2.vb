' Defines a channel that adds nothing to the base channel except its text: it is built with the
' base constructor alone and shows as "<EmptyChannel>" when converted to a string.
Imports System.Windows.Forms
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.EventArgs
Imports DALDATOR.Framework.Core.Classes.EventArg

Namespace DALDATOR.Framework.Core.Classes

    '----------------------------------------------------------------------------------------------------
    Friend Class OsiEmptyChannel : Inherits OsiChannel

        Public Sub New()
            MyBase.New()

        End Sub

        Public Overrides Function ToString() As String
            Return "<EmptyChannel>"
        End Function


    End Class

End Namespace
