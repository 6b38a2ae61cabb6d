' Declares a read-only error record with a number, message text and source string.
Imports System

Namespace INTERFACEs

#Region "Interface IErrorLog"
    Public Interface IErrorLog

#Region "Properties"
        ReadOnly Property Number() As Integer
        ReadOnly Property Message() As String
        ReadOnly Property Source() As String
#End Region

    End Interface

#End Region

End Namespace
