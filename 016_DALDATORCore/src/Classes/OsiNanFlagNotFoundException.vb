' Exception for a channel that meets Single.NaN while no NaN flag is defined; its message names
' the channel.
Imports DALDATOR.Core.INTERFACEs

Namespace Classes
<System.Diagnostics.DebuggerNonUserCode()> _
Public Class OsiNanFlagNotFoundException
    Inherits System.Exception

    Public Sub New()
        MyBase.New()

    End Sub

    Public Sub New(ByVal msg As String)
        MyBase.New(msg)
    End Sub
    Public Sub New(ByVal channel As DALDATOR.Core.INTERFACEs.IOsiChannel)
        ' The channel label fills {3}, so for RangeYtext "Temp1" the message starts "#Temp1 cannot
        ' accept <Single.NaN>".
        MyBase.New(String.Format("{3} cannot accept {0} because it is a flag and not a valid value. Define the {1} flag by opening the graphic @{2}. It is recommended to do this for all channels.", _
                           "<Single.NaN>", "<DALDATOR.Core.Classes.OsiFlagData.NaN>", "flagArray()()", getChannelName(channel)))
    End Sub
    Private Shared Function getChannelName(ByVal channel As IOsiChannel) As String
        ' Falls back to "#Channel" when the channel is Nothing or its RangeYtext is empty.
        If channel IsNot Nothing AndAlso Not String.IsNullOrEmpty(channel.RangeYtext) Then
            Return "#" & channel.RangeYtext
        Else
            Return "#Channel"
        End If
    End Function
End Class
End Namespace
