' Exposes read-only error state: whether an error exists, whether it came from a source object,
' that source as IBaseClass, the error implementation and the message-box switch. Browsable(False)
' hides ErrorImpl from property grids.
Imports System
Imports System.ComponentModel

Namespace INTERFACEs

    Public Interface IErrorProperty

#Region "Fehler vorhanden"

        ReadOnly Property IsError() As Boolean

        ReadOnly Property IsSourceError() As Boolean

#End Region

#Region "Eigenes Fehlerobjekt"

        ReadOnly Property SourceError() As IBaseClass

        <Browsable(False)>
        ReadOnly Property ErrorImpl() As IError

#End Region

#Region "ErrorMessageBoxEnabled"

        ReadOnly Property ErrorMessageBoxEnabled() As Boolean

#End Region

    End Interface

End Namespace
