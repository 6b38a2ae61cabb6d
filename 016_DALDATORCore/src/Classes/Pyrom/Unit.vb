' Exposes a pyrometer's temperature unit as a parameter in the PyromFunc group. A read sends "fh"
' and maps the answer to an enum through Pyrometry.Basics.GetEnumFromUnit; a write sends "fh1" or
' "fh0". The typed Value property calls the base ReadValue and WriteValue, and the protocol
' exchanges sit in the Do overrides.
Namespace Classes.Pyrom
    Public Class Unit
        Inherits Param
        Implements Obsolete.INTERFACEs.IUnit


#Region "NonUserCode"

#Region "Construct"
        ''' <summary>
        ''' Registers with the base under ParamName.Unit and ParamGroup.PyromFunc, then passes
        ''' GetType(Unit) to SetClassType on the base object cast to DALDATORErrorClass; the cast
        ''' throws if BaseClass is of another type.
        ''' </summary>
        Public Sub New(ByVal vDeviceImpl As Obsolete.INTERFACEs.IDevice)
            MyBase.New(vDeviceImpl, Enums.ParamName.Unit, Enums.ParamGroup.PyromFunc)
            CType(MyBase.BaseClass, DALDATORErrorClass).SetClassType(GetType(Unit))
        End Sub
#End Region

#End Region

#Region "UserCode"

#Region "IParamImpl"
        Protected Overrides ReadOnly Property DoAvailable() As Boolean
            Get
                Return True
            End Get
        End Property
        Protected Overrides Function DoReadRange() As Structures.Range
            Return New Structures.Range
        End Function
        ''' <summary>
        ''' Any result other than Ok, Err included, yields -1 instead of throwing, so a caller has
        ''' to tell -1 apart from a real unit.
        ''' </summary>
        Protected Overrides Function DoReadValue() As Object
            Dim p = Send("fh")
            Select Case p.Result
                Case Enums.CHECKRESULT.Ok
                    Return Pyrometry.Basics.GetEnumFromUnit(p.Answer)
                Case Enums.CHECKRESULT.Err
                    Return -1
                Case Else
                    Return -1
            End Select
        End Function
        Protected Overrides Sub DoWriteRange(ByVal value As Structures.Range)

        End Sub
        Protected Overrides Sub DoWriteValue(ByVal value As Object)

            ' Fahrenheit sends "fh1" and every other unit sends "fh0". An Err answer throws, so the
            ' base keeps the old value and reports the error.
            Dim p As Obsolete.INTERFACEs.IProtocol = Send("fh" & IIf(value = Enums.TempUnit.F, "1", "0"))

            ' Results other than Ok and Err also return without raising an error.
            Select Case p.Result
                Case Enums.CHECKRESULT.Ok

                Case Enums.CHECKRESULT.Err
                    Throw New Exception("Error writing value")
            End Select

        End Sub
#End Region

#Region "IUnit"
        ''' <summary>
        ''' Converts the ReadValue result numerically with Val and then implicitly to TempUnit; the
        ''' setter hands the enum to WriteValue.
        ''' </summary>
        Property Value() As Enums.TempUnit Implements Obsolete.INTERFACEs.IUnit.Value
            Get
                Return Val(ReadValue)
            End Get
            Set(ByVal value As Enums.TempUnit)
                WriteValue(value)
            End Set
        End Property

        Property IsC() As Boolean Implements Obsolete.INTERFACEs.IUnit.IsC
            Get
                Return False
            End Get
            Set(ByVal value As Boolean)

            End Set
        End Property

        Property IsF() As Boolean Implements Obsolete.INTERFACEs.IUnit.IsF
            Get
                Return False
            End Get
            Set(ByVal value As Boolean)

            End Set
        End Property
#End Region

#End Region
    End Class
End Namespace
