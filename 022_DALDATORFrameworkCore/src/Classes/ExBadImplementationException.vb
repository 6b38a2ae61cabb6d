' Signals a routine that a derived class was expected to override, as a NotImplementedException.
#Region "Imports"

Imports DALDATOR.Framework.Core.INTERFACEs

#End Region 'Imports

Namespace Classes

#Region "Standard"

    <DebuggerNonUserCode()>
    Public Class ExBadImplementationException
        Inherits System.NotImplementedException
        Implements IException
#Region "Constructors"

        Public Sub New()
            MyBase.New()
        End Sub

        '''<summary>
        ''' Wird bei fehlender Ueberschreibung geworfen
        ''' </summary>
        ''' <param name="vRoutineName"></param>
        Public Sub New(ByVal vRoutineName As String)
            ' Borrows the default message of a fresh NotImplementedException, so the text is the
            ' routine name, a space, then that message.
            MyBase.New(String.Format("{0} {1}", vRoutineName, New NotImplementedException().Message))

        End Sub

#End Region 'Constructors

    End Class

#End Region 'Standard

End Namespace 'Classes
