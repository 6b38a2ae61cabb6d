' Ties one IBaseClass to the shared registry in ApplicationEx for the life of the instance: the
' constructor registers it and Dispose unregisters it. Restart, Exit and ExitThread pass the base
' class's ClassTopForm to the matching ApplicationEx method, which throws unless that value is a
' Form. BaseClassCollection and OpenForms read shared state, so every instance returns the same
' values.
Namespace Classes

    <System.ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))> _
<System.Diagnostics.DebuggerDisplay("{ToString}")> _
    Public Class ClassApp
        Implements IDisposable

#Region "Property Fields"

        Private _vBaseClass As INTERFACEs.IBaseClass

#End Region

#Region "Constructors"

        Public Sub New(ByVal vBaseClass As INTERFACEs.IBaseClass)
            MyBase.New()
            _vBaseClass = vBaseClass
            ' Registration is skipped if the object is already in the registry, so two ClassApp
            ' instances for one base class share a single entry, and the first one disposed
            ' removes it.
            ApplicationEx.AddNewBaseClass(vBaseClass)
        End Sub

#End Region

#Region "Method Restart"

        Public Sub Restart()
            ' ClassTopForm is read on each call; if it is not a Form, ApplicationEx throws before
            ' anything is closed.
            ApplicationEx.Restart(BaseClass.ClassTopForm)
        End Sub

#End Region

#Region "Method Exit()"

        Public Sub [Exit]()
            ApplicationEx.Exit(BaseClass.ClassTopForm)
        End Sub

#End Region

#Region "Method ExitThread()"

        Public Sub ExitThread()
            ApplicationEx.ExitThread(BaseClass.ClassTopForm)
        End Sub

#End Region

#Region "ReadOnly Properties"

        Public ReadOnly Property BaseClassCollection() As Generic.List(Of INTERFACEs.IBaseClass)
            Get
                Return ApplicationEx.BaseClassCollection
            End Get
        End Property


        Public ReadOnly Property BaseClass() As INTERFACEs.IBaseClass
            Get
                Return _vBaseClass
            End Get
        End Property


        Public ReadOnly Property OpenForms() As Windows.Forms.FormCollection
            Get
                Return ApplicationEx.OpenForms
            End Get
        End Property

#End Region

#Region "IDisposable Support"

        Private disposedValue As Boolean ' redundante Aufrufe ermitteln

        ' IDisposable
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            ' Only the first Dispose(True) removes the base class from the registry; later calls
            ' and Dispose(False) change nothing but the flag.
            If Not Me.disposedValue Then
                If disposing Then
                    ApplicationEx.RemoveDisposedBaseClass(BaseClass)
                End If
            End If
            Me.disposedValue = True
        End Sub

#Region " IDisposable Support "

        ''' <summary>
        ''' Publisher:Override: Disposed this instance.
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region

#End Region

#Region "Override ToString()"

        Public Overrides Function ToString() As String
            Return MyBase.ToString()
        End Function

#End Region

#Region "Operator Overloading"

        ''' <summary>
        ''' Lets a ClassApp be used where a DALDATORBaseClass is expected by yielding its wrapped
        ''' base class. A Nothing argument throws NullReferenceException.
        ''' </summary>
        Public Shared Widening Operator CType(ByVal vClassApp As ClassApp) As DALDATORBaseClass
            Return vClassApp.BaseClass
        End Operator

#End Region

    End Class

End Namespace
