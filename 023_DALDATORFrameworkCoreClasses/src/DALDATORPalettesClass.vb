' Keeps a fixed set of named color palettes and tracks which one is selected, raising a changed
' event whenever the selection or the user-defined palette's colors change. The constructor builds
' the palettes in a set order, with the USER palette last, and then selects the first one.
' Selection always goes through SelectPaletteByRef, which ends in PerformSelectedPaletteChanged. A
' User3ColorPaletteDialog supplies the USER palette's color array and is rebuilt after each time
' it is shown. When the selected palette reports its own disposal, that is forwarded as this
' object's disposed and changed events.
Option Explicit On
Option Strict On

Imports System.ComponentModel
Imports DALDATOR.Framework.Core.EventArgs
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.INTERFACEs

''' <summary>
''' ExpandableObjectConverter lets a property grid expand this object into its members, and the
''' debugger shows it through ToString.
''' </summary>
<DebuggerDisplay("{ToString}"), TypeConverter(GetType(ExpandableObjectConverter))>
Public Class DALDATORPalettesClass
	Inherits DALDATORBaseClassEx
	Implements IPalettes

#Region "EVENTs"

	''' <summary>
	''' Raised when the selected palette has changed.
	''' </summary>
	Public Event _ESelectedPaletteChanged As IPalettesEvents._ESelectedPaletteChangedEventHandler Implements IPalettesEvents._ESelectedPaletteChanged

	''' <summary>
	''' You could use OnSelectedPaletteChanged() to RaiseEvent _ESelectedPaletteChanged with ByVal e As PaletteChangedEventArgs if something changed.
	''' </summary>
	Public Overridable Sub OnSelectedPaletteChanged(ByVal e As PaletteChangedEventArgs) Implements IPalettesEvents.OnSelectedPaletteChanged
		RaiseEvent _ESelectedPaletteChanged(Me, e)
	End Sub

	''' <summary>
	''' Raised when the selected palette has been disposed.
	''' </summary>
	Public Event _ESelectedPaletteDisposed As IPaletteEvents._EDisposedEventHandler Implements IPaletteEvents._EDisposed

#End Region ' EVENTs

#Region "Event-Trigger"

	''' <summary>
	''' You could use OnDisposed() To RaiseEvent _ESelectedPaletteDisposed With ByVal e As PaletteChangedEventArgs if something changed.
	''' </summary>
	Public Overridable Sub OnDisposed(e As PaletteChangedEventArgs) Implements IPaletteEvents.OnDisposed
		RaiseEvent _ESelectedPaletteDisposed(Me, e)
	End Sub

#End Region ' -Event-Trigger


	''' <summary>
	''' Because this field is WithEvents, assigning a new palette moves the _EDisposed handler below
	''' to that palette.
	''' </summary>
	Private WithEvents _vSelected_DALDATORPaletteClass1 As DALDATORPaletteClass

	''' <summary>
	''' The disposal is forwarded first as this object's disposed event, then as a selection change,
	''' using the same event args.
	''' </summary>
	Private Sub _vDALDATORPaletteClass1__EDisposed(sender As Object, e As PaletteChangedEventArgs) Handles _vSelected_DALDATORPaletteClass1._EDisposed

		OnDisposed(e)
		OnSelectedPaletteChanged(e)

	End Sub

	Public Sub SetPalettesImpl(vPalettesImpl As IPalettes) Implements IPalettes.SetPalettesImpl
	End Sub

	''' <summary>
	''' Every palette is kept here; the color-change handler for the dialog assumes the last element
	''' is the USER palette.
	''' </summary>
	Dim _vArrayOfPalette() As IPalette
	''' <summary>
	''' The caller's array is stored by reference, not copied, so later changes to it show through
	''' Palettes and Palette.
	''' </summary>
	Public Overridable Sub SetPalettes(vPalettes() As IPalette) Implements IPalettes.SetPalettes

		_vArrayOfPalette = vPalettes

	End Sub

	Public Overridable Sub SelectPaletteByRef(vPaletteImpl As IPalette) Implements IPalettes.SelectPaletteByRef

		' Nothing, disposed or already-selected palettes are ignored, so reselecting the current
		' palette raises no event.
		If vPaletteImpl Is Nothing Then Exit Sub
		If vPaletteImpl.IsDisposed Then Exit Sub
		If vPaletteImpl Is _vSelected_DALDATORPaletteClass1 Then Exit Sub

		' Only a palette with no image gets its colors reloaded: inversion is cleared and the
		' array is rebuilt from the Palettes value that matches its Name.
		If BitmapEx.IsEmptyOrNull(vPaletteImpl.Image) Then

			vPaletteImpl.SetInverted(False)
			vPaletteImpl.SetColorByteArray(CType(Basics.GetEnumFromName(vPaletteImpl.Name, GetType(Palettes)), Palettes), vPaletteImpl.ColorByteArray)

		End If

		' Only DALDATORPaletteClass instances can be selected; any other IPalette fails this
		' cast with an InvalidCastException.
		_vSelected_DALDATORPaletteClass1 = CType(vPaletteImpl, DALDATORPaletteClass)

		' Setting the field first matters, because PerformSelectedPaletteChanged reads the
		' selection it has just stored.
		PerformSelectedPaletteChanged()

	End Sub

	Public Sub SelectNextPalette() Implements IPalettes.SelectNextPalette

		' The selected palette's name is turned into its enum value, moved one step forward, and
		' then looked up again by name.
		Dim vEnum As Palettes = CType(Basics.GetEnumFromName(SelectedPalette.Name, GetType(Palettes)), Palettes)
		vEnum = CType(vEnum + 1, Palettes)
		vEnum = CType(Basics.GetEnumFromName(vEnum.ToString(), GetType(Palettes)), Palettes)
		' When the lookup gives -1, the cycle wraps back to enum value 0.
		If CInt(vEnum) = -1 Then vEnum = CType(0, Palettes)
		SelectPaletteByName(vEnum)

	End Sub

	Public Overridable Sub SelectPaletteByName(vPaletteName As DALDATOR.Core.Enums.Palettes) Implements IPalettes.SelectPaletteByName

		' NOTE: Get Reference to Selected Palette
		For Each vPalette In Palettes

			' The match is on the palette's Name string. If no palette matches, nothing is
			' selected and no event is raised.
			If vPalette.Name = vPaletteName.ToString Then

				SelectPaletteByRef(vPalette)

				Exit Sub

			End If

		Next

	End Sub


#Region "User3ColorPaletteDialog"

	''' <summary>
	''' Assigning a new dialog to this WithEvents field moves the _EColorByteArrayChanged handler to
	''' that new instance.
	''' </summary>
	Private WithEvents _vUser3ColorPaletteDialog As User3ColorPaletteDialog
	Private WithEvents _vUser3ColorPalette As IPalette

	Public Function ShowUser3ColorPaletteDialog() As System.Windows.Forms.DialogResult Implements IPalettes.ShowUser3ColorPaletteDialog

		' The current data is saved before the dialog opens, so Cancel can restore it after any
		' edits made in the dialog.
		Dim vCurrentUser3ColorPaletteData As DALDATOR.Core.Structures.User3ColorPaletteData = _vUser3ColorPaletteDialog.User3ColorPalette.User3ColorPaletteData

		Dim vUser3ColorPaletteData As New DALDATOR.Core.Structures.User3ColorPaletteData

		Dim vDialogResult As System.Windows.Forms.DialogResult = _vUser3ColorPaletteDialog.ShowDialog()
		Dim vNewUser3ColorPaletteData As DALDATOR.Core.Structures.User3ColorPaletteData = _vUser3ColorPaletteDialog.User3ColorPalette.User3ColorPaletteData
		' After the modal dialog closes, it is disposed and a fresh one is created. The chosen
		' data is then written into the new instance.
		_vUser3ColorPaletteDialog.Dispose()
		CreateUser3ColorPaletteDialog()

		Select Case vDialogResult

			Case System.Windows.Forms.DialogResult.OK
				vUser3ColorPaletteData = vNewUser3ColorPaletteData

			Case System.Windows.Forms.DialogResult.Cancel
				vUser3ColorPaletteData = vCurrentUser3ColorPaletteData

		End Select

		' The data goes into the new dialog's palette, so the User3ColorPalette property reports
		' the accepted or restored values.
		_vUser3ColorPaletteDialog.User3ColorPalette.SetUser3ColorPaletteData(vUser3ColorPaletteData)

		Return vDialogResult

	End Function

	Protected Overridable Sub CreateUser3ColorPaletteDialog()

		' A dialog is created only when there is none or the current one is disposed, so repeat
		' calls keep a live dialog.
		If _vUser3ColorPaletteDialog IsNot Nothing Then
			If Not _vUser3ColorPaletteDialog.IsDisposed Then Exit Sub
		End If

		_vUser3ColorPaletteDialog = New User3ColorPaletteDialog()

	End Sub

	Private Sub _vUser3ColorPaletteDialog__EColorByteArrayChanged(sender As Object, e As System.EventArgs) Handles _vUser3ColorPaletteDialog._EColorByteArrayChanged

		Dim User3Palette As Byte(,) = _vUser3ColorPaletteDialog.ColorByteArray

		' The dialog's color array is copied into the last palette as the USER palette. This
		' relies on the constructor's order.
		CType(_vArrayOfPalette(_vArrayOfPalette.Length - 1), DALDATORPaletteClass).SetColorByteArray(DALDATOR.Core.Enums.Palettes.USER, User3Palette)

		PerformSelectedPaletteChanged()

	End Sub

	Public Sub PerformSelectedPaletteChanged() Implements IPalettes.PerformSelectedPaletteChanged

		' When USER is selected, the current dialog data is saved as a string on that palette
		' before listeners are notified. There must be a selected palette at this point.
		If _vSelected_DALDATORPaletteClass1.Name = DALDATOR.Core.Enums.Palettes.USER.ToString() Then _
																														 _vSelected_DALDATORPaletteClass1._vUser3ColorPaletteDataString = _vUser3ColorPaletteDialog.User3ColorPalette.User3ColorPaletteData.ToString()

		OnSelectedPaletteChanged(New PaletteChangedEventArgs(_vSelected_DALDATORPaletteClass1))

	End Sub


#End Region ' -User3ColorPaletteDialog


	Public Sub New()

		' The dialog must exist before the list is built, because the USER palette takes its
		' starting colors from it.
		MyBase.New(True)

		CreateUser3ColorPaletteDialog()

		Dim vListOfPalettes As New List(Of DALDATORPaletteClass)

		vListOfPalettes.Add(New DALDATORPaletteClass(DALDATOR.Core.Enums.Palettes.Brightness, Basics.BRIGHTNESS))
		vListOfPalettes.Add(New DALDATORPaletteClass(DALDATOR.Core.Enums.Palettes.Fine, Basics.FINE))
		vListOfPalettes.Add(New DALDATORPaletteClass(DALDATOR.Core.Enums.Palettes.Fire, Basics.FIRE))
		vListOfPalettes.Add(New DALDATORPaletteClass(DALDATOR.Core.Enums.Palettes.Grayscale, Basics.GRAYSCALE))
		vListOfPalettes.Add(New DALDATORPaletteClass(DALDATOR.Core.Enums.Palettes.GreyRai2, Basics.GREYRAI2))
		vListOfPalettes.Add(New DALDATORPaletteClass(DALDATOR.Core.Enums.Palettes.GreyRai3, Basics.GREYRAI3))
		vListOfPalettes.Add(New DALDATORPaletteClass(DALDATOR.Core.Enums.Palettes.GreyRai4, Basics.GREYRAI4))
		vListOfPalettes.Add(New DALDATORPaletteClass(DALDATOR.Core.Enums.Palettes.HotIron, Basics.HOTIRON))
		vListOfPalettes.Add(New DALDATORPaletteClass(DALDATOR.Core.Enums.Palettes.HotIron2, Basics.HOTIRON2))
		vListOfPalettes.Add(New DALDATORPaletteClass(DALDATOR.Core.Enums.Palettes.HotMetal, Basics.HOTMETAL))
		vListOfPalettes.Add(New DALDATORPaletteClass(DALDATOR.Core.Enums.Palettes.Medical1, Basics.MEDICAL1))
		vListOfPalettes.Add(New DALDATORPaletteClass(DALDATOR.Core.Enums.Palettes.MikroScan, Basics.MIKROSCAN))
		vListOfPalettes.Add(New DALDATORPaletteClass(DALDATOR.Core.Enums.Palettes.Prism2, Basics.PRISM2))
		vListOfPalettes.Add(New DALDATORPaletteClass(DALDATOR.Core.Enums.Palettes.Rain, Basics.RAIN))
		vListOfPalettes.Add(New DALDATORPaletteClass(DALDATOR.Core.Enums.Palettes.Rain7200, Basics.RAIN7200))
		vListOfPalettes.Add(New DALDATORPaletteClass(DALDATOR.Core.Enums.Palettes.Rainbow, Basics.RAINBOW))
		vListOfPalettes.Add(New DALDATORPaletteClass(DALDATOR.Core.Enums.Palettes.Saturn, Basics.SATURN))
		vListOfPalettes.Add(New DALDATORPaletteClass(DALDATOR.Core.Enums.Palettes.Shine, Basics.SHINE))
		' USER is added last; the dialog's change handler finds it through the array's final
		' index.
		vListOfPalettes.Add(New DALDATORPaletteClass(DALDATOR.Core.Enums.Palettes.USER, _vUser3ColorPaletteDialog.ColorByteArray))

		_vArrayOfPalette = vListOfPalettes.ToArray()

		vListOfPalettes = Nothing

		' Selecting the first palette here means SelectedPalette is set as soon as construction
		' ends.
		SelectPaletteByRef(_vArrayOfPalette(0))

	End Sub

	Public Overrides Sub Dispose()

		If IsDisposed Then Exit Sub

		' Each stored palette is disposed before the array reference is cleared. After that the
		' selected palette and the dialog are disposed, then the base class.
		For vCounter As Integer = 0 To _vArrayOfPalette.Length - 1
			_vArrayOfPalette(vCounter).Dispose()
		Next

		_vArrayOfPalette = Nothing

		_vSelected_DALDATORPaletteClass1.Dispose()
		_vUser3ColorPaletteDialog.Dispose()

		MyBase.Dispose()

	End Sub

#Region "INTERFACE"

	Public ReadOnly Property PalettesImpl As IPalettes Implements IPalettes.PalettesImpl
		Get
			Return Me
		End Get
	End Property

	Public ReadOnly Property Palette(vIndex As Integer) As IPalette Implements IPalettes.Palette
		Get
			' An index outside the array throws IndexOutOfRangeException.
			Return _vArrayOfPalette(vIndex)
		End Get
	End Property

	Public Overridable ReadOnly Property Palettes As IPalette() Implements IPalettes.Palettes
		Get
			' This returns the internal array itself, so changes to its elements affect this
			' object directly.
			Return _vArrayOfPalette
		End Get
	End Property

	Public ReadOnly Property SelectedPalette As IPalette Implements IPalettes.SelectedPalette
		Get
			Return _vSelected_DALDATORPaletteClass1
		End Get
	End Property

	''' <summary>
	''' This hides the base member so that the interface's IsDisposed reads the base class state.
	''' </summary>
	Public Overloads ReadOnly Property IsDisposed As Boolean Implements IPalettes.IsDisposed
		Get
			Return MyBase.IsDisposed
		End Get
	End Property

	Public ReadOnly Property User3ColorPalette As IUser3ColorPalette Implements IPalettes.User3ColorPalette
		Get
			Return _vUser3ColorPaletteDialog.User3ColorPalette
		End Get
	End Property

#End Region ' -INTERFACE


	Public Overrides Function ToString() As String

		Return MyBase.ToString()

	End Function

End Class
