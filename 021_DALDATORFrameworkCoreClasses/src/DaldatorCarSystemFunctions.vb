' Holds the drawing switches and optional background bitmap of a chart control, grouped for a
' property grid by axis and drawing category. The constructor binds one ICarSystemControl, and
' each setter writes its backing field and then calls Refresh on that control. DrawAll ties the
' thirteen Boolean switches together: it reads them as a single AND and writes them one by one.
' Image also casts the control to ICarSystem to push pixel-based X and Y ranges before its
' refresh. Getters only return stored fields and never touch the control.
Imports DALDATOR.Framework.Core.Classes
Imports DALDATOR.Framework.Core.Interfaces
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.Structures
Imports DALDATOR.Framework.Core.Interfaces.CarSystem
Imports System.ComponentModel

Namespace DALDATOR.Framework.Core.Classes
''' <summary>
''' Property-grid settings for one chart control. Every setter stores its flag and refreshes the
''' owning control at once.
''' </summary>
<DebuggerNonUserCode()>
<DebuggerDisplay("{ToString}")>
<TypeConverter(GetType(ExpandableObjectConverter))>
Public Class DaldatorCarSystemFunctions

    ''' <summary>
    ''' Set only by the constructor; every setter dereferences it, so a Nothing control makes each
    ''' setter throw.
    ''' </summary>
    Friend _CarSys As ICarSystemControl

#Region "X / Y Obejct Achsen"

#Region "X Achsen"

    ''' <summary>
    ''' The flags are plain Boolean fields with no initializer, so every switch starts False and
    ''' DrawAll reads False until each one has been set.
    ''' </summary>
    Private _DrawGridsX As Boolean

    ''' <summary>
    ''' Category groups the property under its heading in a property grid, and the
    ''' ExpandableObjectConverter on the class lets a grid expand an instance into these rows.
    ''' </summary>
    <Category("x axis")> _
    <DisplayName("x DrawGrids")> _
    <Description("")> _
    Public Property DrawGridsX() As Boolean

        Get
            ' Assigning to the property name inside its own getter sets the return value. It does
            ' not call the setter, so reading never refreshes or recurses.
            DrawGridsX = Me._DrawGridsX
        End Get
        Set(ByVal Value As Boolean)

            Me._DrawGridsX = Value

            ' The field is written before Refresh, so any repaint triggered here reads the new
            ' value. The call runs even when the value is unchanged.
            _CarSys.Refresh()
        End Set
    End Property

    Private _DrawAxisX As Boolean

    <Category("x axis")> _
     <DisplayName("x DrawAxis")> _
     <Description("")> _
    Public Property DrawAxisX() As Boolean

        Get
            DrawAxisX = Me._DrawAxisX
        End Get
        Set(ByVal Value As Boolean)

            Me._DrawAxisX = Value

            _CarSys.Refresh()

        End Set
    End Property

    Private _DrawScalingX As Boolean

    <Category("x axis")> _
     <DisplayName("x DrawScaling")> _
     <Description("")> _
    Public Property DrawScalingX() As Boolean

        Get
            DrawScalingX = Me._DrawScalingX
        End Get
        Set(ByVal Value As Boolean)

            Me._DrawScalingX = Value

            _CarSys.Refresh()
        End Set
    End Property

    Private _DrawTicksX As Boolean

    <Category("x axis")> _
      <DisplayName("x DrawTicks")> _
      <Description("")> _
    Public Property DrawTicksX() As Boolean

        Get
            DrawTicksX = Me._DrawTicksX
        End Get
        Set(ByVal Value As Boolean)

            Me._DrawTicksX = Value

            _CarSys.Refresh()
        End Set
    End Property

    Private _DrawMouseXaxis As Boolean

    <Category("x axis")> _
       <DisplayName("x DrawMouseAxis")> _
     <Description("")> _
    Public Property DrawMouseXaxis() As Boolean

        Get
            DrawMouseXaxis = Me._DrawMouseXaxis
        End Get
        Set(ByVal Value As Boolean)

            Me._DrawMouseXaxis = Value

            _CarSys.Refresh()
        End Set
    End Property

#End Region

#Region "Y Achsen"

    ''' <summary>
    ''' The Y switches mirror the X ones one for one, and DrawAll covers all five of each.
    ''' </summary>
    Private _DrawGridsY As Boolean

    <Category("y axis")> _
      <DisplayName("y DrawGrids")> _
    <Description("")> _
    Public Property DrawGridsY() As Boolean

        Get
            DrawGridsY = Me._DrawGridsY
        End Get
        Set(ByVal Value As Boolean)

            Me._DrawGridsY = Value

            _CarSys.Refresh()
        End Set
    End Property

    Private _DrawAxisY As Boolean

    <Category("y axis")> _
      <DisplayName("y DrawAxis")> _
      <Description("")> _
    Public Property DrawAxisY() As Boolean

        Get
            DrawAxisY = Me._DrawAxisY
        End Get
        Set(ByVal Value As Boolean)

            Me._DrawAxisY = Value

            _CarSys.Refresh()

        End Set
    End Property

    Private _DrawScalingY As Boolean

    <Category("y axis")> _
      <DisplayName("y DrawScaling")> _
      <Description("")> _
    Public Property DrawScalingY() As Boolean

        Get
            DrawScalingY = Me._DrawScalingY
        End Get
        Set(ByVal Value As Boolean)

            Me._DrawScalingY = Value

            _CarSys.Refresh()
        End Set
    End Property

    Private _DrawTicksY As Boolean

    <Category("y axis")> _
      <DisplayName("y DrawTicks")> _
      <Description("")> _
    Public Property DrawTicksY() As Boolean

        Get
            DrawTicksY = Me._DrawTicksY
        End Get
        Set(ByVal Value As Boolean)

            Me._DrawTicksY = Value

            _CarSys.Refresh()
        End Set
    End Property

    Private _DrawMouseYaxis As Boolean

    <Category("y axis")> _
      <DisplayName("y DrawMouseAxis")> _
      <Description("")> _
    Public Property DrawMouseYaxis() As Boolean

        Get
            DrawMouseYaxis = Me._DrawMouseYaxis
        End Get
        Set(ByVal Value As Boolean)

            Me._DrawMouseYaxis = Value

            _CarSys.Refresh()
        End Set
    End Property

#End Region

    ''' <summary>
    ''' True only when all thirteen flags are set. Assigning sets every flag through its property,
    ''' so one assignment causes thirteen refreshes plus the final one, fourteen in all.
    ''' </summary>
    <Category("Drawing")> _
    <DisplayName("DrawAll")> _
    <Description("")> _
    Public Property DrawAll() As Boolean

        Get
            ' AndAlso stops at the first False switch. For example, with DrawAxisX False nothing
            ' after it is read. This saves only work, because these getters have no side effects.
            Return _
                Me.DrawAxisX AndAlso
                Me.DrawAxisY AndAlso
                Me.DrawGridsX AndAlso
                Me.DrawGridsY AndAlso
                Me.DrawMousePoint AndAlso
                Me.DrawMouseXaxis AndAlso
                Me.DrawMouseYaxis AndAlso
                Me.DrawPoints AndAlso
                Me.DrawRectangle AndAlso
                Me.DrawScalingX AndAlso
                Me.DrawScalingY AndAlso
                Me.DrawTicksX AndAlso
                Me.DrawTicksY
        End Get

        Set(ByVal value As Boolean)

            ' Each assignment goes through its property. Every intermediate Refresh therefore sees
            ' a mix of old and new flags until DrawRectangle, which is set last, completes the
            ' change.
            Me.DrawAxisX = value
            Me.DrawAxisY = value
            Me.DrawGridsX = value
            Me.DrawGridsY = value
            Me.DrawMousePoint = value
            Me.DrawMouseXaxis = value
            Me.DrawMouseYaxis = value
            Me.DrawPoints = value
            Me.DrawScalingX = value
            Me.DrawScalingY = value
            Me.DrawTicksX = value
            Me.DrawTicksY = value

            Me.DrawRectangle = value

            Me._CarSys.Refresh()

        End Set
    End Property

#End Region

    ''' <summary>
    ''' Nothing here checks vCarSys. This one control serves every later refresh, range update and
    ''' ToString call. Nothing in this class reassigns it afterwards, though its Friend access lets
    ''' other code in the assembly do so.
    ''' </summary>
    Public Sub New(ByVal vCarSys As ICarSystemControl)

        Me._CarSys = vCarSys

    End Sub

#Region "Zeichenparameter"

    ''' <summary>
    ''' A bitmap sets the ranges to its pixel extents with Y reversed: 640 x 480 gives X 0..639 and
    ''' Y 479..0. Nothing keeps the current ranges. The control must implement ICarSystem, or the
    ''' cast throws.
    ''' </summary>
    Private _Image As Bitmap

    <Category("Drawing")> _
    Public Property Image() As Bitmap

        Get
            Image = Me._Image
        End Get
        Set(ByVal Value As Bitmap)

            Me._Image = Value

            If Not Value Is Nothing Then

                ' Subtracting one makes the ranges inclusive pixel indices, so a 1 x 1 bitmap
                ' gives X 0..0 and Y 0..0. Both ranges are set before the Refresh below, so the
                ' repaint uses them.
                CType(Me._CarSys, ICarSystem).SetRangeX(New RangeF(0, Value.Width - 1))
                CType(Me._CarSys, ICarSystem).SetRangeY(New RangeF(Value.Height - 1, 0))

            End If

            ' Refresh runs on both branches, so assigning Nothing still repaints.
            Me._CarSys.Refresh()
        End Set
    End Property

    ''' <summary>
    ''' DrawRectangle sits outside the axis regions but is still part of DrawAll, both when it is
    ''' read and when it is set.
    ''' </summary>
    Private _DrawRectangle As Boolean

    <Category("Drawing")> _
    Public Property DrawRectangle() As Boolean

        Get
            DrawRectangle = Me._DrawRectangle
        End Get
        Set(ByVal Value As Boolean)

            Me._DrawRectangle = Value

            Me._CarSys.Refresh()
        End Set
    End Property

    Private _DrawMousePoint As Boolean

    <Category("Drawing")> _
    Public Property DrawMousePoint() As Boolean

        Get
            DrawMousePoint = Me._DrawMousePoint
        End Get
        Set(ByVal Value As Boolean)

            Me._DrawMousePoint = Value

            Me._CarSys.Refresh()
        End Set
    End Property

    ''' <summary>
    ''' The DrawPoints property is the only reader and writer of _DrawPath.
    ''' </summary>
    Private _DrawPath As Boolean

    <Category("Drawing")> _
    Public Property DrawPoints() As Boolean

        Get
            DrawPoints = Me._DrawPath
        End Get
        Set(ByVal Value As Boolean)

            Me._DrawPath = Value

            Me._CarSys.Refresh()
        End Set
    End Property

#End Region

    ''' <summary>
    ''' DebuggerDisplay and the property grid show the owning control's text through this.
    ''' </summary>
    Public Overrides Function ToString() As String

        ' Like the setters, this dereferences _CarSys, so it throws when the instance was built
        ' with no control.
        Return Me._CarSys.ToString
    End Function

End Class
End Namespace
