' Gives each framework object a unique name and a type record in a shared registry, and writes
' trace lines about it. A constructor sets the derived object through SetDerivedClass. That passes
' the object's runtime type to SetClassType, which picks a free name with
' GetNextAvailableClassName and registers it through SetClassName. The shared ListOfNames holds
' the names of all live instances: SetClassName adds or replaces entries and Dispose removes them.
' The Is... properties classify the derived object by its interfaces and type names, and the trace
' methods write fixed-width lines through Debug.WriteLine.
Imports System.Math
Imports System.ComponentModel
Imports DALDATOR.Framework.Core.INTERFACEs

Namespace Classes
<Serializable()> _
<TypeConverter(GetType(ExpandableObjectConverter))> _
<System.Diagnostics.DebuggerDisplay("{ToString}")> _
Public Class DALDATORClassInfo : Inherits DALDATORDisposableEx : Implements IClassInfo


    ''' <summary>
    ''' One-based position in ListOfNames when this instance was first named, e.g. 3 when two names
    ''' were already registered; later removals do not change it.
    ''' </summary>
    Private CurInstanceNumber As Integer
    ''' <summary>
    ''' Shared by all instances and created by the first constructor to run; because SetClassName
    ''' adds and Dispose removes, its Count is the number of named, undisposed instances.
    ''' </summary>
    Friend Shared ListOfNames As List(Of String)
    Private _vClassName As String

    Public Overridable Function WriteLineSampling(ByVal vEvent As String, ByVal vTypeNameAsMark As String) As Boolean
        'sampling
        Static nextEventTime As DateTime
        ' The Static value is kept between calls and starts at DateTime's minimum, so the first
        ' call writes; after that it writes and returns True at most once every 3000 ms, e.g.
        ' calls at 0, 1000 and 3500 ms write on the first and third.
        If nextEventTime < Now Then
            nextEventTime = Now.AddMilliseconds(3000)
            WriteLine(" ")
            WriteLine("***** SAMPLING *****" & vEvent)
            WriteLine(" ")
            Return True
        Else
            Return False
        End If
    End Function

    Public Overridable Sub WriteLine(ByVal vEvent As String)
        DoWriteLine(vEvent)
    End Sub

    Private Sub DoWriteLine(ByVal vEvent As String)
        If String.IsNullOrEmpty(vEvent) Then Exit Sub

        Dim eventLine As String = Nothing
        eventLine = "{InstaceCount} &Event :: &MoreInfoAboutEvent"
        ' Every event text is brought to exactly 60 characters: a 10-character text gets 50
        ' spaces, and a 70-character text keeps its first 56 characters and ends with "... ".
        Dim maxEventStringLen As Integer = 60

        Dim eventStringLen As Integer = vEvent.Length
        If maxEventStringLen > eventStringLen Then
            vEvent = vEvent & Space(maxEventStringLen - eventStringLen)
        End If
        If maxEventStringLen < eventStringLen Then
            vEvent = Mid(vEvent, 1, maxEventStringLen - 4) & "... "
        End If
        ' With instance 3 and 5 registered names the line reads "{003-005} " plus the padded
        ' event, " :: " and the ToString of the derived object, or of this object when none is
        ' set.
        eventLine = eventLine.Replace("&Event", vEvent)

        If DerivedClass IsNot Nothing Then
            eventLine = eventLine.Replace("&MoreInfoAboutEvent", DerivedClass.ToString)
        Else
            eventLine = eventLine.Replace("&MoreInfoAboutEvent", Me.ToString)
        End If
        eventLine = eventLine.Replace("InstaceCount", CurInstanceNumber.ToString("000") & "-" & ListOfNames.Count.ToString("000"))

        ' The loop runs twice only when the last registered instance has just been deleted: the
        ' second pass writes "no instance found", and clearing vEvent makes the check fail so the
        ' loop ends.
        Do
            Debug.WriteLine(Me, eventLine)
            If (Not String.IsNullOrEmpty(vEvent)) AndAlso (vEvent.StartsWith("BaseClass Deleted")) AndAlso (ListOfNames.Count = 0) Then
                eventLine = "{" & CurInstanceNumber.ToString("000") & "-" & ListOfNames.Count.ToString("000") & "} no instance found"
                vEvent = ""
            Else
                Exit Do
            End If
        Loop
    End Sub

    ''' <summary>
    ''' When vInheriting is True the object itself becomes the derived class, which also names and
    ''' registers it.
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

    Protected Friend Sub New(ByVal vToImplementedDerivedClass As IBaseClassEx)
        If Debug.Enabled_BaseClass Then
            Debug.WriteLine(Me, Space(1))
            Debug.WriteLine(Me, "CreatingBase...")
        End If
        If ListOfNames Is Nothing Then
            ListOfNames = New List(Of String)
        End If
        SetDerivedClass(vToImplementedDerivedClass)
    End Sub

    Private _vDerivedClass As Object
    Protected Friend Overridable Sub SetDerivedClass(ByVal value As Object) Implements IDerivedClass.SetDerivedClass

        ''Re-Typing not implemented on Inheriting...
        If value IsNot Nothing AndAlso _
           DerivedClass IsNot Nothing Then
            ' If DALDATORBaseClass.Equals reports the same type name as the current derived
            ' object, the existing object and name are kept.
            If DALDATORBaseClass.Equals(DerivedClass.GetType.Name, value.GetType.Name) Then Exit Sub
        End If

        ' Setting Nothing only clears the reference; the registered name and class type stay until
        ' Dispose.
        _vDerivedClass = value

        If value IsNot Nothing Then
            If ClassType IsNot Nothing Then
                ' An already typed object got a new derived object, so the next "Renamed" trace
                ' line carries this text; SetClassName clears it after use.
                _vMoreInfo4Renamed = " <DerivedClassChanged>"

            End If
            SetClassType(value.GetType)
        Else
            'Between the creation of BaseClass and due time. 
            'Not necessarig, due we trace..., but at least for integrity no access to bogus derived class...
        End If

    End Sub

    ''' <summary>
    ''' Compares the derived object's type name with that of its base object, read through BaseClass
    ''' when vReturnEx is False or BaseClassEx when True: equal names count as inherited, different
    ''' names as implemented. It gives False when disposed, when no derived object is set, when the
    ''' interface is missing or when the base object is Nothing.
    ''' </summary>
    Private Function TestInhImpl(ByVal vReturnEx As Boolean, ByVal vReturnIsInherited As Boolean, ByVal vReturnIsImplemented As Boolean) As Boolean
        Dim bTrue As Boolean = True
        Dim retVal As Boolean = False
        If IsDisposed Then
            retVal = False
        Else
            Dim oDerivedClass As Object = DerivedClass

            If oDerivedClass Is Nothing Then
                retVal = False
            Else
                Dim oDerivedClassType As Type = oDerivedClass.GetType
                Dim oBaseClassType As Type
                Select Case vReturnEx
                    Case False
                        ''old style
                        If TypeOf oDerivedClass Is IBaseClass Then
                            If CType(oDerivedClass, IBaseClass).BaseClass IsNot Nothing Then
                                oBaseClassType = CType(oDerivedClass, IBaseClass).BaseClass.GetType
                                If vReturnIsInherited Then retVal = (oBaseClassType.Name = oDerivedClassType.Name)
                                If vReturnIsImplemented Then retVal = (oBaseClassType.Name <> oDerivedClassType.Name)
                            End If
                        End If
                    Case bTrue
                        ''new style
                        If TypeOf oDerivedClass Is IBaseClassEx Then
                            If CType(oDerivedClass, IBaseClassEx).BaseClassEx IsNot Nothing Then
                                oBaseClassType = CType(oDerivedClass, IBaseClassEx).BaseClassEx.GetType
                                If vReturnIsInherited Then retVal = (oBaseClassType.Name = oDerivedClassType.Name)
                                If vReturnIsImplemented Then retVal = (oBaseClassType.Name <> oDerivedClassType.Name)
                            End If
                        End If
                End Select
            End If
        End If
        Return retVal
    End Function


    Private _vClassType As System.Type
    Private _vReTyped As Boolean
    Protected Friend Overridable Sub SetClassType(ByVal value As System.Type) Implements IClassInfoFunction.SetClassType
        If value Is Nothing Then Exit Sub
        If ClassType IsNot Nothing AndAlso ClassType.Name = value.Name Then
            Exit Sub
        End If

        Dim nName As String = Nothing
        ' The name is chosen from the new type before it is stored, e.g. a first Customer type
        ' gets "Customer1".
        nName = GetNextAvailableClassName(value)

        ' Replacing an existing type makes SetClassName trace "ReTyped" instead of "Renamed"; the
        ' flag is reset afterwards whether the call succeeds or fails.
        If (_vClassType IsNot Nothing) AndAlso (value IsNot Nothing) Then _vReTyped = True

        _vClassType = value

        Try
            SetClassName(nName)
            _vReTyped = False
        Catch ex As Exception
            _vReTyped = False
            ex.Throw()
        End Try
    End Sub

    ''' <summary>
    ''' Tries the type name with 1, 2, 3 and so on, comparing regardless of case: with "foo1" and
    ''' "Foo2" registered a Foo type gets "Foo3", and with an empty list "Foo1". Any exception's
    ''' message is returned in place of a name.
    ''' </summary>
    Public Shared Function GetNextAvailableClassName(ByVal vType As System.Type) As String
        Dim _name As String

        Try
            Dim found As Boolean
            Dim tryName As String
            tryName = vType.Name
            found = True

            If (ListOfNames Is Nothing) OrElse (ListOfNames.Count = 0) Then
                'if 0 add cName = "1"
                tryName = tryName & "1"
            ElseIf (ListOfNames IsNot Nothing) AndAlso (ListOfNames.Count > 0) Then
                Dim i As Integer
                For i = 1 To Integer.MaxValue Step 1
                    tryName = vType.Name & i
                    Dim lowerTryName As String = tryName.ToLower
                    found = False
                    For Each name As String In ListOfNames
                        'case insensitive search
                        If name.ToLower = lowerTryName Then
                            found = True
                            Exit For
                        End If
                    Next
                    If Not found Then
                        'next number not found
                        Exit For
                    End If
                Next
            End If
            _name = tryName
        Catch ex As Exception
            _name = ex.Message
        End Try
        Return _name
    End Function
    ''' <summary>
    ''' Renames this instance in ListOfNames or, on its first call, registers it; exceptions go to
    ''' Basics.HandleException rather than to the caller.
    ''' </summary>
    Public Overridable Sub SetClassName(ByVal value As String)
        Try
again:
            If ClassName = value Then Exit Sub

            Dim listOfNamesTmp As New List(Of String)
            listOfNamesTmp.AddRange(ListOfNames)

            ' Unless Basics.IsDesignMode_() returns True, a name already held by another entry
            ' gets "_BadName" appended and is checked again, e.g. "Foo1" becomes "Foo1_BadName";
            ' an empty name starts as "null".
            If Not Basics.IsDesignMode_() Then
                For Each itemName As String In listOfNamesTmp
                    If itemName = value Then
                        If String.IsNullOrEmpty(value) Then
                            value = "null"
                        End If
                        value = value & "_BadName"
                        GoTo again
                    End If
                Next
            End If

            ' The copy serves the duplicate check, but the write goes into ListOfNames itself,
            ' replacing the entry that holds the current name so the instance keeps its position.
            For i As Integer = 0 To listOfNamesTmp.Count - 1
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
            ' Still empty means this instance had no entry yet, so it is appended, its position
            ' recorded, and a UI derived object's Control name set to match.
            If String.IsNullOrEmpty(_vClassName) Then
                ListOfNames.Add(value)
                _vClassName = value
                CurInstanceNumber = ListOfNames.Count

                If IsBaseUI Then
                    If CType(DerivedClass, Control).Name <> ClassName Then
                        CType(DerivedClass, Control).Name = ClassName
                    End If
                End If

                If Debug.Enabled_BaseClass Then
                    DoWriteLine("Base Created")
                End If
            End If
        Catch ex As Exception
            Basics.HandleException(Me, New ExConsoleException(ex))
        End Try
    End Sub

    Public ReadOnly Property ClassName As String Implements IClassInfo.ClassName
        Get
            Return _vClassName
        End Get
    End Property

    Public ReadOnly Property ClassType As System.Type Implements IClassInfo.ClassType
        Get
            Return _vClassType
        End Get
    End Property

    Public ReadOnly Property DerivedClass As Object Implements IDerivedClass.DerivedClass
        Get
            Return _vDerivedClass
        End Get
    End Property

    Private _vIsDisposed As Boolean

    Protected Friend ReadOnly Property IsInherited As Boolean Implements IBaseClassEx.IsInherited
        Get
            Return TestInhImpl(False, True, False)
        End Get
    End Property

    Protected Friend ReadOnly Property IsImplemented As Boolean Implements IBaseClassEx.IsImplemented
        Get
            Return TestInhImpl(False, False, True)
        End Get
    End Property

    Protected Friend ReadOnly Property IsImplementedEx As Boolean Implements IBaseClassEx.IsImplementedEx
        Get
            Return TestInhImpl(True, False, True)
        End Get
    End Property

    Protected Friend ReadOnly Property IsInheritedEx As Boolean Implements IBaseClassEx.IsInheritedEx
        Get
            Return TestInhImpl(True, True, False)
        End Get
    End Property

    Public ReadOnly Property IsBaseClass As Boolean _
        Implements IBaseClassEx.IsBaseClass, IBaseClass.IsBaseClass
        Get
            ' Also True when no derived object is set, since only user control and form types are
            ' excluded.
            Return Not (IsBaseUserControl OrElse IsBaseForm)
        End Get
    End Property

    Public ReadOnly Property IsBaseUserControl As Boolean Implements IClassInfoBaseChecks.IsBaseUserControl
        Get
            Return TypeOf Me.DerivedClass Is IBaseUserControl
        End Get
    End Property

    Public ReadOnly Property IsBaseForm As Boolean Implements IClassInfoBaseChecks.IsBaseForm
        Get
            Return TypeOf Me.DerivedClass Is IBaseForm
        End Get
    End Property

    Public ReadOnly Property IsBaseUI As Boolean Implements IClassInfoBaseChecks.IsBaseUI
        Get
            Return (IsBaseUserControl OrElse IsBaseForm) OrElse TypeOf Me.DerivedClass Is IBaseUI
        End Get
    End Property

    Private _vMoreInfo4Renamed As String

    Public ReadOnly Property IsDisposed As Boolean _
        Implements IBaseClass.IsDisposed, IBaseClassEx.IsDisposed
        Get
            Return MyBase.IsDisposed
        End Get
    End Property

    Public Overrides Sub Dispose()
        If IsDisposed Then Exit Sub
        Dim IsTraceEvent As Boolean = False
        For Each name As String In ListOfNames
            If name = _vClassName Then
                ListOfNames.Remove(name)
                SetDerivedClass(Nothing)
                IsTraceEvent = True
                ' Leaving right after Remove keeps the enumerator from moving on over the changed
                ' list.
                Exit For ''Settings of Derived is not possible...
            End If
        Next
        MyBase.Dispose()
        If Debug.Enabled_BaseClass Then
            If IsTraceEvent Then
                ' Written after the name is removed, so when none remain DoWriteLine adds its "no
                ' instance found" line.
                DoWriteLine("BaseClass Deleted")
            End If
        End If
    End Sub

End Class
End Namespace
