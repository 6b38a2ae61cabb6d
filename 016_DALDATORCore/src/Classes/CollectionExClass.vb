' An object list that routes every change through the overridable Add, Clear, SetRange and
' AddRange methods, so a derived class that overrides Add sees each item even when a whole range
' is set or items are removed. Membership tests and removal match items with the collection's
' two-argument Equals, which defers to DALDATORBaseClass.Equals, not with reference identity. A
' shared counter numbers the instances made by the parameterless constructor and is lowered on
' disposal. Dispose disposes each disposable element and empties the list, and afterwards ToString
' shows the disposed flag.
Imports System.Dynamic

Namespace Classes
    <Serializable(), ComponentModel.TypeConverter(GetType(ComponentModel.ExpandableObjectConverter)), Diagnostics.DebuggerDisplay("{ToString}")>
    Partial Public Class CollectionExClass
        Inherits List(Of Object)
        Implements INTERFACEs.ICollectionEx

        ''' <summary>
        ''' Raised by the parameterless constructor and lowered once by Dispose(True); e.g. create
        ''' two instances (ids 1 and 2), dispose one, and the next instance gets id 2 again.
        ''' </summary>
        Private Shared _vIDCounter As Integer
        ''' <summary>
        ''' Stays 0 for instances built from an existing collection, because that constructor skips
        ''' the counter.
        ''' </summary>
        Protected _vID As Integer
        Private _vIsDisposed As Boolean

#Region "ICollectionBaseClass"
        Private Sub ICollectionEx_SetCollectionEx(value As INTERFACEs.ICollectionEx) Implements INTERFACEs.ICollectionEx.SetCollectionEx

        End Sub

        ''' <summary>
        ''' Clear and then AddRange, both dispatched virtually, so overrides of Clear and Add run on
        ''' every replacement.
        ''' </summary>
        Overridable Shadows Sub SetRange(collection As IEnumerable(Of Object)) Implements DALDATOR.Core.INTERFACEs.ICollectionExFunction.SetRange
            Me.Clear()
            Me.AddRange(collection)
        End Sub
        Overridable Shadows Sub Add(vItem As Object) Implements DALDATOR.Core.INTERFACEs.ICollectionExFunction.Add
            MyBase.Add(vItem)
        End Sub
        Overridable Shadows Sub Clear() Implements DALDATOR.Core.INTERFACEs.ICollectionExFunction.Clear
            MyBase.Clear()
        End Sub
        ''' <summary>
        ''' The two-argument equality that Contains and Remove use; overriding it changes what
        ''' counts as a match for both.
        ''' </summary>
        Overridable Overloads Function Equals(vObject1 As Object, vObject2 As Object) As Boolean Implements DALDATOR.Core.INTERFACEs.ICollectionExFunction.Equals
            Return DALDATORBaseClass.Equals(vObject1, vObject2)

        End Function
        Sub New()
            _vIDCounter = _vIDCounter + 1
            Me._vID = _vIDCounter
        End Sub
        Overridable Shadows Function ToArray() As Object() Implements DALDATOR.Core.INTERFACEs.ICollectionExFunction.ToArray
            Return MyBase.ToArray()
        End Function
        ''' <summary>
        ''' Adds one item at a time through Me.Add rather than List.AddRange, so a derived Add
        ''' override sees every element.
        ''' </summary>
        Overridable Shadows Sub AddRange(collection As IEnumerable(Of Object)) Implements DALDATOR.Core.INTERFACEs.ICollectionExFunction.AddRange
            For Each IObject As Object In collection
                Me.Add(IObject)
            Next
        End Sub
        ''' <summary>
        ''' Rebuilds the list without any element equal to vItem and reloads it through SetRange.
        ''' Unlike List.Remove, this drops every match: removing a from [a, b, a] leaves [b]. The
        ''' surviving items pass through Add again, and the list is rebuilt even when nothing
        ''' matches.
        ''' </summary>
        Overridable Shadows Sub Remove(vItem As Object) Implements DALDATOR.Core.INTERFACEs.ICollectionExFunction.Remove
            Dim List As New List(Of Object)
            For Each IObject In Me
                If Equals(vItem, IObject) Then Continue For
                List.Add(IObject)
            Next
            Me.SetRange(List)
        End Sub
        ''' <summary>
        ''' Disposes each element and empties the list. Removing an item inside For Each would
        ''' invalidate the enumerator, so the scan restarts from the top whenever Count changes.
        ''' Trace [a, b, a]: a is disposed and Remove drops both copies (3 to 1), so the scan
        ''' restarts; b is disposed and removed, so it restarts again; the empty pass ends the loop.
        ''' Each distinct element is disposed once. Elements that Equals never matches stay until
        ''' the final Clear.
        ''' </summary>
        Overridable Shadows Sub Clear(disposing As Boolean) Implements DALDATOR.Core.INTERFACEs.ICollectionExFunction.Clear
            Dim restart As Boolean

            Do
                restart = False
                For Each item As Object In Me
                    Dim tag = Me.Count
                    If TypeOf item Is IDisposable Then
                        item.Dispose()
                    End If
                    If Contains(item) Then
                        Me.Remove(item)
                    End If
                    If tag <> Me.Count Then
                        restart = True
                        Exit For
                    End If
                Next
            Loop While restart
            Me.Clear()
        End Sub
        ''' <summary>
        ''' A linear scan with the collection's Equals; an empty list returns False.
        ''' </summary>
        Overridable Shadows Function Contains(vObject As Object) As Boolean Implements DALDATOR.Core.INTERFACEs.ICollectionExFunction.Contains
            If Me.Count > 0 Then
                For Each IObject In Me
                    If Equals(IObject, vObject) Then
                        Return True
                    End If
                Next
            End If
            Return False


        End Function
        Public Overridable ReadOnly Property CollectionEx() As INTERFACEs.ICollectionEx Implements INTERFACEs.ICollectionEx.CollectionEx
            Get
                Return Me
            End Get
        End Property

        Public Overridable ReadOnly Property IsDisposed() As Boolean Implements INTERFACEs.ICollectionEx.IsDisposed
            Get
                Return _vIsDisposed
            End Get
        End Property

        ''' <summary>
        ''' The getter returns a ToArray copy, so edits to that array don't reach the list; the
        ''' setter replaces the contents through SetRange.
        ''' </summary>
        Public Overridable Property Items() As Object() Implements INTERFACEs.ICollectionEx.Items
            Get
                Return ToArray()
            End Get
            Set(value As Object())
                SetRange(value)
            End Set
        End Property

        ''' <summary>
        ''' Indexes a fresh array copy, so each access copies the whole list, and an index out of
        ''' range throws from the array.
        ''' </summary>
        Public Overridable Shadows ReadOnly Property Item(vIndex As Integer) As Object Implements INTERFACEs.ICollectionEx.Item
            Get
                Return Items(vIndex)
            End Get
        End Property

        Public Overridable Shadows ReadOnly Property Count() As Integer Implements INTERFACEs.ICollectionEx.Count
            Get
                Return MyBase.Count
            End Get
        End Property



        Public Overridable ReadOnly Property IsEmpty As Boolean Implements DALDATOR.Core.INTERFACEs.ICollectionExProperty.IsEmpty
            Get
                Return Items.Count = 0
            End Get
        End Property


        Public Shared Function XmlDeserialize(vXmlPath As String, vType As Type) As Object
            Return Basics.XmlDeserialize(vXmlPath, vType)
        End Function
#End Region


        Sub New(Collection As ICollection(Of Object))
            MyBase.New(Collection)
        End Sub

        ''' <summary>
        ''' Only the first call with disposing True empties the list and lowers the shared counter.
        ''' The flag is set on every path, so a later Dispose(True) does nothing.
        ''' </summary>
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not Me.IsDisposed Then
                If disposing Then
                    ' Dispose managed and unmanaged resources.
                    Me.Clear(True)
                    _vIDCounter = _vIDCounter - 1
                End If

            End If
            _vIsDisposed = True
        End Sub

        Public Overridable Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

        ''' <summary>
        ''' Gives e.g. "{CollectionExClass, Count=3}", or "{CollectionExClass &lt;Is Disposed&gt;,
        ''' Count=0}" after disposal; a derived class shows its own runtime type name.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return "{" & String.Format("{0}{1}, Count={2}", Me.GetType.Name, IIf(Me.IsDisposed, " <Is Disposed>", ""), Me.Count) & "}"
        End Function
    End Class
End Namespace
