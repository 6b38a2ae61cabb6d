' Models a switch contact with a name, a numeric threshold and a color. Each value has its own
' setter, and that setter raises its own change event only when the new value differs from the
' stored one. SetData sets all three in a fixed order, so one full update can fire up to three
' events. Each event carries a SwitchContactEventArgs that points back at this instance and names
' the property that changed. ToString, Dispose and the widening conversion rely on the base class.
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Enums
Namespace Classes
    <ComponentModel.TypeConverter(GetType(ComponentModel.ExpandableObjectConverter))>
    <DebuggerDisplay("{ToString}")>
    Public Class DALDATORSwitchContact
        Inherits DALDATORBaseClassEx
        Implements ISwitchContact
        Public Sub New()
            MyBase.New(True)

        End Sub

        Public Sub New(ByVal vName As String, ByVal vThreshold As Double, ByVal vColor As Color)
            MyBase.New(True)
            SetData(vName, vThreshold, vColor)
        End Sub

#Region "Events"
        Public Event _EThresholdChanged(ByVal sender As Object, ByVal e As EventArgs.SwitchContactEventArgs) Implements INTERFACEs.ISwitchContactEvent._EThresholdChanged
        Public Sub OnThresholdChanged(ByVal e As EventArgs.SwitchContactEventArgs) Implements INTERFACEs.ISwitchContactEvent.OnThresholdChanged
            RaiseEvent _EThresholdChanged(Me, e)
        End Sub
        Public Event _ENameChanged(sender As Object, e As EventArgs.SwitchContactEventArgs) Implements INTERFACEs.ISwitchContactEvent._ENameChanged
        Public Sub OnNameChanged(ByVal e As EventArgs.SwitchContactEventArgs) Implements INTERFACEs.ISwitchContactEvent.OnNameChanged
            RaiseEvent _ENameChanged(Me, e)
        End Sub
        Public Event _EColorChanged(sender As Object, e As EventArgs.SwitchContactEventArgs) Implements INTERFACEs.ISwitchContactEvent._EColorChanged
        Public Sub OnColorChanged(ByVal e As EventArgs.SwitchContactEventArgs) Implements INTERFACEs.ISwitchContactEvent.OnColorChanged
            RaiseEvent _EColorChanged(Me, e)
        End Sub

        ''' <summary>
        ''' Implements ISwitchContact.SetSwitchContact with an empty body, so calling it through the
        ''' interface leaves this contact unchanged.
        ''' </summary>
        Private Sub setSwitchContact(value As ISwitchContact) Implements INTERFACEs.ISwitchContact.SetSwitchContact
            'nothing
        End Sub
#End Region

#Region "Setter"
        ''' <summary>
        ''' Set all a New SwitchContact
        ''' </summary>
        ''' <param name="vName"></param>
        ''' <param name="vThreshold"></param>
        ''' <param name="vColor"></param>
        ''' <remarks></remarks>
        Public Overridable Sub SetData(ByVal vName As String, ByVal vThreshold As Double, ByVal vColor As Color) Implements INTERFACEs.ISwitchContactFunction.SetData
            ' The order matters to listeners: the name event fires first, so a name handler still
            ' sees the old threshold and color, while the color handler sees all three new values.
            SetName(vName)
            SetThreshold(vThreshold)
            SetColor(vColor)
        End Sub
        Public Overridable Sub SetName(ByVal value As String) Implements INTERFACEs.ISwitchContactFunction.SetName
            ' VB string equality treats Nothing and "" as equal, so switching between the two
            ' raises no NameChanged event.
            If _vName = value Then Exit Sub
            _vName = value
            OnNameChanged(New EventArgs.SwitchContactEventArgs(Me, SwitchContactProperty.Name))
        End Sub

        Public Overridable Sub SetThreshold(ByVal value As Double) Implements INTERFACEs.ISwitchContactFunction.SetThreshold
            ' The Double comparison is exact, so a difference as small as 1E-15 counts as a change
            ' and fires the event. NaN never equals itself, so setting NaN fires the event every
            ' time.
            If _vThreshold = value Then Exit Sub
            _vThreshold = value
            OnThresholdChanged(New EventArgs.SwitchContactEventArgs(Me, SwitchContactProperty.Threshold))
        End Sub

        Public Overridable Sub SetColor(ByVal value As Color) Implements INTERFACEs.ISwitchContactFunction.SetColor
            ' Color equality also compares the known-color name, so replacing Color.Red with
            ' Color.FromArgb(255, 0, 0) counts as a change and raises ColorChanged.
            If _vColor = value Then Exit Sub
            _vColor = value
            OnColorChanged(New EventArgs.SwitchContactEventArgs(Me, SwitchContactProperty.Color))
        End Sub

#End Region

#Region "Properties"
        ''' <summary>
        ''' Returns the instance itself, so callers holding the interface reach this same contact.
        ''' </summary>
        Public Overridable ReadOnly Property SwitchContact As ISwitchContact Implements INTERFACEs.ISwitchContact.SwitchContact
            Get
                Return Me
            End Get
        End Property
        ''' <summary>
        ''' Shadows the base IsDisposed only to expose it through ISwitchContact; the value still
        ''' comes from the base class.
        ''' </summary>
        Public Overridable Shadows ReadOnly Property IsDisposed As Boolean Implements ISwitchContact.IsDisposed
            Get
                Return MyBase.IsDisposed
            End Get
        End Property
#End Region
#Region "Fields"
        Private _vThreshold As Double
        Private _vName As String
        Private _vColor As Color
#End Region

#Region "ConvenienceProperties"
        Public ReadOnly Property Name As String Implements INTERFACEs.ISwitchContactProperty.Name
            Get
                Return _vName
            End Get
        End Property
        Public ReadOnly Property Threshold As Double Implements INTERFACEs.ISwitchContactProperty.Threshold
            Get
                Return _vThreshold
            End Get
        End Property
        Public ReadOnly Property Color As Color Implements INTERFACEs.ISwitchContactProperty.Color
            Get
                Return _vColor
            End Get
        End Property

#End Region
        Public Overrides Sub Dispose()
            ' This guard stops a repeated Dispose call from reaching the base Dispose a second
            ' time.
            If IsDisposed Then Exit Sub
            MyBase.Dispose()
        End Sub
        Public Overrides Function ToString() As String
            ' Falls back to the base text in three cases: when disposed, when the debug flag asks
            ' for the base type, or while the color is still Color.Empty. The last case applies,
            ' for example, right after the parameterless constructor, because no color has been
            ' set yet.
            If IsDisposed OrElse Debug.Enabled_BaseClass_DisplayBaseTYPE OrElse Color = Color.Empty Then Return MyBase.ToString

            ' Produces text such as "{<ClassName>; Name=Pump; Threshold=2.5; Color=Color [Red]}".
            ' The threshold is formatted with the current culture.
            Return "{" & BaseClass.ClassName & "; " & String.Format("Name={0}; Threshold={1}; Color={2}", Name, Threshold, Color.ToString) & "}"
        End Function

#Region "Operators"
        ''' <summary>
        ''' Yields the object's BaseClass member rather than the contact itself. A DALDATORBaseClass
        ''' variable assigned from a contact therefore holds that inner object.
        ''' </summary>
        Public Shared Widening Operator CType(ByVal vSwitchContact As DALDATORSwitchContact) As DALDATORBaseClass
            Return vSwitchContact.BaseClass
        End Operator

#End Region
    End Class
End Namespace
