' Read side of received data: answer, answer array, CHECKRESULT and receive date; Duration lives
' on IProtocolProperty.
Imports System.ComponentModel
Namespace Obsolete.INTERFACEs
    <System.ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))> Public Interface IRecievedDataProperty
        ReadOnly Property Answer() As String
        ReadOnly Property AnswerRecievedArray() As String()
        ReadOnly Property Result() As DALDATOR.Core.Enums.CHECKRESULT
        ReadOnly Property RecievedDate() As Date
    End Interface
End Namespace
