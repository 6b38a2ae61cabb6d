' SwitchContactEventArgs reports which property of a switch contact was edited and forwards the
' contact's color, name and threshold, read live from the contact. The file also declares
' DoWorkEventArgs, ProgressChangedEventArgs and RunWorkerCompletedEventArgs in this namespace.
' They add nothing and only pass their arguments to the System.ComponentModel classes of the same
' names.
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.Classes
Imports System.ComponentModel
Imports System.Drawing
Imports DALDATOR.Framework.Core.Enums


Namespace EventArgs
    <Diagnostics.DebuggerDisplay("{ToString}")> _
    <Diagnostics.DebuggerNonUserCode()> _
    Public Class SwitchContactEventArgs
        Inherits System.EventArgs
        Implements ISwitchContactProperty

        Private _vSwitchContact As ISwitchContact
        Private _vEdittedProperty As SwitchContactProperty

        Public Sub New(ByVal vSwitchContact As ISwitchContact, ByVal vEdittedProperty As SwitchContactProperty)
            _vSwitchContact = vSwitchContact
            _vEdittedProperty = vEdittedProperty
        End Sub

        Public Overridable ReadOnly Property SwitchContact As ISwitchContact
            Get
                Return _vSwitchContact
            End Get
        End Property

        ''' <summary>
        ''' Fixed at construction, unlike Color, Name and Threshold, which read the contact each
        ''' time.
        ''' </summary>
        Public Overridable ReadOnly Property EdittedProperty As SwitchContactProperty
            Get
                Return _vEdittedProperty
            End Get
        End Property

        Public ReadOnly Property Color As Color Implements ISwitchContactProperty.Color
            Get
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
        Public Overrides Function ToString() As String
            ' Guards only the contact; with none set, the debugger display falls back to the type
            ' name.
            If _vSwitchContact Is Nothing Then Return MyBase.ToString
            ' Joins the enum member name, the word changed followed by two spaces, and the
            ' contact's own ToString. For a contact that prints as A, the result is the member
            ' name, then changed, two spaces and A.
            Return EdittedProperty.ToString & " changed  " & _vSwitchContact.ToString
        End Function
    End Class


    Public Class DoWorkEventArgs
        Inherits ComponentModel.DoWorkEventArgs
        Public Sub New(ByVal vArgument As Object)
            MyBase.New(vArgument)
        End Sub
    End Class
    Public Class ProgressChangedEventArgs
        Inherits ComponentModel.ProgressChangedEventArgs

        ''' <summary>
        ''' value is the progress percentage that the base class stores.
        ''' </summary>
        Public Sub New(ByVal value As Integer, ByVal vUserState As Object)
            MyBase.New(value, vUserState)
        End Sub
    End Class
    Public Class RunWorkerCompletedEventArgs
        Inherits ComponentModel.RunWorkerCompletedEventArgs

        Public Sub New(ByVal vResult As Object, ByVal exception As Exception, ByVal vCancelled As Boolean)
            MyBase.New(vResult, exception, vCancelled)
        End Sub
    End Class

End Namespace
