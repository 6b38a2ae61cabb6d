' Stores thirteen Boolean display flags and a test bitmap for a coordinate-system control, and
' exposes them as categorized, expandable properties for a property grid. Every flag lives in a
' private field on this object, not on the control. Each setter stores the value and then calls
' Refresh on the wrapped ICarSystemControl. DrawAll reads and writes all thirteen flags at once.
' Image stores a bitmap and sets the control's x and y axis ranges to its pixel grid.
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Structures
Imports System.ComponentModel

''' <summary>
''' ExpandableObjectConverter lets a PropertyGrid show this object as a nested node that opens to
''' these properties. The DebuggerDisplay attribute shows the wrapped control's ToString text in the
''' debugger.
''' </summary>
<TypeConverter(GetType(ExpandableObjectConverter)), DebuggerNonUserCodeAttribute(), DebuggerDisplayAttribute("{ToString}")> Public Class DaldatorCarSystemFunctions
    ''' <summary>
    ''' Every setter refreshes this control and Image rewrites its ranges. It is set only in the
    ''' constructor, so it must not be Nothing, or the first setter call throws
    ''' NullReferenceException.
    ''' </summary>
    Friend _CarSys As ICarSystemControl

    ''' <summary>
    ''' Storing the reference is the only work done here. Every flag starts False, the Boolean
    ''' default, Image starts as Nothing, and the control is not refreshed.
    ''' </summary>
    Sub New(ByVal vCarSys As ICarSystemControl)
        MyBase.New()
        Me._CarSys = vCarSys
    End Sub

#Region "Category(x axis), DisplayName(x DrawGrids)"
    ''' <summary>
    ''' This field, like each flag field below, is the only place the value is kept. The setter
    ''' writes the field before calling Refresh, so anything read during the refresh already sees
    ''' the new value.
    ''' </summary>
    Private _DrawGridsX As Boolean
    <DisplayName("x DrawGrids"), Category("x axis"), [Description]("")> Public Property DrawGridsX() As Boolean
        Get
            Return Me._DrawGridsX
        End Get
        Set(ByVal Value As Boolean)
            Me._DrawGridsX = Value
            _CarSys.Refresh()
        End Set
    End Property
#End Region
#Region "Category(x axis), DisplayName(x DrawAxis)"
    Private _DrawAxisX As Boolean
    <DisplayName("x DrawAxis"), Category("x axis"), [Description]("")> Public Property DrawAxisX() As Boolean
        Get
            Return Me._DrawAxisX
        End Get
        Set(ByVal Value As Boolean)
            Me._DrawAxisX = Value
            _CarSys.Refresh()
        End Set
    End Property

#End Region
#Region "Category(x axis), DisplayName(x DrawScaling)"

    Private _DrawScalingX As Boolean
    <DisplayName("x DrawScaling"), Category("x axis"), [Description]("")> Public Property DrawScalingX() As Boolean
        Get
            Return Me._DrawScalingX
        End Get
        Set(ByVal Value As Boolean)
            Me._DrawScalingX = Value
            _CarSys.Refresh()
        End Set
    End Property
#End Region
#Region "Category(x axis), DisplayName(x DrawTicks)"

    Private _DrawTicksX As Boolean
    <DisplayName("x DrawTicks"), Category("x axis"), [Description]("")> Public Property DrawTicksX() As Boolean
        Get
            Return Me._DrawTicksX
        End Get
        Set(ByVal Value As Boolean)
            Me._DrawTicksX = Value
            _CarSys.Refresh()
        End Set
    End Property
#End Region
#Region "Category(x axis), DisplayName(x DrawMouseAxis)"
    ''' <summary>
    ''' The mouse-axis flags follow the same pattern as the other axis flags: store the value, then
    ''' refresh.
    ''' </summary>
    Private _DrawMouseXaxis As Boolean
    <DisplayName("x DrawMouseAxis"), Category("x axis"), [Description]("")> Public Property DrawMouseXaxis() As Boolean
        Get
            Return Me._DrawMouseXaxis
        End Get
        Set(ByVal Value As Boolean)
            Me._DrawMouseXaxis = Value
            _CarSys.Refresh()
        End Set
    End Property
#End Region
#Region "Category(y axis), DisplayName(y DrawGrids)"
    Private _DrawGridsY As Boolean
    <DisplayName("y DrawGrids"), Category("y axis"), [Description]("")> Public Property DrawGridsY() As Boolean
        Get
            Return Me._DrawGridsY
        End Get
        Set(ByVal Value As Boolean)
            Me._DrawGridsY = Value
            _CarSys.Refresh()
        End Set
    End Property

#End Region
#Region "Category(y axis), DisplayName(y DrawAxis)"

    Private _DrawAxisY As Boolean
    <DisplayName("y DrawAxis"), Category("y axis"), [Description]("")> Public Property DrawAxisY() As Boolean
        Get
            Return Me._DrawAxisY
        End Get
        Set(ByVal Value As Boolean)
            Me._DrawAxisY = Value
            _CarSys.Refresh()
        End Set
    End Property

#End Region
#Region "Category(y axis), DisplayName(y DrawScaling)"

    Private _DrawScalingY As Boolean
    <DisplayName("y DrawScaling"), Category("y axis"), [Description]("")> Public Property DrawScalingY() As Boolean
        Get
            Return Me._DrawScalingY
        End Get
        Set(ByVal Value As Boolean)
            Me._DrawScalingY = Value
            _CarSys.Refresh()
        End Set
    End Property
#End Region
#Region "Category(y axis), DisplayName(y DrawTicks)"
    Private _DrawTicksY As Boolean
    <DisplayName("y DrawTicks"), Category("y axis"), [Description]("")> Public Property DrawTicksY() As Boolean
        Get
            Return Me._DrawTicksY
        End Get
        Set(ByVal Value As Boolean)
            Me._DrawTicksY = Value
            _CarSys.Refresh()
        End Set
    End Property
#End Region
#Region "Category(y axis), DisplayName(y DrawMouseAxis)"
    Private _DrawMouseYaxis As Boolean
    <DisplayName("y DrawMouseAxis"), Category("y axis"), [Description]("")> Public Property DrawMouseYaxis() As Boolean
        Get
            Return Me._DrawMouseYaxis
        End Get
        Set(ByVal Value As Boolean)
            Me._DrawMouseYaxis = Value
            _CarSys.Refresh()
        End Set
    End Property
#End Region

    <DisplayName("DrawAll"), Category("Drawing"), [Description]("")> Public Property DrawAll() As Boolean
        Get
            ' Short-circuits on the first False flag, so DrawAll reads True only when all thirteen
            ' flags are True. For example, with only DrawTicksY off it reads False, and assigning
            ' False then clears every flag.
            Return Me.DrawAxisX AndAlso Me.DrawAxisY AndAlso Me.DrawGridsX AndAlso Me.DrawGridsY AndAlso Me.DrawMousePoint AndAlso Me.DrawMouseXaxis AndAlso Me.DrawMouseYaxis AndAlso Me.DrawPoints AndAlso Me.DrawRectangle AndAlso Me.DrawScalingX AndAlso Me.DrawScalingY AndAlso Me.DrawTicksX AndAlso Me.DrawTicksY
        End Get
        Set(ByVal Value As Boolean)
            ' Each line goes through the property setter, so one DrawAll assignment refreshes the
            ' control thirteen times here before the final call below.
            Me.DrawAxisX = Value
            Me.DrawAxisY = Value
            Me.DrawGridsX = Value
            Me.DrawGridsY = Value
            Me.DrawMousePoint = Value
            Me.DrawMouseXaxis = Value
            Me.DrawMouseYaxis = Value
            Me.DrawPoints = Value
            Me.DrawScalingX = Value
            Me.DrawScalingY = Value
            Me.DrawTicksX = Value
            Me.DrawTicksY = Value
            Me.DrawRectangle = Value
            ' This last refresh runs after every flag holds the new value.
            _CarSys.Refresh()
        End Set
    End Property
#Region "Category(Drawing)"
    ''' <summary>
    ''' The bitmap is kept only here. The setter passes the control nothing but ranges derived from
    ''' the bitmap's size.
    ''' </summary>
    Private _Image As Bitmap
    <Category("Drawing")> Public Property Image() As Bitmap
        Get
            Return Me._Image
        End Get
        Set(ByVal Value As Bitmap)
            Me._Image = Value
            ' Assigning Nothing clears the stored bitmap but leaves the control's ranges as they
            ' were. The refresh below still happens.
            If Not Value Is Nothing Then
                ' The ranges map to pixel indices. A 640×480 bitmap gives an x range of (0, 639)
                ' and a y range of (479, 0), with the y bounds passed in the opposite order to x.
                _CarSys.SetRangeX(New RangeF(0, Value.Width - 1))
                _CarSys.SetRangeY(New RangeF(Value.Height - 1, 0))
            End If
            _CarSys.Refresh()
        End Set
    End Property
    Private _DrawRectangle As Boolean
    <Category("Drawing")> Public Property DrawRectangle() As Boolean
        Get
            Return Me._DrawRectangle
        End Get
        Set(ByVal Value As Boolean)
            Me._DrawRectangle = Value
            _CarSys.Refresh()
        End Set
    End Property
    Private _DrawMousePoint As Boolean
    <Category("Drawing")> Public Property DrawMousePoint() As Boolean
        Get
            Return Me._DrawMousePoint
        End Get
        Set(ByVal Value As Boolean)
            Me._DrawMousePoint = Value
            _CarSys.Refresh()
        End Set
    End Property
    ''' <summary>
    ''' _DrawPath is the backing field of DrawPoints, and both DrawAll members use it through that
    ''' property.
    ''' </summary>
    Private _DrawPath As Boolean
    <Category("Drawing")> Public Property DrawPoints() As Boolean
        Get
            Return Me._DrawPath
        End Get
        Set(ByVal Value As Boolean)
            Me._DrawPath = Value
            _CarSys.Refresh()
        End Set
    End Property
#End Region


    ''' <summary>
    ''' A PropertyGrid shows this text next to the collapsed node, and the DebuggerDisplay attribute
    ''' uses it too.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Me._CarSys.ToString
    End Function

End Class
