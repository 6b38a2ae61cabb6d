' Declares the pa parameter, grouped under Properties, and none of its members sends a command to
' the device. DoReadValue and all five String properties return Nothing, DoAvailable reports True,
' and both write hooks accept any value without sending it. The constructor takes its device type
' and its ParamName and ParamGroup values from the DALDATOR.Core.Obsolete namespaces.
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.Structures

Namespace Classes.Pyrom
    Public Class pa
        Inherits Param
        Implements Ipa

        Sub New(vDeviceImpl As DALDATOR.Core.Obsolete.INTERFACEs.IDevice)
            MyBase.New(vDeviceImpl, DALDATOR.Core.Obsolete.Enums.ParamName.pa, DALDATOR.Core.Obsolete.Enums.ParamGroup.Properties)
            ' Hands the concrete type to the base right after the base constructor has run.
            SetClassType(GetType(pa))
        End Sub


        Protected Overrides ReadOnly Property DoAvailable As Boolean
            Get
                Return True
            End Get
        End Property

        Protected Overrides Function DoReadRange() As Range
            'not used
        End Function

        Protected Overrides Function DoReadValue() As Object
            ' No answer is read, so ReadValue callers receive Nothing.
            Return Nothing
        End Function

        Protected Overrides Sub DoWriteRange(value As Range)
            'not used
        End Sub

        Protected Overrides Sub DoWriteValue(value As Object)
            'as ID is'nt writte able every value is accepted
        End Sub

        ''' <summary>
        ''' Address, Baudrate, T90, Tcl and Value all return Nothing, so callers must handle a null
        ''' string from each one.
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
