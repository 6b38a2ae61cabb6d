' Holds a switch contact made of a name, a numeric threshold and a color, and raises a separate
' change event for each of the three. Values come in through the constructor or SetData, which
' calls SetName, SetThreshold and SetColor in that order. Each setter compares the new value with
' its backing field, stores it, and only then calls the matching On… method, so handlers reading
' the properties see the new value. Setting a value equal to the stored one raises nothing.
Imports DALDATOR.Framework.Core.INTERFACEs

Namespace Classes
''' <summary>
''' Class representing the SwitchContact object of the DALDATOR Framework.
''' </summary>
<System.ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter)), System.Diagnostics.DebuggerDisplay("{ToString}")> Public Class DALDATORSwitchContact
    Inherits DALDATOR.Framework.Core.Classes.DALDATORBaseClassEx
    Implements DALDATOR.Framework.Core.Interfaces.ISwitchContact
    ''' <summary>
    ''' Starts at 0, so on a default-constructed contact SetThreshold(0) raises no event and any
    ''' other value does.
    ''' </summary>
    Private _vThreshold As Double
    ''' <summary>
    ''' Starts as Nothing. VB string equality treats Nothing and "" as equal, so SetName("") on a
    ''' new contact raises no NameChanged.
    ''' </summary>
    Private _vName As String
    ''' <summary>
    ''' Starts as Color.Empty, and ToString falls back to the base text while the color is Empty.
    ''' </summary>
    Private _vColor As System.Drawing.Color
#Region "New()"
    Public Sub New()
        MyBase.New(True)
    End Sub
    ''' <summary>
    ''' SetData is Overridable, so a derived override runs here before the derived constructor body.
    ''' Up to three change events are raised during construction.
    ''' </summary>
    Public Sub New(ByVal vName As String, ByVal vThreshold As Double, ByVal vColor As System.Drawing.Color)
        MyBase.New(True)
        SetData(vName, vThreshold, vColor)
    End Sub
    ''' <summary>
    ''' Returns early once IsDisposed reports True, so a repeated Dispose does not reach the base
    ''' again.
    ''' </summary>
    Public Overrides Sub Dispose()
        If IsDisposed Then Exit Sub
        MyBase.Dispose()
    End Sub
    Public Overrides Function ToString() As String
        ' Uses the base text when the object is disposed, when the debug flag is off, or when no
        ' color has been set yet.
        If IsDisposed OrElse Not Debug.Enabled_BaseClass_DisplayBaseTYPE OrElse Color = System.Drawing.Color.Empty Then Return MyBase.ToString()

        ' Example: Name "K1", Threshold 2.5, Color Red gives "{<class>; Name=K1; Threshold=2.5;
        ' Color=Color [Red]}". The threshold is formatted with the current culture, so 2.5 may
        ' print as "2,5".
        Return "{" & BaseClass.ClassName & "; " & String.Format("Name={0}; Threshold={1}; Color={2}", Name, Threshold, Color.ToString()) & "}"

    End Function
    ''' <summary>
    ''' Lets a switch contact be used where the base class is expected. The result is the object
    ''' that BaseClass returns, not Me.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal vSwitchContact As DALDATOR.Framework.Core.Classes.DALDATORSwitchContact) As DALDATOR.Framework.Core.Classes.DALDATORBaseClass
        Return vSwitchContact.BaseClass
    End Operator
#End Region
#Region "Interface Events"
    Public Event _EThresholdChanged(sender As Object, e As DALDATOR.Framework.Core.EventArgs.SwitchContactEventArgs) Implements DALDATOR.Framework.Core.Interfaces.ISwitchContactEvent._EThresholdChanged

    ''' <summary>
    ''' Public, so callers can raise ThresholdChanged without any value change. The setters call it
    ''' only after storing the new value.
    ''' </summary>
    Public Sub OnThresholdChanged(e As DALDATOR.Framework.Core.EventArgs.SwitchContactEventArgs) Implements DALDATOR.Framework.Core.Interfaces.ISwitchContactEvent.OnThresholdChanged
        RaiseEvent _EThresholdChanged(Me, e)
    End Sub
    Public Event _ENameChanged(sender As Object, e As DALDATOR.Framework.Core.EventArgs.SwitchContactEventArgs) Implements DALDATOR.Framework.Core.Interfaces.ISwitchContactEvent._ENameChanged

    Public Sub OnNameChanged(e As DALDATOR.Framework.Core.EventArgs.SwitchContactEventArgs) Implements DALDATOR.Framework.Core.Interfaces.ISwitchContactEvent.OnNameChanged
        RaiseEvent _ENameChanged(Me, e)
    End Sub
    Public Event _EColorChanged(sender As Object, e As DALDATOR.Framework.Core.EventArgs.SwitchContactEventArgs) Implements DALDATOR.Framework.Core.Interfaces.ISwitchContactEvent._EColorChanged

    Public Sub OnColorChanged(e As DALDATOR.Framework.Core.EventArgs.SwitchContactEventArgs) Implements DALDATOR.Framework.Core.Interfaces.ISwitchContactEvent.OnColorChanged
        RaiseEvent _EColorChanged(Me, e)
    End Sub
#End Region
#Region "Interface Methods"
    Private Sub SetSwitchContact(ByVal value As Interfaces.ISwitchContact) Implements Interfaces.ISwitchContact.SetSwitchContact
    End Sub
    ''' <summary>
    ''' Each of the three values raises its own event as it is set. A NameChanged handler therefore
    ''' still sees the old threshold and color.
    ''' </summary>
    Public Overridable Sub SetData(ByVal vName As String, ByVal vThreshold As Double, ByVal vColor As System.Drawing.Color) Implements Interfaces.ISwitchContactFunction.SetData
        SetName(vName)
        SetThreshold(vThreshold)
        SetColor(vColor)
    End Sub
    Public Overridable Sub SetName(value As String) Implements Interfaces.ISwitchContactFunction.SetName
        If _vName = value Then Exit Sub
        _vName = value
        OnNameChanged(New DALDATOR.Framework.Core.EventArgs.SwitchContactEventArgs(Me, DALDATOR.Framework.Core.Enums.SwitchContactProperty.Name))
    End Sub
    Public Overridable Sub SetThreshold(value As Double) Implements Interfaces.ISwitchContactFunction.SetThreshold
        ' Exact Double comparison. NaN never equals itself, so setting NaN again raises
        ' ThresholdChanged every time.
        If _vThreshold = value Then Exit Sub
        _vThreshold = value
        OnThresholdChanged(New DALDATOR.Framework.Core.EventArgs.SwitchContactEventArgs(Me, DALDATOR.Framework.Core.Enums.SwitchContactProperty.Threshold))
    End Sub
    Public Overridable Sub SetColor(value As System.Drawing.Color) Implements Interfaces.ISwitchContactFunction.SetColor
        ' Color equality also compares how the color was made: Color.Red and Color.FromArgb(255,
        ' 0, 0) are unequal, so switching between them raises ColorChanged.
        If _vColor = value Then Exit Sub
        _vColor = value
        OnColorChanged(New DALDATOR.Framework.Core.EventArgs.SwitchContactEventArgs(Me, DALDATOR.Framework.Core.Enums.SwitchContactProperty.Color))
    End Sub
#End Region
#Region "New Properties"
    Public Overridable Shadows ReadOnly Property SwitchContact As DALDATOR.Framework.Core.Interfaces.ISwitchContact Implements Interfaces.ISwitchContact.SwitchContact
        Get
            Return Me
        End Get

    End Property
    ''' <summary>
    ''' Only reads the base flag, which makes it reachable through the interface.
    ''' </summary>
    Public Overridable Shadows ReadOnly Property IsDisposed As Boolean Implements Interfaces.ISwitchContact.IsDisposed
        Get
            Return MyBase.IsDisposed
        End Get
    End Property
    Public ReadOnly Property Name As String Implements Interfaces.ISwitchContactProperty.Name
        Get
            Return _vName
        End Get
    End Property
    Public ReadOnly Property Threshold As Double Implements Interfaces.ISwitchContactProperty.Threshold
        Get
            Return _vThreshold
        End Get
    End Property
    Public ReadOnly Property Color As System.Drawing.Color Implements Interfaces.ISwitchContactProperty.Color
        Get
            Return _vColor
        End Get
    End Property
#End Region

End Class
End Namespace
