' Raised when a channel meets Single.NaN without a NaN flag defined for it. The message names the
' channel by its RangeYtext prefixed with "#", or "#Channel" when there is no channel or that text
' is empty.
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.Classes

Namespace Classes
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Class OsiNanFlagNotFoundException
        Inherits Exception

        Public Sub New()
            MyBase.New(Nothing)
        End Sub

        Public Sub New(ByVal msg As String)
            MyBase.New(msg)
        End Sub

        Public Sub New(ByVal channel As IOsiChannel)
            ' Placeholder {3} takes the channel name, so the message opens with something like
            ' "#Voltage cannot accept <Single.NaN>…".
            MyBase.New(
                String.Format(
                    "{3} cannot accept {0} because it is a flag and not a valid value. Define the {1} flag by opening the graphic @{2}. It is recommended to do this for all channels.",
                    "<Single.NaN>",
                    "<DALDATOR.Framework.Core.Classes.OsiFlagData.NaN>",
                    "flagArray()()",
                    getChannelName(channel)
                ))
        End Sub

        Private Shared Function getChannelName(ByVal channel As IOsiChannel) As String
            If channel IsNot Nothing AndAlso
                Not String.IsNullOrEmpty(channel.RangeYtext) Then
                Return "#" & channel.RangeYtext
            Else
                Return "#Channel"
            End If
        End Function

    End Class

End Namespace
