' Wraps one IError for handlers. ErrorImpl, IsError, SourceError, IsSourceError and
' ErrorMessageBoxEnabled satisfy IErrorProperty, while ErrorException, ErrorMessage and
' ErrorDateStamp can be reached only through this class. Every property reads the wrapped error
' when accessed, so the values reflect it at that moment.
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.Classes
Imports System.ComponentModel
Namespace EventArgs
    <Diagnostics.DebuggerNonUserCode()> _
    Public Class ErrorEventArgs
        Inherits System.EventArgs
        Implements IErrorProperty


        ''' <summary>
        ''' Must be non-Nothing, because every property except ErrorImpl dereferences it.
        ''' </summary>
        Private _vErrorImpl As IError

        Public Sub New(ByVal vErrorImpl As IError)
            _vErrorImpl = vErrorImpl
        End Sub

        Public ReadOnly Property ErrorImpl() As IError Implements IErrorProperty.ErrorImpl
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
        ''' <summary>
        ''' The date stamp comes from the error object, not from when this argument was built.
        ''' </summary>
        Public ReadOnly Property ErrorDateStamp() As Date
            Get
                Return _vErrorImpl.ErrorDateStamp
            End Get
        End Property
        Public ReadOnly Property IsError() As Boolean Implements IErrorProperty.IsError
            Get
                Return _vErrorImpl.IsError
            End Get
        End Property
        ''' <summary>
        ''' Returns the IBaseClass that the error object names as its source; IsSourceError is
        ''' forwarded separately and is not derived from it here.
        ''' </summary>
        Public ReadOnly Property SourceError() As IBaseClass Implements IErrorProperty.SourceError
            Get
                Return _vErrorImpl.SourceError
            End Get
        End Property
        Public ReadOnly Property IsSourceError() As Boolean Implements IErrorProperty.IsSourceError
            Get
                Return _vErrorImpl.IsSourceError
            End Get
        End Property
        Public ReadOnly Property ErrorMessageBoxEnabled() As Boolean Implements IErrorProperty.ErrorMessageBoxEnabled
            Get
                Return _vErrorImpl.ErrorMessageBoxEnabled
            End Get
        End Property

    End Class
End Namespace
