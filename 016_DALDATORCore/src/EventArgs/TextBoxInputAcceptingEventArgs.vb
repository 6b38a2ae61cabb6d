' Event data carrying the number offered when a text box input is accepted. Instances compare by
' that number, and a shared Empty instance marks itself through _IsEmpty.
Imports DALDATOR.Core.Structures

Namespace EventArgs

Partial Public Class TextBoxInputAcceptingEventArgs

    ''' <summary>
    ''' Built during type initialization; while its own constructor runs, Empty is still Nothing,
    ''' which is how this one instance gets _IsEmpty set.
    ''' </summary>
    Public Shared Shadows ReadOnly Empty As New TextBoxInputAcceptingEventArgs

#Region "PROPERTIEs"
    Public ReadOnly Property Value As Double
        Get
            Return Me._value
        End Get
    End Property

#End Region 'PROPERTIEs

#Region "PROPERTIES"

    ''' <summary>
    ''' Accept is the tested property of the TextBox 'value' 
    ''' </summary>
    ''' <remarks>
    ''' Has to be Invoked Only if the Input is Valid
    ''' </remarks>


    Private _value As Double
    Friend _IsEmpty As Boolean

#End Region 'PROPERTIES

#Region "CONSTRUCTOR"

    Public Sub New(Optional value As Double = 0)
        MyBase.New()

        Me._value = value

        ' True only for the Empty instance, whose field is unassigned while it is being built;
        ' every later instance sees Empty set and gets False.
        Me._IsEmpty = TextBoxInputAcceptingEventArgs.Empty Is Nothing
    End Sub
#End Region 'CONSTRUCTOR

#Region "Shared"
    ''' <summary>
    ''' The same reference, including two Nothings, is equal and a single Nothing is unequal;
    ''' otherwise only Value decides, so New(2.5) = New(2.5) is True.
    ''' </summary>
    Public Shared Shadows Operator =(ByVal x As TextBoxInputAcceptingEventArgs, ByVal y As TextBoxInputAcceptingEventArgs) As Boolean

        If x Is y Then Return True
        If x Is Nothing OrElse y Is Nothing Then Return False
        If x.Value <> y.Value Then Return False
        Return True

    End Operator


    ''' <summary>
    ''' Exact negation of =, using the same three checks.
    ''' </summary>
    Public Shared Shadows Operator <>(ByVal x As TextBoxInputAcceptingEventArgs, ByVal y As TextBoxInputAcceptingEventArgs) As Boolean

        If x Is y Then Return False
        If x Is Nothing OrElse y Is Nothing Then Return True
        If x.Value <> y.Value Then Return True
        Return False

    End Operator
#End Region 'Shared

#Region "FUNCTIONEs"
    ''' <summary>
    ''' An object of any other type casts to Nothing and so compares unequal.
    ''' </summary>
    Public Overloads Overrides Function Equals(ByVal obj As Object) As Boolean
        Return Me = TryCast(obj, TextBoxInputAcceptingEventArgs)
    End Function
    ''' <summary>
    ''' Hashes Value alone, which matches equality by Value.
    ''' </summary>
    Public Overloads Overrides Function GetHashCode() As Integer
        Return Me.Value.GetHashCode

    End Function ' Equals
    ''' <summary>
    ''' Formats Value with the current culture, so 2.5 may read "2,5".
    ''' </summary>
    Public Overrides Function ToString() As String
        Return String.Format("{0}", Me.Value)
    End Function '.ToString

#End Region 'FUNCTIONEs


End Class '.TextBoxInputAcceptingEventArgs
End Namespace '.EventArgs
