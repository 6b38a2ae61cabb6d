' Gives each base-class instance a unique name in a shared list, tracks the object whose type
' drives that name, and adds error recording on top. A constructor or SetDerivedClass stores the
' derived object, SetClassType asks GetNextAvailableClassName for a free name, and SetClassName
' either replaces the old entry in ListOfNames or appends a new one; Dispose removes it again.
' DALDATORErrorClass sends exceptions from naming to SetError, which stores one error per instance
' and either raises _EError or throws. ErrorEventArgs hands an IError to _EError handlers.
Imports System.ComponentModel


Namespace Classes

#Region "DALDATORBaseClass"

#Region "DALDATORClassInfo"
	''' <summary>
	''' Derived Class must call
	''' </summary>
	<Serializable()> _
	<TypeConverter(GetType(ExpandableObjectConverter))> _
	<DebuggerDisplay("{ToString}")> _
	Public Class DALDATORClassInfo
		Inherits DALDATORDisposableEx
		Implements INTERFACEs.IClassInfo
		''' <summary>
		''' Set to the list count when this instance first adds its name, so the third name
		''' registered gets 3; it is the first number in every log prefix.
		''' </summary>
		Private CurInstanceNumber As Integer
		''' <summary>
		''' Shared by all instances of every derived type; each registered name has one entry, and
		''' whichever constructor runs first creates the list.
		''' </summary>
		Friend Shared ListOfNames As List(Of String)
		Private _vClassName As String
		Private _vClassType As System.Type
		Private _vIsDisposed As Boolean
		Private _vReTyped As Boolean
		''' <summary>
		''' Suffix for the next "Renamed" log line, set when the derived object is replaced after a
		''' type already exists; SetClassName clears it after renaming.
		''' </summary>
		Private _vMoreInfo4Renamed As String
		Private _vDerivedClass As Object
#Region "Constructor"

		''' <summary>
		''' With vInheriting True the instance itself is the derived class, so its own runtime type
		''' names it; with False, naming waits for a later SetDerivedClass call.
		''' </summary>
		Protected Friend Sub New(ByVal vInheriting As Boolean)
			If Debug.Enabled_BaseClass Then
				Debug.WriteLine(Me, Space(1))
				Debug.WriteLine(Me, "CreatingBase...")
			End If
			If ListOfNames Is Nothing Then
				ListOfNames = New List(Of String)
			End If
			If vInheriting Then
				SetDerivedClass(Me)
			End If
		End Sub

		''' <summary>
		''' The passed IBaseClassEx object, not this instance, supplies the type that names this
		''' instance.
		''' </summary>
		Protected Friend Sub New(ByVal vToImplementedDerivedClass As INTERFACEs.IBaseClassEx)
			If Debug.Enabled_BaseClass Then
				Debug.WriteLine(Me, Space(1))
				Debug.WriteLine(Me, "CreatingBase...")
			End If
			If ListOfNames Is Nothing Then
				ListOfNames = New List(Of String)
			End If
			SetDerivedClass(vToImplementedDerivedClass)
		End Sub

#End Region 'Constructor

#Region "ClassName/Instance/Type"
		''' <summary>
		''' A new object with the same type name as the current one is ignored. Otherwise it is
		''' stored and, if it is not Nothing, SetClassType renames. For example, a first Foo object
		''' gives ClassType Nothing, so no marker is set, and the name becomes "Foo1". Passing
		''' Nothing only clears the reference and keeps the name and type, which is how Dispose uses
		''' it.
		''' </summary>
		Protected Friend Overridable Sub SetDerivedClass(ByVal value As Object) _
			Implements INTERFACEs.IDerivedClass.SetDerivedClass
			If (Not value Is Nothing) AndAlso (Not DerivedClass Is Nothing) _
					AndAlso DALDATORBaseClass.Equals(DerivedClass.GetType.Name, value.GetType.Name) Then
				Return
			End If
			_vDerivedClass = value
			If Not (value Is Nothing) Then
				' A type that already exists means the derived object replaced another one, so the
				' rename log is marked.
				If (Not ClassType Is Nothing) Then
					_vMoreInfo4Renamed = " <DerivedClassChanged>"
				End If
				SetClassType(value.GetType)
			End If
		End Sub

		''' <summary>
		''' Compares the type name of the derived object with the type name of its helper object.
		''' Inherited means the names are equal; implemented means they differ. Ex calls look only
		''' at IBaseClassEx.BaseClassEx, and plain calls only at IBaseClass.BaseClass. The result is
		''' False when disposed, when there is no derived object, when the interface is missing, or
		''' when the helper is Nothing.
		''' </summary>
		Private Function TestInhImpl(ByVal vReturnEx As Boolean, ByVal vReturnIsInherited As Boolean, ByVal vReturnIsImplemented As Boolean) As Boolean
			Dim tReturn As Boolean = True
			Dim tFct As Boolean = False
			If IsDisposed Then
				Return False
			End If
			Dim tCl As Object = Me.DerivedClass
			If tCl Is Nothing Then
				Return False
			End If
			Dim tMyTyp As Type = tCl.GetType
			' The empty first branch lets plain calls fall through to the IBaseClass check below;
			' Ex calls return inside the IBaseClassEx branch.
			If Not vReturnEx Then
			ElseIf vReturnEx = tReturn Then
				If TypeOf (tCl) Is INTERFACEs.IBaseClassEx Then
					With CType(tCl, INTERFACEs.IBaseClassEx)
						If (Not .BaseClassEx Is Nothing) Then
							Dim tBType As Type = .BaseClassEx.GetType
							If vReturnIsInherited Then
								tFct = tBType.Name = tMyTyp.Name
							ElseIf vReturnIsImplemented Then
								tFct = tBType.Name <> tMyTyp.Name
							End If
						End If
					End With
				End If
				Return tFct
			Else
				Return tFct
			End If

			If TypeOf (tCl) Is INTERFACEs.IBaseClass Then
				With CType(tCl, INTERFACEs.IBaseClass)
					If (Not .BaseClass Is Nothing) Then

						Dim tBType As Type = .BaseClass.GetType
						If vReturnIsInherited Then
							tFct = tBType.Name = tMyTyp.Name
						ElseIf vReturnIsImplemented Then
							tFct = tBType.Name <> tMyTyp.Name
						End If
					End If
				End With
			Else

			End If
			Return tFct
		End Function

		''' <summary>
		''' Nothing and an unchanged type name are ignored. The new name is computed before
		''' _vClassType changes. _vReTyped is set only when an earlier type is replaced, so the log
		''' says "ReTyped" instead of "Renamed". The flag is reset whether SetClassName succeeds or
		''' throws.
		''' </summary>
		Protected Friend Overridable Sub SetClassType(ByVal value As Type) Implements INTERFACEs.IClassInfoFunction.SetClassType
			If value Is Nothing Then Return
			' The type check compares against value.Name, so the early return depends on the
			' type's own name.
			If (Not ClassType Is Nothing) AndAlso ClassType.Name = value.Name Then
				Return
			End If
			Dim tNewClassName As String = Nothing
			tNewClassName = GetNextAvailableClassName(value)
			If (Not _vClassType Is Nothing) AndAlso (Not value Is Nothing) Then

				_vReTyped = True
			End If
			_vClassType = value
			Try
				SetClassName(tNewClassName)
				_vReTyped = False
			Catch ex As Exception
				_vReTyped = False
				ExceptionEx.Throw(ex)
			End Try
		End Sub

		''' <summary>
		''' Appends a counter to the type name, starting at 1, and returns the first result that is
		''' not in the list, ignoring case. With "Foo1" and "foo2" listed, 1 and 2 match and "Foo3"
		''' is returned. A Nothing or empty list gives "Foo1". Any exception, such as a Nothing type
		''' or a counter that overflows, is returned as its message in place of a name.
		''' </summary>
		Public Shared Function GetNextAvailableClassName(ByVal vType As Type) As String
			Try
				Dim tReturn As String = vType.Name
				Dim tOk As Boolean = True
				If (ListOfNames Is Nothing) OrElse (ListOfNames.Count = 0) Then
					'allready set
					tReturn &= "1"
				ElseIf (Not ListOfNames Is Nothing) AndAlso (ListOfNames.Count > 0) Then
					Dim i As Integer = 1
					Do
						tReturn = vType.Name & CStr(i)
						Dim tErrName As String = tReturn.ToLower
						tOk = False
						For Each tNAme As String In ListOfNames
							If tNAme.ToLower = tErrName Then
								tOk = True
								Exit For
							End If
						Next
						If Not tOk Then
							Exit Do
						End If
						i = i + 1
					Loop While i <= Integer.MaxValue
				End If
				Return tReturn
			Catch ex As Exception
				Return ex.Message
			End Try
		End Function

		''' <summary>
		''' Loops until the value differs from every listed name (checked with case), adding
		''' "_BadName" on each clash: a taken "Foo1" becomes "Foo1_BadName", and then
		''' "Foo1_BadName_BadName" if that is taken too. Nothing or empty input becomes
		''' "null_BadName". An unchanged name returns at once. Exceptions go to
		''' Basics.HandleException rather than to the caller.
		''' </summary>
		Public Overridable Sub SetClassName(ByVal value As String) Implements DALDATOR.Core.INTERFACEs.IClassInfoFunction.SetClassName
			Try
				Dim tNewListOfNames As List(Of String)
				While True
					If ClassName = value Then
						Return
					End If
					' The duplicate scan runs over a fresh copy of the shared list on each pass.
					tNewListOfNames = New List(Of String)
					tNewListOfNames.AddRange(ListOfNames)
					' In design mode the uniqueness check is skipped and the value is used as
					' given.
					If Basics.IsDesignMode_() Then
						Exit While
					End If
					For Each tName As String In tNewListOfNames
						If tName = value Then
							If String.IsNullOrEmpty(value) Then
								value = "null"
							End If
							value &= "_BadName"
							' Restarts the loop so the suffixed value is checked again, first
							' against the current name.
							GoTo Continue_
						End If
					Next
					Exit While
Continue_:
				End While
				' A rename replaces the old entry in place, so the list count and
				' CurInstanceNumber stay the same.
				For i As Integer = 0 To tNewListOfNames.Count - 1
					If ListOfNames(i) = _vClassName Then
						ListOfNames(i) = value
						_vClassName = value
						If Debug.Enabled_BaseClass Then
							If _vReTyped Then
								DoWriteLine("ReTyped")
							Else
								DoWriteLine("Renamed" & _vMoreInfo4Renamed)
							End If
						End If
						_vMoreInfo4Renamed = Nothing
					End If
				Next
				' First naming: the name is appended, and its new position becomes the instance
				' number.
				If String.IsNullOrEmpty(_vClassName) Then
					ListOfNames.Add(value)
					_vClassName = value
					CurInstanceNumber = ListOfNames.Count
					' For UI objects the derived object is cast to Control and its Name is kept
					' equal to ClassName, so that cast needs a Control.
					If Me.IsBaseUI AndAlso ((CType(Me.DerivedClass, Control).Name <> Me.ClassName)) Then
						CType(Me.DerivedClass, Control).Name = Me.ClassName
					End If
					If Debug.Enabled_BaseClass Then
						DoWriteLine("Base Created")
					End If
				End If
			Catch ex As Exception
				Basics.HandleException(Me, New ExConsoleException(ex))
			End Try
		End Sub

		Public Overridable ReadOnly Property ClassName() As String _
			Implements INTERFACEs.IClassInfo.ClassName
			Get
				Return _vClassName
			End Get
		End Property

		Public Overridable ReadOnly Property ClassType() As System.Type _
			Implements INTERFACEs.IClassInfo.ClassType
			Get
				Return _vClassType
			End Get
		End Property

		Public Overridable ReadOnly Property DerivedClass() As Object _
			Implements INTERFACEs.IClassInfo.DerivedClass
			Get
				Return _vDerivedClass
			End Get
		End Property

		''' <summary>
		''' Plain variants check IBaseClass; the Ex variants below check IBaseClassEx.
		''' </summary>
		Protected Friend Overridable ReadOnly Property IsInherited() As Boolean _
			Implements INTERFACEs.IClassInfoFunction.IsInherited
			Get
				Return Me.TestInhImpl(False, True, False)

			End Get
		End Property

		Protected Friend Overridable ReadOnly Property IsImplemented() As Boolean _
			Implements INTERFACEs.IClassInfoFunction.IsImplemented
			Get
				Return Me.TestInhImpl(False, False, True)
			End Get
		End Property

		Protected Friend Overridable ReadOnly Property IsImplementedEx() As Boolean _
					Implements INTERFACEs.IClassInfoFunction.IsImplementedEx
			Get
				Return Me.TestInhImpl(True, False, True)

			End Get
		End Property

		Protected Friend Overridable ReadOnly Property IsInheritedEx() As Boolean _
						Implements INTERFACEs.IClassInfoFunction.IsInheritedEx
			Get
				Return Me.TestInhImpl(True, True, False)

			End Get
		End Property

		''' <summary>
		''' Also True when DerivedClass is Nothing, because neither type test can match.
		''' </summary>
		Public Overridable ReadOnly Property IsBaseClass() As Boolean _
			Implements INTERFACEs.IClassInfo.IsBaseClass
			Get
				Return Not (Me.IsBaseUserControl OrElse Me.IsBaseForm)
			End Get
		End Property

		''' <summary>
		''' Without a match the getter reaches its end and returns False, the Boolean default.
		''' </summary>
		Public Overridable ReadOnly Property IsBaseUserControl() As Boolean _
			Implements INTERFACEs.IClassInfo.IsBaseUserControl
			Get
				If TypeOf (Me.DerivedClass) Is INTERFACEs.IBaseUserControl Then
					Return True
				End If
			End Get
		End Property

		Public Overridable ReadOnly Property IsBaseForm() As Boolean _
			Implements INTERFACEs.IClassInfo.IsBaseForm
			Get
				If TypeOf (Me.DerivedClass) Is INTERFACEs.IBaseForm Then
					Return True
				End If
			End Get
		End Property

		''' <summary>
		''' User controls and forms count as UI, as does any other object implementing IBaseUI.
		''' </summary>
		Public Overridable ReadOnly Property IsBaseUI() As Boolean _
			Implements INTERFACEs.IClassInfo.IsBaseUI
			Get
				If Me.IsBaseUserControl OrElse Me.IsBaseForm Then
					Return True
				ElseIf TypeOf (Me.DerivedClass) Is INTERFACEs.IBaseUI Then
					Return True
				Else
					Return False
				End If
			End Get
		End Property

#End Region 'ClassName/Instance/Type

		''' <summary>
		''' Shadows the base property so that it can be declared Overridable, and reads the base
		''' value.
		''' </summary>
		Public Overridable Shadows ReadOnly Property IsDisposed() As Boolean
			Get
				Return MyBase.IsDisposed
			End Get
		End Property

		''' <summary>
		''' Removes this instance's name from the shared list, clears the derived object, and then
		''' disposes the base. The log line is written only if the name was found.
		''' </summary>
		Public Overrides Sub Dispose()
			If Me.IsDisposed Then
				Return
			End If
			Dim tOk As Boolean = False
			For Each tn As String In ListOfNames
				If tn = _vClassName Then
					' Exit For must follow right after Remove, because enumerating a List further
					' after changing it throws InvalidOperationException.
					ListOfNames.Remove(tn)
					SetDerivedClass(Nothing)
					tOk = True
					Exit For
				End If
			Next
			MyBase.Dispose()
			If Debug.Enabled_BaseClass Then
				'SHARED bzw gleichzeitiger Zugriff ist NICHTOK
				If tOk Then
					DoWriteLine("BaseClass Deleted")
				End If
			End If
		End Sub

#Region "WriteLine/Sampling"

		''' <summary>
		''' Writes a banner at most once every 3 seconds and returns True when it does. The first
		''' call always writes, because _vSamplingTime starts at DateTime.MinValue.
		''' </summary>
		Public Overridable Function WriteLineSampling(ByVal vEvent As String, ByVal vTypeNameAsMark As String) As Boolean
			If _vSamplingTime < Now Then
				_vSamplingTime = Now.AddMilliseconds(3000)
				WriteLine(" ")
				WriteLine("***** SAMPLING *****" & vEvent)
				WriteLine(" ")
				Return True
			End If
			Return False
		End Function

		Public Overridable Sub WriteLine(ByVal vEvent As String)
			DoWriteLine(vEvent)
		End Sub

		''' <summary>
		''' Fits the event text to exactly 60 characters and fills the template, giving a line like
		''' "{003-005} Renamed&lt;padding&gt; :: &lt;derived ToString&gt;". A 70-character event
		''' keeps its first 56 characters plus "... ". After a "BaseClass Deleted" event that leaves
		''' the list empty, a second "no instance found" line is written; clearing vEvent ends the
		''' loop on the next pass.
		''' </summary>
		Private Sub DoWriteLine(ByVal vEvent As String)
			If String.IsNullOrEmpty(vEvent) Then
				Return
			End If

			Dim tText As String = Nothing
			tText = "{InstaceCount} &Event :: &MoreInfoAboutEvent"
			Const tMinLen As Integer = 60
			Dim tEventLen As Integer = vEvent.Length
			If tMinLen > tEventLen Then
				vEvent &= Space(tMinLen - tEventLen)
			End If
			If tMinLen < tEventLen Then
				vEvent = Mid(vEvent, 1, tMinLen - 4) & "... "
			End If

			tText = tText.Replace("&Event", vEvent)
			If Me.DerivedClass IsNot Nothing Then
				tText = tText.Replace("&MoreInfoAboutEvent", Me.DerivedClass.ToString)
			Else
				tText = tText.Replace("&MoreInfoAboutEvent", ToString)
			End If
			' The braces stay in place; only the word inside them becomes instance number and list
			' count, each padded to three digits.
			tText = tText.Replace("InstaceCount", Me.CurInstanceNumber.ToString("000") & "-" & Me.ListOfNames.Count.ToString("000"))
			While True
				Debug.WriteLine(Me, tText)
				If String.IsNullOrEmpty(vEvent) OrElse (Not vEvent.StartsWith("BaseClass Deleted")) Then
					Exit While
				End If
				If Me.ListOfNames.Count = 0 Then
					tText = "{" & Me.CurInstanceNumber.ToString("000") & "-" & Me.ListOfNames.Count.ToString("000") & "} no instance found"
					vEvent = ""
				Else
					Exit While
				End If
			End While
		End Sub
		''' <summary>
		''' The earliest time at which WriteLineSampling may write its next banner.
		''' </summary>
		Dim _vSamplingTime As DateTime

#End Region 'WriteLine/Sampling

	End Class
#End Region 'DALDATORClassInfo

#Region "DALDATORErrorClass"

	''' <summary>
	''' Adds one stored error per instance to the naming base. Both constructors turn on message-box
	''' mode, so SetError raises _EError instead of throwing a plain Exception.
	''' </summary>
	<Serializable()> _
	<TypeConverter(GetType(ExpandableObjectConverter))> _
	<DebuggerDisplay("{ToString}")> _
	Public Class DALDATORErrorClass
		Inherits DALDATORClassInfo
		Implements INTERFACEs.IError

#Region "Constructor"

		''' <summary>
		''' Message-box mode is turned on only after the base constructor has run, so any SetError
		''' call during base naming still sees it off and throws.
		''' </summary>
		Protected Friend Sub New(ByVal vInheriting As Boolean)
			MyBase.New(vInheriting)
			Me.EnableErrorMessageBox()
		End Sub

		Protected Friend Sub New(ByVal vToImplementedDerivedClass As INTERFACEs.IBaseClassEx)
			MyBase.New(vToImplementedDerivedClass)
			Me.EnableErrorMessageBox()
		End Sub

#End Region 'Constructor

		''' <summary>
		''' ist nur automatisch und internal
		''' </summary>
		Public Overrides Sub SetClassName(ByVal vNewClassName As String)
			Try
				MyBase.SetClassName(vNewClassName)
			Catch ex As Exception
				Me.SetError(ex)
			End Try
		End Sub

		''' <summary>
		''' ist nur automatisch und internal
		''' </summary>
		Protected Friend Overrides Sub SetClassType(ByVal value As System.Type)
			Try
				MyBase.SetClassType(value)
			Catch ex As Exception
				Me.SetError(ex)
			End Try
		End Sub

		Protected Friend Overridable Sub SetErrorImpl(ByVal value As INTERFACEs.IError) Implements INTERFACEs.IErrorFunction.SetErrorImpl

		End Sub

		''' <summary>
		''' im IsDebug... Kann Throw ExTestException geworfen oder mit Application_TestException abgefangen werden
		''' </summary>
		Public Sub ThrowTestException() Implements DALDATOR.Core.INTERFACEs.IErrorFunction.ThrowTestException
			Dim ex As Exception = New ExTestException()
			ExceptionEx.Throw(ex)
		End Sub


#Region "_Error"

		''' <summary>
		''' Nothing is ignored. ThreadAbortException is rethrown as is, or dropped when
		''' vThrowException is False. ExErrorException and InvalidCastException are not stored. Any
		''' other exception is stored and then either raises _EError or, with message-box mode off,
		''' is logged and thrown as a plain Exception. In every branch that goes on, vThrowException
		''' True then throws an ExErrorException carrying the stored message, which is the earlier
		''' one for the two unstored types.
		''' </summary>
		Public Overridable Sub SetError(ByVal exception As System.Exception, Optional ByVal vThrowException As Boolean = True) Implements INTERFACEs.IErrorFunction.SetError
			If exception Is Nothing Then Exit Sub
			If TypeOf (exception) Is ExErrorException Then
				'dürfte nicht vorkommen -> 2006-05-07
			ElseIf TypeOf (exception) Is Threading.ThreadAbortException Then
				'not relevant for an error -> don't set the error -> normal abort is used
				If vThrowException Then Throw exception
				Exit Sub
			ElseIf TypeOf (exception) Is InvalidCastException Then
				'Hack only while debuggin any other eexptions! imports System.Threading.ThreadAbortException
			Else
				_vErrorDateStamp = Now
				_vErrorMessage = exception.Message
				_vErrorException = exception
				_vSourceError = Me
				If Basics.IsDebugModeRunning Then
				End If

				If Me.ErrorMessageBoxEnabled Then
					Me.OnError(New EventArgs.ErrorEventArgs(Me))
					Debug.WriteError(SourceError, ErrorMessage & " <sender=" & Me.SourceError.ClassName & ">")
				Else
					Debug.WriteError(SourceError, ErrorMessage & " <sender=" & Me.SourceError.ClassName & ">")
					Debug.WriteWarning(SourceError, "ErrorMessageBox is disabled. New Exception(ErrorMessage) will be thrown")
					Throw New Exception(_vErrorMessage)
				End If

			End If
			If Not vThrowException Then Exit Sub
			Throw New ExErrorException(_vErrorMessage)
		End Sub

		''' <summary>
		''' logs the new error, removes and replaces it with the new one
		''' </summary>
		''' <remarks>This is necessary, if a new error is set before the old one is deleted for your own private behavior </remarks>
		Protected Friend Overridable Sub CopyError(ByVal e As EventArgs.ErrorEventArgs) Implements INTERFACEs.IErrorFunction.CopyError
			' Passes the args' error object to the IError overload.
			Me.CopyError(e.ErrorImpl)

		End Sub

		''' <summary>
		''' logs the new error, removes and replaces it with the new one
		''' </summary>
		''' <remarks>This is necessary, if a new error is set before the old one is deleted</remarks>
		Protected Friend Overridable Sub CopyError(ByVal vError As INTERFACEs.IError) Implements INTERFACEs.IErrorFunction.CopyError
			' Copies all four error fields, keeping the original source. It neither raises _EError
			' nor throws, so IsSourceError turns False here whenever the copied error came from
			' another instance.
			With vError
				_vErrorDateStamp = .ErrorDateStamp
				_vErrorMessage = .ErrorMessage
				_vErrorException = .ErrorException
				_vSourceError = .SourceError
				If Debug.Enabled_BaseClass Then
					Debug.WriteLine(Me, "Error copyed <&x1 --> &x2>".Replace("&x2", Me.ClassName).Replace("&x1", If(.SourceError IsNot Nothing, .SourceError.ClassName, String.Empty)))
				End If
			End With
		End Sub

		''' <summary>
		''' Empties every error field; IsError becomes False and ErrorDateStamp reads
		''' DateTime.MinValue.
		''' </summary>
		Public Overridable Sub ClearLastError() Implements INTERFACEs.IErrorFunction.ClearLastError
			_vErrorDateStamp = Nothing
			_vErrorMessage = Nothing
			_vErrorException = Nothing
			_vSourceError = Nothing
			If Debug.Enabled_BaseClass Then
				Debug.WriteLine(Me, Me.ClassName & ".ClearLastError()")
			End If
		End Sub

		''' <summary>
		''' Chooses in SetError between raising _EError (True) and throwing a plain Exception
		''' (False).
		''' </summary>
		Private _vErrorMessageBoxEnabled As Boolean
		Public Overridable Sub SetErrorMessageBoxEnabled(ByVal value As Boolean) Implements DALDATOR.Core.INTERFACEs.IErrorFunction.SetErrorMessageBoxEnabled
			_vErrorMessageBoxEnabled = value
			If Debug.Enabled_BaseClass Then
				If value Then
					Debug.WriteLine(Me, Me.ClassName & "   ErrorMessageBoxEnabled ON")
				Else
					Debug.WriteWarning(Me, Me.ClassName & "   ErrorMessageBoxEnabled off")
				End If
			End If
		End Sub

		Public Overridable Sub EnableErrorMessageBox() Implements DALDATOR.Core.INTERFACEs.IErrorFunction.EnableErrorMessageBox
			Me.SetErrorMessageBoxEnabled(True)
		End Sub


		Public Overridable Sub DisableErrorMessageBox() Implements DALDATOR.Core.INTERFACEs.IErrorFunction.DisableErrorMessageBox
			Me.SetErrorMessageBoxEnabled(False)
		End Sub
		Private _vErrorDateStamp As System.DateTime
		Private _vErrorException As System.Exception
		Private _vErrorMessage As String
		Private _vSourceError As INTERFACEs.IBaseClass

		Public Overridable ReadOnly Property ErrorDateStamp() As System.DateTime _
			Implements INTERFACEs.IError.ErrorDateStamp
			Get
				Return _vErrorDateStamp
			End Get
		End Property

		Public Overridable ReadOnly Property ErrorException() As System.Exception _
			Implements INTERFACEs.IError.ErrorException
			Get
				Return _vErrorException
			End Get
		End Property

		Public Overridable ReadOnly Property ErrorMessage() As String _
			Implements INTERFACEs.IError.ErrorMessage
			Get
				Return _vErrorMessage
			End Get
		End Property

		<Browsable(False)> _
		Public Overridable ReadOnly Property ErrorImpl() As INTERFACEs.IError _
			Implements INTERFACEs.IError.ErrorImpl
			Get
				Return Me
			End Get
		End Property

		Public ReadOnly Property SourceError() As INTERFACEs.IBaseClass _
			Implements INTERFACEs.IError.SourceError
			Get
				Return _vSourceError
			End Get
		End Property

		Public Overridable ReadOnly Property IsSourceError() As Boolean _
			Implements INTERFACEs.IError.IsSourceError
			Get
				' Uses the = operator below, so the result is False when SourceError is Nothing.
				Return Me = CType(Me.SourceError, INTERFACEs.IError)
			End Get
		End Property

		Public Overridable ReadOnly Property IsError() As Boolean _
			Implements INTERFACEs.IError.IsError
			Get
				' Depends on the stored exception alone, not on the message.
				Return Not (Me._vErrorException Is Nothing)
			End Get
		End Property

		Public Overridable ReadOnly Property ErrorMessageBoxEnabled() As Boolean _
			Implements INTERFACEs.IError.ErrorMessageBoxEnabled
			Get
				Return _vErrorMessageBoxEnabled
			End Get
		End Property


		Public Event _EError(ByVal sender As Object, ByVal e As EventArgs.ErrorEventArgs) _
					Implements INTERFACEs.IErrorEvents._EError

		Protected Friend Overridable Sub OnError(ByVal e As EventArgs.ErrorEventArgs) Implements INTERFACEs.IErrorEvents.OnError
			RaiseEvent _EError(Me, e)
		End Sub

#End Region '_Error

#Region "DisposeEx"

		''' <summary>
		''' Clears the error before the base removes the name and releases the derived object.
		''' </summary>
		Public Overrides Sub Dispose()
			If Me.IsDisposed Then
				Return
			End If
			ClearLastError()
			MyBase.Dispose()
		End Sub
#End Region 'DisposeEx

#Region "ToString/Equals/Operators"

		''' <summary>
		''' Both operators go through Object.Equals; &lt;&gt; is its negation.
		''' </summary>
		Public Overloads Shared Operator =(ByVal vError1 As DALDATORErrorClass, ByVal vError2 As INTERFACEs.IError) As Boolean
			Return Object.Equals(vError1, vError2)
		End Operator

		Public Overloads Shared Operator <>(ByVal vError1 As DALDATORErrorClass, ByVal vError2 As INTERFACEs.IError) As Boolean
			Return Not vError1 = vError2
		End Operator

		Public Overloads Shared Sub ShowMsgBox(ByVal e As EventArgs.ErrorEventArgs)
			ExceptionEx.ShowMsgBox(e)
		End Sub
		''' <summary>
		''' Has the same signature as the _EError event, so it can be attached directly as a
		''' handler.
		''' </summary>
		Public Overloads Shared Sub ShowMsgBox(ByVal sender As Object, ByVal e As EventArgs.ErrorEventArgs)
			ExceptionEx.ShowMsgBox(sender, e)
		End Sub

#End Region 'ToString/Equals/Operators

	End Class

#End Region 'DALDATORErrorClass

#End Region 'DALDATORBaseClass

End Namespace

Namespace EventArgs
	''' <summary>
	''' Summary of ErrorEventArgs.
	''' </summary>
	<DebuggerNonUserCode()> _
	Public Class ErrorEventArgs
		Inherits System.EventArgs
		Implements INTERFACEs.IErrorProperty


		''' <summary>
		''' Holds a reference to the IError, and each property reads through it at call time, so
		''' later changes at the source, such as ClearLastError, show here.
		''' </summary>
		Private _vErrorImpl As INTERFACEs.IError

		''' <summary>
		''' With Nothing passed, every property except ErrorImpl throws NullReferenceException.
		''' </summary>
		Public Sub New(ByVal vErrorImpl As INTERFACEs.IError)
			MyBase.New()
			_vErrorImpl = vErrorImpl
		End Sub

		Public ReadOnly Property ErrorImpl() As INTERFACEs.IError Implements INTERFACEs.IErrorProperty.ErrorImpl
			Get
				Return _vErrorImpl
			End Get
		End Property

		Public ReadOnly Property ErrorException() As Exception
			Get
				Return _vErrorImpl.ErrorException
			End Get
		End Property

		Public ReadOnly Property ErrorMessage() As String
			Get
				Return _vErrorImpl.ErrorMessage
			End Get
		End Property

		Public ReadOnly Property ErrorDateStamp() As Date
			Get
				Return _vErrorImpl.ErrorDateStamp
			End Get
		End Property

		Public ReadOnly Property IsError() As Boolean Implements INTERFACEs.IErrorProperty.IsError
			Get
				Return _vErrorImpl.IsError
			End Get
		End Property

		Public ReadOnly Property SourceError() As INTERFACEs.IBaseClass Implements INTERFACEs.IErrorProperty.SourceError
			Get
				Return _vErrorImpl.SourceError
			End Get
		End Property

		Public ReadOnly Property IsSourceError() As Boolean Implements INTERFACEs.IErrorProperty.IsSourceError
			Get
				Return _vErrorImpl.IsSourceError
			End Get
		End Property


		Public ReadOnly Property ErrorMessageBoxEnabled() As Boolean Implements INTERFACEs.IErrorProperty.ErrorMessageBoxEnabled
			Get
				Return _vErrorImpl.ErrorMessageBoxEnabled
			End Get
		End Property
	End Class
End Namespace
