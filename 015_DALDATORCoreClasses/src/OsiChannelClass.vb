''' <summary>
''' Layers X and Y offsets over the ranges stored by CarSystemClass: SetRangeX and SetRangeY
''' subtract the current shift before storing, and RangeX and RangeY add it back, so a stored X
''' range of 0 to 100 with a shift of 50 reads as 50 to 150. The effective X shift is the shadow
''' value when the history interval is positive and the shadow exceeds -1, otherwise the base value
''' from SetRangeXshift; both shift setters ignore Constants.OutOfRange. Shadow values are converted
''' with CInt. RangeXstartDate yields the default Date while RangeXcounted is set, and
''' RangeXstartDateBase bypasses that check.
''' </summary>
<System.Diagnostics.DebuggerNonUserCode()> _
Friend Class OsiChannelClass
	Inherits CarSystemClass

	Private _RangeXshift As Double

	Private _rangeXshiftShadow As Integer = -1

	Private _pointHistorySpan As Double = 0
	Public RangeXcounted As Boolean

	Private _RangeYshift As Double

	Public Overridable Sub SetRangeXshift(ByVal value As Double)
		If (value = Core.Helper.Constants.OutOfRange) Then Return
		Me._RangeXshift = value
	End Sub

	Public ReadOnly Property RangeXshift() As Double
		Get
			If Me.RangeXshiftShadow > -1 Then Return Me.RangeXshiftShadow
			Return Me._RangeXshift
		End Get
	End Property

	Public ReadOnly Property RangeXshiftBase() As Double
		Get
			Return Me._RangeXshift
		End Get
	End Property

	Public Property RangeXshiftShadow() As Double
		Get
			If (Me._pointHistorySpan <= 0) Then Return -1
			Return _rangeXshiftShadow
		End Get
		Set(ByVal value As Double)
			SetRangeXshiftShadow(value)
		End Set
	End Property

	Public Overridable Sub SetRangeXshiftShadow(ByVal value As Double)
		Me._rangeXshiftShadow = CInt(value)
	End Sub

	Public ReadOnly Property RangeXshiftShadowingRunning() As Boolean
		Get
			Return RangeXshiftShadow > -1
		End Get
	End Property

	Public ReadOnly Property RangeXshiftShadowingVisible() As Boolean
		Get
			Return PointHistoryVisible
		End Get
	End Property

	Public Property PointHistoryInterval() As Double
		Get
			Return _pointHistorySpan
		End Get
		Set(ByVal value As Double)
			SetPointHistoryInterval(value)
		End Set
	End Property

	Public ReadOnly Property PointHistoryVisible() As Boolean
		Get
			Return Me.PointHistoryInterval > 0
		End Get
	End Property

	Public Overridable Sub SetPointHistoryInterval(ByVal value As Double)
		Me._pointHistorySpan = value
	End Sub

	Public Overrides Function SetRangeX(ByVal value As Core.Structures.RangeF) As Boolean
		value = value.Shift(-Me.RangeXshift)
		Return MyBase.SetRangeX(value)
	End Function

	Public Overrides ReadOnly Property RangeX() As Core.Structures.RangeF
		Get
			Return MyBase.RangeX.Shift(Me.RangeXshift)
		End Get
	End Property

	Public Overrides ReadOnly Property RangeXstartDate() As Date
		Get
			If RangeXcounted Then Return Nothing
			Return MyBase.RangeXstartDate
		End Get
	End Property

	Public Overridable ReadOnly Property RangeXstartDateBase() As Date
		Get
			Return MyBase.RangeXstartDate
		End Get
	End Property

	Public Overridable Sub SetRangeYshift(ByVal value As Double)
		If (value = Core.Helper.Constants.OutOfRange) Then Return
		Me._RangeYshift = value
	End Sub

	Public ReadOnly Property RangeYshift() As Double
		Get
			Return Me._RangeYshift
		End Get
	End Property

	Public Overrides Function SetRangeY(ByVal value As Core.Structures.RangeF) As Boolean
		value = value.Shift(-RangeYshift)
		Return MyBase.SetRangeY(value)
	End Function

	Public Overrides ReadOnly Property RangeY() As Core.Structures.RangeF
		Get
			Return MyBase.RangeY.Shift(Me.RangeYshift)
		End Get
	End Property

End Class
