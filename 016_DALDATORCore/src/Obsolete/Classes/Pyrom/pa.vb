' A parameter in the Properties group that joins the Param cycle but never sends a command. Each
' Ipa property returns Nothing without reading.
Namespace Obsolete.Classes.Pyrom

    Public Class pa
        Inherits Param
        Implements Ipa

#Region "pa"

        Sub New(vDeviceImpl As INTERFACEs.IDevice)
            MyBase.New(vDeviceImpl, Enums.ParamName.pa, Enums.ParamGroup.Properties)

            With CType(BaseClass, Core.Classes.DALDATORErrorClass)
                .SetClassType(GetType(pa))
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
            ' Returns a default-constructed range, the same as ID does.
            Dim vResult As New Structures.Range

            Return vResult
        End Function

        Protected Overrides Function DoReadValue() As Object
            ' Because this always yields Nothing, the value cached in the base class is still
            ' Nothing after a read.
            Return Nothing
        End Function

        Protected Overrides Sub DoWriteRange(value As Structures.Range)

        End Sub

        Protected Overrides Sub DoWriteValue(value As Object)

        End Sub

#End Region

        ''' <summary>
        ''' None of these properties calls ReadValue, so reading them neither contacts the device
        ''' nor raises the read events.
        ''' </summary>
        Public ReadOnly Property Address As String Implements Ipa.Address
            Get
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property Baudrate As String Implements Ipa.Baudrate
            Get
                Return Nothing
            End Get
        End Property
        Public ReadOnly Property T90 As String Implements Ipa.T90
            Get
                Return Nothing
            End Get
        End Property
        Public ReadOnly Property Tcl As String Implements Ipa.Tcl
            Get
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property Value As String Implements Ipa.Value
            Get
                Return Nothing
            End Get
        End Property

    End Class

End Namespace
