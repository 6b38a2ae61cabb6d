' Reads the device's identification with the "ve" command and offers it both as text and as a
' DEVICE enum value. The range and both write methods are empty, so only reading does anything.
Namespace Obsolete.Classes.Pyrom

    Public Class ID
        Inherits Param
        Implements INTERFACEs.IID

#Region "ID"

        ''' <param name="vDeviceImpl">The devicemodel to be used for the commands.</param>
        Public Sub New(vDeviceImpl As INTERFACEs.IDevice)
            MyBase.New(vDeviceImpl, Enums.ParamName.ID, Enums.ParamGroup.Properties)

            With CType(BaseClass, Core.Classes.DALDATORErrorClass)
                .SetClassType(GetType(ID))
            End With
        End Sub

#End Region

#Region "Param"

        Protected Overrides ReadOnly Property DoAvailable As Boolean
            Get
                Return True
            End Get
        End Property

#End Region

#Region "Param"

        Protected Overrides Function DoReadRange() As Structures.Range
            Dim vResult As New Structures.Range

            Return vResult
        End Function

        Protected Overrides Function DoReadValue() As Object
            Dim vResult = Send("ve")

            Select Case vResult.Result
                Case Core.Enums.CHECKRESULT.Ok
                    ' The identifier is taken as a string from Position(1, 2) of the answer, with
                    ' "00" as the default text.
                    Return Core.Classes.Basics.DecodeValue(vResult.Answer, New Core.Classes.Position(1, 2), Core.Enums.CODING.String, 1, Core.Enums.FLAGs.None, "00")
                Case Else
                    ' Any reply other than Ok yields -1, which Value turns into "-1" and Device
                    ' into -1.
                    Return -1
            End Select
        End Function

        Protected Overrides Sub DoWriteRange(value As Structures.Range)

        End Sub

        Protected Overrides Sub DoWriteValue(value As Object)

        End Sub

#End Region

        Public ReadOnly Property Device As Core.Enums.DEVICE Implements INTERFACEs.IID.Device
            Get
                ' Val parses the leading number of the text, so "12" maps to the DEVICE member
                ' whose value is 12.
                Return Val(ReadValue())
            End Get
        End Property

        Public ReadOnly Property Value As String Implements INTERFACEs.IID.Value
            Get
                Return ReadValue()
            End Get
        End Property

    End Class

End Namespace
