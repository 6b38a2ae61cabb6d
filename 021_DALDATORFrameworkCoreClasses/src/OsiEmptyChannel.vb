' Provides a placeholder channel that is hidden, unfiltered, not cut off and auto-sizing its Y
' range, and that always shows itself as fixed text.
Imports DALDATOR.Framework.Core.Structures
Imports DALDATOR.Framework.Core.EventArgs
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.INTERFACEs

Namespace DALDATOR.Framework.Core.Classes

    Friend Class OsiEmptyChannel
        Inherits OsiChannel

        Public Sub New()
            MyBase.New()

            MyBase.SetAnalogDigitalFilter(doFilt:=False)
            MyBase.SetAutoSizeRangeY(True)
            MyBase.SetCutOff(False)
            MyBase.SetVisible(False)
        End Sub

        ''' <summary>
        ''' Fixed text, independent of any channel state.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return "<EmptyChannel>"
        End Function

    End Class

End Namespace
