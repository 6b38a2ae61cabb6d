' Setters for the received side of a protocol. Answer, answer array, result, receive date and
' duration can be set singly, together from an answer string, or copied from another IProtocol.
Namespace Obsolete.INTERFACEs
    <System.ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))> Public Interface IRecievedDataFunction
        Sub ResetRecievedData()
        Overloads Sub SetRecievedData(ByVal vProtocol As DALDATOR.Core.Obsolete.INTERFACEs.IProtocol)
        Overloads Sub CopyRecievedData(ByVal vProtocol As DALDATOR.Core.Obsolete.INTERFACEs.IProtocol)

        Overloads Sub SetRecievedData(ByVal vAnswer As String)
        Overloads Sub SetRecievedData(ByVal vAnswer As String, ByVal vAnswerRecievedArray() As String)

        Sub SetRecievedDate(ByVal value As Date)
        Sub SetDuration(ByVal value As Long)
        Sub SetAnswer(ByVal value As String)
        Sub SetAnswerRecievedArray(ByVal array As String())
        Sub SetResult(ByVal value As DALDATOR.Core.Enums.CHECKRESULT)
    End Interface
End Namespace
