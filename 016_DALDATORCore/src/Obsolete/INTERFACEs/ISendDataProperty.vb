' Read side of outgoing data: protocol string, address, command, AddINF, activity and send date,
' each written through ISendDataFunction.
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.INTERFACEs


Namespace Obsolete.INTERFACEs

    <System.ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))> _
    Public Interface ISendDataProperty

#Region " Properties "
        ReadOnly Property Protocol() As String

        ReadOnly Property Address() As String

        ReadOnly Property Command() As String

        ReadOnly Property AddINF() As String

        ReadOnly Property Activity() As SendActivity

        ReadOnly Property SendDate() As DateTime
#End Region

    End Interface

End Namespace
