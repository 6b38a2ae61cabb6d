' Base class that holds a reference to one language. It raises _LanguageChanged when that language
' is replaced or when a refresh is requested, and passes the language in the event arguments.
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.EventArgs

Namespace Classes

    <Serializable()>
    <DebuggerNonUserCode()>
    Public MustInherit Class LanguageProperty
        Implements ILanguageProperty

        Public Sub New()

        End Sub

        <DebuggerNonUserCode()>
        Public Sub PerformLanguageChanged() Implements DALDATOR.Core.INTERFACEs.ILanguageProperty.PerformLanguageChanged

            ' Raises the event with the current language even when it has not changed, so
            ' listeners can reapply their texts on demand.
            OnLanguageChanged(New LanguageChangedEventArgs(Language))

        End Sub

        Public Sub SetLanguage(value As ILanguage) Implements ILanguageProperty.SetLanguage

            ' The comparison is by reference, so assigning the same instance again raises no
            ' event, while a different instance loaded from the same files does.
            If _Language Is value Then Exit Sub

            _Language = value
            OnLanguageChanged(New LanguageChangedEventArgs(value))

        End Sub

        <DebuggerNonUserCode()>
        Protected Overridable Sub OnLanguageChanged(e As LanguageChangedEventArgs)
            RaiseEvent _LanguageChanged(Me, e)
        End Sub

        Public Event _LanguageChanged As ILanguageProperty._LanguageChangedEventHandler Implements ILanguageProperty._LanguageChanged

        Private _Language As ILanguage
        Public ReadOnly Property Language As ILanguage Implements ILanguageProperty.Language
            <DebuggerNonUserCode()>
            Get
                Return _Language
            End Get
        End Property

    End Class

End Namespace
