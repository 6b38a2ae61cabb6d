' Describes one change to a switch contact: the contact itself and which of its properties was
' edited. SwitchContact raises it from each setter. Name, Threshold and Color are read live from
' the contact on every access rather than captured at construction. A handler that reads them
' after later setters have run therefore sees the newer values.
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.INTERFACEs
Namespace EventArgs
    <DebuggerNonUserCode()>
    <DebuggerDisplay("{ToString}")>
    Public Class SwitchContactEventArgs
        Inherits System.EventArgs
        Implements ISwitchContactProperty

        Public Sub New(ByVal vSwitchContact As ISwitchContact, ByVal vEdittedProperty As SwitchContactProperty)
            _vSwitchContact = vSwitchContact
            _vEdittedProperty = vEdittedProperty
        End Sub
#Region "Fields"
        Private _vSwitchContact As ISwitchContact
        Private _vEdittedProperty As SwitchContactProperty
#End Region

#Region "Implements"
        Public Overridable ReadOnly Property SwitchContact As ISwitchContact
            Get
                Return _vSwitchContact
            End Get
        End Property

        Public Overridable ReadOnly Property EdittedProperty As SwitchContactProperty
            Get
                Return _vEdittedProperty
            End Get
        End Property


#End Region


#Region "Convenience Properties"
        Public ReadOnly Property Color As Color Implements ISwitchContactProperty.Color
            Get
                ' These three properties require a non-Nothing contact; only ToString guards
                ' against Nothing.
                Return _vSwitchContact.Color
            End Get
        End Property

        Public ReadOnly Property Name As String Implements ISwitchContactProperty.Name
            Get
                Return _vSwitchContact.Name
            End Get
        End Property

        Public ReadOnly Property Threshold As Double Implements ISwitchContactProperty.Threshold
            Get
                Return _vSwitchContact.Threshold
            End Get
        End Property

#End Region

        Public Overrides Function ToString() As String
            ' Without a contact, falls back to the type name instead of failing.
            If _vSwitchContact Is Nothing Then Return MyBase.ToString
            ' Gives, for example, "Threshold changed  " followed by the contact's own ToString
            ' text.
            Return EdittedProperty.ToString() + " changed  " + _vSwitchContact.ToString
        End Function
    End Class
End Namespace
