' Adds X and Y offsets to the ranges of CarSystemClass. Setters store a range shifted back by the
' offset, and getters shift it forward again, so callers work in shifted coordinates while the
' base keeps unshifted ones. With an X shift of 5, SetRangeX(10..20) stores 5..15 and RangeX
' returns 10..20. The X offset can be replaced by an integer shadow, but only while the point
' history interval is above zero. RangeXcounted makes RangeXstartDate report Date.MinValue.
Imports System.Drawing.Drawing2D
Imports DALDATOR.Framework.Core.Interfaces
Imports DALDATOR.Framework.Core.Interfaces.CarSystem
Imports System.ComponentModel
Imports DALDATOR.Framework.Core.Structures

Imports DALDATOR.Framework.Core.Helper

Namespace DALDATOR.Framework.Core.Classes
<DebuggerNonUserCode()> _
Friend Class OsiChannelClass
    Inherits CarSystemClass

#Region "Shadowing"

    Private _RangeXshift As Double

    ''' <summary>
    ''' A value of -1 marks "no shadow". Values are stored as Integer, so the shadow is always a
    ''' whole number.
    ''' </summary>
    Private _rangeXshiftShadow As Integer = -1

    ''' <summary>
    ''' entspricht einer vielzahl von Abfragen, die aber nicht nach außen
    ''' versendet werden
    ''' </summary>
    Private _pointHistorySpan As Double = 0

    Public RangeXcounted As Boolean

#End Region

    ''' <summary>
    ''' A value equal to Constants.OutOfRange is ignored and the previous shift is kept.
    ''' </summary>
    Public Overridable Sub SetRangeXshift(ByVal value As Double)

        If value = Constants.OutOfRange Then Exit Sub

        Me._RangeXshift = value

    End Sub

    ''' <summary>
    ''' während Runningstate wird immer die Shadow Property verwendet
    ''' </summary>
    Public ReadOnly Property RangeXshift() As Double
        Get
            ' The shadow wins at 0 or above. Because RangeXshiftShadow reports -1 whenever the
            ' history interval is 0 or less, a stored shadow takes effect only while history is
            ' on.
            If RangeXshiftShadow > -1 Then
                Return RangeXshiftShadow
            End If
            Return _RangeXshift
        End Get
    End Property

    Public ReadOnly Property RangeXshiftBase() As Double
        Get
            Return _RangeXshift
        End Get
    End Property

    Public Property RangeXshiftShadow() As Double
        Get
            If _pointHistorySpan <= 0 Then Return -1

            Return _rangeXshiftShadow
        End Get
        Set(ByVal value As Double)

            SetRangeXshiftShadow(value)

        End Set
    End Property

    Public Overridable Sub SetRangeXshiftShadow(ByVal value As Double)

        ' CInt rounds to the nearest even number at .5, so 2.5 is stored as 2 and 3.5 as 4.
        _rangeXshiftShadow = CInt(value)

    End Sub

    ''' <summary>
    ''' True only when the history interval is above zero and a shadow of 0 or more is stored.
    ''' </summary>
    Public ReadOnly Property RangeXshiftShadowingRunning() As Boolean
        Get
            Return RangeXshiftShadow > -1
        End Get
    End Property

    Public ReadOnly Property RangeXshiftShadowingVisible() As Boolean
        Get
            Return Me.PointHistoryVisible
        End Get
    End Property

    Public Property PointHistoryInterval As Double
        Get
            Return _pointHistorySpan
        End Get

        Set(ByVal value As Double)
            SetPointHistoryInterval(value)
        End Set
    End Property

    Public ReadOnly Property PointHistoryVisible As Boolean
        Get
            Return Me.PointHistoryInterval > 0
        End Get
    End Property


    Public Overridable Sub SetPointHistoryInterval(ByVal value As Double)

        Me._pointHistorySpan = value

    End Sub

    ''' <summary>
    ''' Both SetRangeX and RangeX read RangeXshift, so changing the shift or shadow between a set
    ''' and a get moves the reported range.
    ''' </summary>
    Public Overrides Function SetRangeX(ByVal value As RangeF) As Boolean

        ' shift rangeX nach oben anpassen
        value = value.Shift(-RangeXshift)

        Return (MyBase.SetRangeX(value))

    End Function

    Public Overrides ReadOnly Property RangeX() As RangeF
        Get

            Return MyBase.RangeX.Shift(RangeXshift)

        End Get
    End Property

    ''' <summary>
    ''' RangeXstartDateBase always gives the base date, whatever RangeXcounted is.
    ''' </summary>
    Public Overrides ReadOnly Property RangeXstartDate As Date

        Get

            ' muss auf alte Systemzeit zeigen = minvalue
            If RangeXcounted Then Return Date.MinValue

            Return MyBase.RangeXstartDate

        End Get
    End Property

    Public Overridable ReadOnly Property RangeXstartDateBase As Date

        Get

            Return MyBase.RangeXstartDate

        End Get
    End Property

    ''' <summary>
    ''' Follows the same OutOfRange rule as X, but Y has no shadow.
    ''' </summary>
    Public Overridable Sub SetRangeYshift(ByVal value As Double)

        If value = Constants.OutOfRange Then Exit Sub

        Me._RangeYshift = value

    End Sub

    Private _RangeYshift As Double

    Public ReadOnly Property RangeYshift() As Double
        Get
            Return Me._RangeYshift
        End Get
    End Property

    ''' <summary>
    ''' With a Y shift of 2, SetRangeY(0..10) stores -2..8 and RangeY returns 0..10.
    ''' </summary>
    Public Overrides Function SetRangeY(ByVal value As RangeF) As Boolean

        ' shift rangeY nach oben anpassen
        value = value.Shift(-RangeYshift)

        Return (MyBase.SetRangeY(value))

    End Function

    Public Overrides ReadOnly Property RangeY() As RangeF
        Get

            Return MyBase.RangeY.Shift(RangeYshift)

        End Get
    End Property

End Class
End Namespace
