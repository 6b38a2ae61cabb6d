' Passes a language object to handlers of a language change. The constructor stores the reference
' as given, and the read-only Language property returns that same object.
Imports DALDATOR.Core.INTERFACEs

Namespace EventArgs
    <Diagnostics.DebuggerNonUserCode()> _
    Public Class LanguageChangedEventArgs
        Inherits System.EventArgs

        Private _Language As ILanguage

        Public Sub New(ByVal language As ILanguage)
            _Language = language
        End Sub

        Public ReadOnly Property Language() As ILanguage
            <Diagnostics.DebuggerNonUserCode()> _
            Get
                Return _Language
            End Get
        End Property
    End Class
End Namespace
