' Holds the children of one owning base class and keeps their parent links and errors in step with
' membership. Adding a child makes the owner its ClassParent and passes a child's error up to a
' parent that has none. Removing it drops the parent link and clears a parent error that came from
' this child, and it also removes the child from the owner's derived collection when that is a
' DALDATORBaseCollectionClass. Membership is decided by DALDATORBaseClass.Equals, and GrandChilds
' walks the whole descendant tree below the owner.
Imports System.ComponentModel
Imports DALDATOR.Framework.Core.INTERFACEs

Namespace Classes

    <DebuggerDisplay("{ToString}")>
    <TypeConverter(GetType(ExpandableObjectConverter))>
    Public Class DALDATORChildColloction
        Inherits DALDATORCollection

        ''' <summary>
        ''' The owner whose children these are; the constructor's argument is converted to
        ''' DALDATORBaseClass, so it must be one.
        ''' </summary>
        Private _vCorrespondenceBaseClass As DALDATORBaseClass

        Sub New(ByVal vCorrespondenceBaseClass As IBaseClass)
            _vCorrespondenceBaseClass = vCorrespondenceBaseClass
        End Sub

        ''' <summary>
        ''' Null or empty values and duplicates are ignored. Duplicates are decided by
        ''' DALDATORBaseClass.Equals, not by reference.
        ''' </summary>
        Public Overrides Sub Add(ByVal vChild As Object)
            If Basics.IsNotNullOrEmptyObject(vChild) Then
                If Not Contains(vChild) Then
                    MyBase.Add(vChild)

                    ' Children without a base class are only logged; the rest are reparented and
                    ' may pass their error upward.
                    Dim vBaseClass As IBaseClass = Basics.GetBaseClass(vChild)

                    If vBaseClass Is Nothing Then
                        WriteLine(_vCorrespondenceBaseClass, String.Format("ChildAdded TypeOf<{0}>", vChild.GetType.Name))
                    Else

                        ' Reparents only when the current parent differs, so a child that already
                        ' points at the owner is not set again.
                        If Not DALDATORBaseClass.Equals(vBaseClass.ClassParent, _vCorrespondenceBaseClass) Then
                            vBaseClass.SetClassParent(_vCorrespondenceBaseClass)
                        End If

                        Dim vClassParentBaseClass As IBaseClass = Basics.GetBaseClass(vBaseClass.ClassParent)

                        ' Copies the error only when the parent has none of its own, so an error
                        ' already on the parent is not overwritten by a later child's.
                        If vBaseClass.IsError AndAlso vClassParentBaseClass IsNot Nothing AndAlso Not vClassParentBaseClass.IsError Then
                            CType(vClassParentBaseClass, IErrorFunction).CopyError(vBaseClass.ErrorImpl)
                        End If
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Writes through the given object's base class, and only when Debug.Enabled_BaseClass is
        ''' on; an object without a base class logs nothing.
        ''' </summary>
        Private Sub WriteLine(ByVal vChild As Object, ByVal vEvent As String)
            If Debug.Enabled_BaseClass Then
                Dim vBaseClass As IBaseClass = Basics.GetBaseClass(vChild)
                If vBaseClass IsNot Nothing Then CType(vBaseClass, DALDATORBaseClass).WriteLine(vEvent)
            End If
        End Sub

        ''' <summary>
        ''' Goes through Add for each child, so null, empty and duplicate children are skipped here
        ''' too, including duplicates within the same range.
        ''' </summary>
        Public Overrides Sub AddRange(ByVal vChilds As IEnumerable(Of Object))
            For Each vChild As Object In vChilds
                Add(vChild)
            Next
        End Sub

        ''' <summary>
        ''' Replaces the contents: Clear, then the same filtered adding as AddRange.
        ''' </summary>
        Public Overrides Sub SetRange(ByVal vChilds As IEnumerable(Of Object))
            Clear()
            AddRange(vChilds)
        End Sub

        Public Overrides Function Equals(vChild1 As Object, vChild2 As Object) As Boolean
            Return DALDATORBaseClass.Equals(vChild1, vChild2)
        End Function

        Public Sub CopyError(ByVal e As DALDATOR.Framework.Core.EventArgs.ErrorEventArgs)

        End Sub

        ''' <summary>
        ''' Clears the last error only on children that have one; children without a base class are
        ''' skipped.
        ''' </summary>
        Public Sub ClearLastError()
            If Me.Count > 0 Then
                For Each vChild As Object In Me
                    Dim vBaseClass As IBaseClass = Basics.GetBaseClass(vChild)

                    If vBaseClass IsNot Nothing AndAlso vBaseClass.IsError Then vBaseClass.ClearLastError()
                Next
            End If
        End Sub

        ''' <summary>
        ''' Linear scan using the two-argument Equals; with three children that means up to three
        ''' comparisons.
        ''' </summary>
        Public Overrides Function Contains(ByVal vChild As Object) As Boolean
            If Count > 0 Then
                For Each vItem As Object In Me
                    If Me.Equals(vItem, vChild) Then Return True
                Next
            End If

            Return False
        End Function

        Default Public Overrides ReadOnly Property Item(ByVal vIndex As Integer) As Object
            Get
                Return MyBase.Item(vIndex)
            End Get
        End Property

        Public Overrides Property Items As Object()
            Get
                Dim vItems As New List(Of Object)
                For Each vItem As Object In Me
                    vItems.Add(vItem)
                Next

                Return vItems.ToArray
            End Get
            Set(ByVal value As Object())
                MyBase.Items = value
            End Set
        End Property

        ''' <summary>
        ''' Every descendant of the owner, gathered depth-first starting with its direct children,
        ''' each at most once.
        ''' </summary>
        Public ReadOnly Property GrandChilds As Object()
            Get
                Return GetGrandChilds(_vCorrespondenceBaseClass, New List(Of Object)).ToArray
            End Get
        End Property

        Private Function GetGrandChilds(ByVal vBaseClass As IBaseClass, ByVal vCollection As List(Of Object)) As List(Of Object)
            If vBaseClass.ClassChilds.Count > 0 Then
                For Each vChild As Object In vBaseClass.ClassChilds
                    ' List.Contains keeps a child reachable along two paths from being added or
                    ' walked twice, which also ends the recursion on cycles.
                    If Not vCollection.Contains(vChild) Then
                        vCollection.Add(vChild)

                        If TypeOf vChild Is IBaseClass Then
                            vCollection = GetGrandChilds(vChild, vCollection)

                        ElseIf TypeOf vChild Is IBaseClassEx Then
                            ' A child exposing IBaseClassEx is followed through to its BaseClass's
                            ' children; any other child is collected but not descended into.
                            vCollection = GetGrandChilds(CType(vChild, IBaseClassEx).BaseClass, vCollection)
                        End If
                    End If
                Next
            End If

            Return vCollection
        End Function

        Public Overrides Sub Remove(ByVal vChild As Object)
            If vChild Is Nothing Then
                Return
            Else
                If Contains(vChild) Then
                    MyBase.Remove(vChild)

                    Dim vBaseClass As IBaseClass = Basics.GetBaseClass(vChild)

                    If vBaseClass Is Nothing Then
                        WriteLine(_vCorrespondenceBaseClass, String.Format("ChildRemoved TypeOf<{0}>", vChild.GetType.Name))
                    Else
                        Dim vClassChildParent As Object = vBaseClass.ClassParent
                        Dim vClassChildParentMe As DALDATORBaseClass = Basics.GetBaseClass(vBaseClass.ClassParent)

                        If vClassChildParentMe <> CType(Nothing, IBaseClass) Then
                            vBaseClass.SetClassParent(Nothing)
                        End If

                        ' The parent's error is cleared only when this child was its source, so an
                        ' error raised by another child or by the parent itself stays.
                        If vClassChildParentMe IsNot Nothing AndAlso vClassChildParentMe.IsError AndAlso vClassChildParentMe.SourceError.Equals(vBaseClass) Then
                            vClassChildParentMe.ClearLastError()
                        End If

                        'Bei Collection diese ebenfalls retour aus der Collection entfernen
                        If TypeOf _vCorrespondenceBaseClass.DerivedClass Is DALDATORBaseCollectionClass Then
                            ' Keeps the owner's derived collection in step by removing the same
                            ' child there as well.
                            CType(_vCorrespondenceBaseClass.DerivedClass, DALDATORBaseCollectionClass).Remove(vChild)
                        End If

                    End If

                End If

            End If
        End Sub

        Public Overrides Sub Clear()
            MyBase.Clear()
        End Sub

        Public Overrides Function ToString() As String
            Return "{DALDATORChildColloction; Count=" & Count & "}"
        End Function

    End Class

End Namespace
